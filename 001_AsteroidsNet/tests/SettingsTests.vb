''' <summary>
''' Settings are saved under InvaderNet\Settings by the panel's button and read back by the next
''' panel, as at the next start; high scores are kept in Score.dat beside the program.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return DirectCast(Parent.Controls.Find(Name, True)(0), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If GetSetting("InvaderNet", "Settings", "Name1", "-") <> "-" Then DeleteSetting("InvaderNet")
    End Sub

    <Fact>
    Public Sub SavedSettingsAreReadBackAndTheChosenKeySteersTheShip()
        Using Panel As New ucSettings()
            Find(Of TextBox)(Panel, "txtName1").Text = "Ada"
            Find(Of Button)(Panel, "btnColor1").BackColor = Color.FromArgb(255, 10, 200, 30)
            ' As KeyChooser leaves a picked key: its code in Tag, its name as the caption.
            Find(Of Button)(Panel, "btn3").Tag = CInt(Keys.A)
            Find(Of Button)(Panel, "btn3").Text = Keys.A.ToString()
            Find(Of Button)(Panel, "btnStart").PerformClick()
        End Using
        Using Form As New frmGame()
            Form.Show()
            Dim Panel As ucSettings = Form.Controls.OfType(Of ucSettings)().Single()
            Assert.Equal("Ada", Find(Of TextBox)(Panel, "txtName1").Text)
            Assert.Equal(Color.FromArgb(255, 10, 200, 30).ToArgb(), Find(Of Button)(Panel, "btnColor1").BackColor.ToArgb())
            Assert.Equal("A", Find(Of Button)(Panel, "btn3").Text)

            Find(Of Button)(Form.Controls.OfType(Of ucMainMenu)().Single(), "btnStart").PerformClick()
            Dim Game As Game = Field(Of Game)(Form, "_game")
            Game.Pause()
            Dim Ship As PlayerShip = Ships(Game)(0)
            Assert.Equal("Ada", Ship.Name)
            Assert.Equal(Ship.Color, Form.Controls("objlblScore1").ForeColor)
            OnlyRock(Game, 3, New Point(300, 300))
            Holding("a", Sub() Tick(Game))
            Assert.Equal(0.1047197551196598333333333333D, Ship.DirectionRadians)
        End Using
    End Sub
End Class
