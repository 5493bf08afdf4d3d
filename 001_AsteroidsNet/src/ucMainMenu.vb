''' <summary>
''' Turns clicks on the menu's buttons into parameterless events for a hosting form to handle; the
''' control keeps no state and does no navigation itself. Each button handler forwards its click
''' only while the menu is visible.
''' </summary>
Public Class ucMainMenu

    ''' <summary>
    ''' Each event has its own no-argument delegate, so subscribers get neither a sender nor event
    ''' data.
    ''' </summary>
    Public Delegate Sub StartGameEventHandler()
    Public Event StartGame As StartGameEventHandler

    Public Delegate Sub ResumeGameEventHandler()
    Public Event ResumeGame As ResumeGameEventHandler

    Public Delegate Sub HighScoreEventHandler()
    Public Event HighScore As HighScoreEventHandler

    Public Delegate Sub SettingsEventHandler()
    Public Event Settings As SettingsEventHandler

    Public Delegate Sub ExitGameEventHandler()
    Public Event ExitGame As ExitGameEventHandler

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' A click raises StartGame only while the menu is shown; when the control is hidden, the
        ' click does nothing.
        If Me.Visible = True Then
            RaiseEvent StartGame()
        End If
    End Sub

    Private Sub btnHighScore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHighScore.Click
        If Me.Visible = True Then
            RaiseEvent HighScore()
        End If
    End Sub

    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        If Me.Visible = True Then
            RaiseEvent Settings()
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If Me.Visible = True Then
            RaiseEvent ExitGame()
        End If
    End Sub

    Private Sub btnResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResume.Click
        If Me.Visible = True Then
            RaiseEvent ResumeGame()
        End If
    End Sub
End Class
