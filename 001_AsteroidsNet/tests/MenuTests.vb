''' <summary>
''' The window as Main opens it: the main menu, and the high-score table shown inside it.
''' </summary>
Public Class MenuTests
    Private Shared Function Panel(Of T As Control)(ByVal Form As frmGame) As T
        For Each Item As Control In Form.Controls
            If TypeOf Item Is T Then Return DirectCast(Item, T)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub OpensOnTheMainMenuAndHighScoreReturnsToIt()
        Using Form As New frmGame()
            Form.Show()
            Dim Menu As ucMainMenu = Panel(Of ucMainMenu)(Form)
            Dim Table As Invader.TopScore = Panel(Of Invader.TopScore)(Form)
            Assert.True(Menu.Visible)
            Assert.False(Menu.Controls("btnResume").Enabled)
            Assert.False(Table.Visible)

            DirectCast(Menu.Controls("btnHighScore"), Button).PerformClick()
            Assert.True(Table.Visible)
            Assert.False(Menu.Visible)

            Table.Close()
            Assert.False(Table.Visible)
            Assert.True(Menu.Visible)
        End Using
    End Sub
End Class
