''' <summary>
''' The window as Main opens it: the main menu, and the high-score table shown inside it.
''' </summary>
Public Class MenuTests
    ''' <summary>
    ''' Returns the form's first direct child of type T, or Nothing if it has none.
    ''' </summary>
    Private Shared Function Panel(Of T As Control)(ByVal Form As frmGame) As T
        For Each Item As Control In Form.Controls
            If TypeOf Item Is T Then Return DirectCast(Item, T)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub OpensOnTheMainMenuAndHighScoreReturnsToIt()
        ' Before any game has started, the menu shows with Resume disabled and the table hidden.
        Using Form As New frmGame()
            Form.Show()
            Dim Menu As ucMainMenu = Panel(Of ucMainMenu)(Form)
            Dim Table As Invader.TopScore = Panel(Of Invader.TopScore)(Form)
            Assert.True(Menu.Visible)
            Assert.False(Menu.Controls("btnResume").Enabled)
            Assert.False(Table.Visible)

            ' The high-score button swaps the menu for the table.
            DirectCast(Menu.Controls("btnHighScore"), Button).PerformClick()
            Assert.True(Table.Visible)
            Assert.False(Menu.Visible)

            ' Closing the table brings the menu back.
            Table.Close()
            Assert.False(Table.Visible)
            Assert.True(Menu.Visible)
        End Using
    End Sub

    Private Shared Sub Click(ByVal Menu As ucMainMenu, ByVal Name As String)
        DirectCast(Menu.Controls(Name), Button).PerformClick()
    End Sub

    Private Shared Sub Escape(ByVal Form As frmGame)
        ' OnKeyUp is protected, so reflection calls it to deliver an Escape key release to the
        ' form.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form, New Object() {New KeyEventArgs(Keys.Escape)})
    End Sub

    <Fact>
    Public Sub EscapePausesResumeGoesOnAndANewGameReplacesTheOld()
        Using Form As New frmGame()
            Form.Show()
            Dim Menu As ucMainMenu = Panel(Of ucMainMenu)(Form)
            ' Start creates the form's _game and starts its timer.
            Click(Menu, "btnStart")
            Dim First As Game = Field(Of Game)(Form, "_game")
            Assert.False(Menu.Visible)
            Assert.True(Field(Of Timer)(First, "_timer").Enabled)

            ' Escape stops the timer, shows the menu and enables Resume.
            Escape(Form)
            Assert.True(Menu.Visible)
            Assert.True(Menu.Controls("btnResume").Enabled)
            Assert.False(Field(Of Timer)(First, "_timer").Enabled)

            Click(Menu, "btnResume")
            Assert.False(Menu.Visible)
            ' Resume restarts the same game and does not build a new one.
            Assert.Same(First, Field(Of Game)(Form, "_game"))
            Assert.True(Field(Of Timer)(First, "_timer").Enabled)

            Escape(Form)
            Click(Menu, "btnStart")
            ' A new start replaces the game and leaves the old game's timer off.
            Assert.NotSame(First, Field(Of Game)(Form, "_game"))
            Assert.False(Field(Of Timer)(First, "_timer").Enabled)
            ' Pausing the new game stops its timer before the form is disposed.
            Field(Of Game)(Form, "_game").Pause()
        End Using
    End Sub

    <Fact>
    Public Sub ExitAnsweredNoKeepsTheWindowAndItsMenuWorking()
        Using Form As New frmGame()
            Form.Show()
            Dim Menu As ucMainMenu = Panel(Of ucMainMenu)(Form)
            ' While the confirm box runs its own message loop, this timer polls every 100 ms for a
            ' modal form and answers No.
            Dim Answer As New Timer With {.Interval = 100}
            AddHandler Answer.Tick, Sub()
                                        Dim Box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(Open) Open.Modal)
                                        If Box IsNot Nothing Then Answer.Stop() : Box.DialogResult = DialogResult.No
                                    End Sub
            Answer.Start()
            Click(Menu, "btnExit")
            ' A stopped timer shows that a modal box did open and was answered.
            Assert.False(Answer.Enabled)
            Assert.False(Menu.IsDisposed)
            ' The menu still works afterwards, and its settings button shows the settings panel.
            Click(Menu, "btnSettings")
            Assert.True(Panel(Of ucSettings)(Form).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub LosingEveryLifeShowsTheTableHoldingTheScore()
        ' Score.dat sits beside the assembly; deleting it first gives an empty table.
        Dim ScoreFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Invader.TopScore).Assembly.Location), "Score.dat")
        IO.File.Delete(ScoreFile)
        Using Form As New frmGame()
            Form.Show()
            Click(Panel(Of ucMainMenu)(Form), "btnStart")
            Dim Game As Game = Field(Of Game)(Form, "_game")
            Game.Pause()
            Dim Ship As PlayerShip = Ships(Game)(0)
            Ship.Score = 1234
            While Ship.Lives > 0
                Ship.Position = OnlyRock(Game, 3, New Point(300, 300)).Position
                Tick(Game)
            End While
            ' The score label shows the name, the slot, the score and "(Game Over)".
            Assert.Equal(Ship.Name & "(0): 1234 (Game Over)", Form.Controls("objlblScore1").Text)
            Dim Table As Invader.TopScore = Panel(Of Invader.TopScore)(Form)
            Assert.True(Table.Visible)
            Assert.Contains(Table.Controls.OfType(Of Label)(), Function(Row) Row.Text = "1234")
            ' The first row of the file holds rank, name and score separated by semicolons and
            ' ends with a carriage return.
            Assert.StartsWith("1;" & Ship.Name & ";1234" & vbCr, IO.File.ReadAllText(ScoreFile))
        End Using
        IO.File.Delete(ScoreFile)
    End Sub
End Class
