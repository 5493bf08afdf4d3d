''' <summary>
''' Hosts the asteroid game and its three overlay panels (settings, main menu, high score) on one
''' double-buffered form, switching between them by hiding two and showing the third. Menu events
''' create, resume or end a game, and a new game is configured from the settings panel: player
''' count, names, colours and per-action keys. The running game reports back through two events:
''' score changes update one label per player, and game over records the players' scores and brings
''' up the high-score panel. Escape pauses into the menu, and any close asks for confirmation first.
''' </summary>
Public Class frmGame
    Dim _game As Game
    Dim _Settings As New ucSettings
    Dim _MainMenu As New ucMainMenu
    Dim _HighScore As New Invader.TopScore

    ''' <summary>
    ''' Entry point; Windows Forms needs the single-threaded apartment marked by STAThread.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmGame())
    End Sub

    ''' <summary>
    ''' The style flags let the form paint itself in one double-buffered pass, which reduces flicker
    ''' while the game redraws.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
    End Sub

#Region " Menu Item Events "
    ''' <summary>
    ''' Panels are placed once, from the form size at load time; later resizes do not re-centre
    ''' them. For example, a form 800 wide and a panel 300 wide gives Left = 400 - 150 = 250.
    ''' </summary>
    Private Sub frmGame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting up this mess of Left and Top coordinates
        _Settings.Left = Me.Width / 2 - _Settings.Width / 2
        _MainMenu.Left = Me.Width / 2 - _MainMenu.Width / 2
        _HighScore.Left = Me.Width / 2 - _HighScore.Width / 2
        _Settings.Top = Me.Height / 4
        _MainMenu.Top = Me.Height / 4
        _HighScore.Top = Me.Height / 4
        _HighScore.Visible = False
        _Settings.Visible = False
        _MainMenu.Visible = True
        Me.Controls.Add(_Settings)
        Me.Controls.Add(_MainMenu)
        Me.Controls.Add(_HighScore)
        ' All menu and panel navigation goes through these handlers, so a panel must be wired here
        ' to take part in switching.
        AddHandler _MainMenu.StartGame, AddressOf Me.GameNew
        AddHandler _MainMenu.ExitGame, AddressOf Me.GameClose
        AddHandler _MainMenu.Settings, AddressOf Me.Settings
        AddHandler _MainMenu.ResumeGame, AddressOf Me.GameResume
        AddHandler _MainMenu.HighScore, AddressOf Me.HighScore
        AddHandler _Settings.GoToMainMenu, AddressOf Me.Mainmenu
        AddHandler _HighScore.GoToMainMenu, AddressOf Me.Mainmenu
    End Sub
    Private Sub GameClose()
        ' Closing asks first; the game and the panels are let go only once the form has closed.
        Me.Close()
        ' Close raises Closing, where the user may cancel; the form is only disposed when the
        ' close went through, so a cancelled exit keeps the game and panels alive.
        If Not Me.IsDisposed Then Exit Sub
        If Not _game Is Nothing Then
            _game.Dispose()
        End If
        _Settings.Dispose()
        _HighScore.Dispose()
        _MainMenu.Dispose()
    End Sub
    ''' <summary>
    ''' Relies on _game already existing; the key handler enables the resume button after pausing a
    ''' running game.
    ''' </summary>
    Private Sub GameResume()
        _MainMenu.Hide()
        _Settings.Hide()
        _game.Start()
    End Sub
    Private Sub HighScore()
        _MainMenu.Hide()
        _Settings.Hide()
        _HighScore.Show()
    End Sub
    Private Sub Settings()
        _MainMenu.Hide()
        _HighScore.Hide()
        _Settings.Show()
    End Sub
    Private Sub Mainmenu()
        _Settings.Hide()
        _HighScore.Hide()
        _MainMenu.Show()
    End Sub
#End Region
#Region " Scores "
    ''' <summary>
    ''' Each call rewrites only the label of the ship that changed. For example, "Ann" with 2 lives
    ''' and 150 points shows "Ann(2): 150", and once lives reach 0 the text gains " (Game Over)".
    ''' </summary>
    Private Sub SetScore(ByVal PlayerShip As PlayerShip)
        Dim Dead As String = ""
        If PlayerShip.Lives = 0 Then Dead = " (Game Over)"
        ' _game(PlayerShip) gives the ship's zero-based slot, while SetPlayerKey and friends
        ' number players from 1; slots outside 0 to 3 update no label.
        Select Case _game(PlayerShip)
            Case 0
                objlblScore1.Text = PlayerShip.Name & "(" & PlayerShip.Lives.ToString & "): " & PlayerShip.Score.ToString & Dead
            Case 1
                objlblScore2.Text = PlayerShip.Name & "(" & PlayerShip.Lives.ToString & "): " & PlayerShip.Score.ToString & Dead
            Case 2
                objlblScore3.Text = PlayerShip.Name & "(" & PlayerShip.Lives.ToString & "): " & PlayerShip.Score.ToString & Dead
            Case 3
                objlblScore4.Text = PlayerShip.Name & "(" & PlayerShip.Lives.ToString & "): " & PlayerShip.Score.ToString & Dead
        End Select
    End Sub
#End Region
#Region " Games "
    ''' <summary>
    ''' Every dead player's name and score is offered to the high-score table before that table is
    ''' shown.
    ''' </summary>
    Private Sub GameOver(ByVal DeadPlayers As TypedCollections.ObjectCollections.PlayerShipCollection)
        For Each PlayerShip As PlayerShip In DeadPlayers
            _HighScore.SetScore(PlayerShip.Name, PlayerShip.Score)
        Next
        HighScore()
    End Sub
    Private Sub GameNew()
        ' The previous game is disposed before a new one is built, with a repaint around it so the
        ' old frame is redrawn.
        Me.Refresh()
        If Not _game Is Nothing Then
            _game.Dispose()
            Me.Refresh()
        End If
        _MainMenu.Hide()
        ' The game draws through a Graphics object obtained from the form. Its player count comes
        ' from the settings spinner and its speed from the GameSpeed application setting.
        _game = New Game(CInt(_Settings.NumericUpDown1.Value), Me.CreateGraphics, Me.BackColor, 5, CType(System.Configuration.ConfigurationSettings.AppSettings("GameSpeed"), Integer), Me.Size, Me.AsteroidImages)
        AddHandler _game.GameOver, AddressOf Me.GameOver
        AddHandler _game.ScoreChange, AddressOf Me.SetScore
        Dim PlayerCount As Integer = CInt(_Settings.NumericUpDown1.Value)
        ' Only the labels of this game's players are shown.
        objlblScore2.Visible = False
        objlblScore3.Visible = False
        objlblScore4.Visible = False
        If PlayerCount > 0 Then
            ' Each action key is read from the Tag of the matching settings button: buttons 1 to 5
            ' belong to player 1, 6 to 10 to player 2, and so on.
            _game.SetPlayerKey(1, Game.Key.Forward) = _Settings.btn1.Tag
            _game.SetPlayerKey(1, Game.Key.Reverse) = _Settings.btn2.Tag
            _game.SetPlayerKey(1, Game.Key.Left) = _Settings.btn3.Tag
            _game.SetPlayerKey(1, Game.Key.Right) = _Settings.btn4.Tag
            _game.SetPlayerKey(1, Game.Key.Fire) = _Settings.btn5.Tag
            _game.SetPlayerName(1) = _Settings.txtName1.Text
            _game.SetPlayerColor(1) = _Settings.btnColor1.BackColor
            ' The score label uses the same colour as the player's ship, so scores can be matched
            ' to ships on screen.
            objlblScore1.ForeColor = _Settings.btnColor1.BackColor
            objlblScore1.Visible = True
        End If
        If PlayerCount > 1 Then
            _game.SetPlayerKey(2, Game.Key.Forward) = _Settings.btn6.Tag
            _game.SetPlayerKey(2, Game.Key.Reverse) = _Settings.btn7.Tag
            _game.SetPlayerKey(2, Game.Key.Left) = _Settings.btn8.Tag
            _game.SetPlayerKey(2, Game.Key.Right) = _Settings.btn9.Tag
            _game.SetPlayerKey(2, Game.Key.Fire) = _Settings.btn10.Tag
            _game.SetPlayerName(2) = _Settings.txtName2.Text
            _game.SetPlayerColor(2) = _Settings.btnColor2.BackColor
            objlblScore2.ForeColor = _Settings.btnColor2.BackColor
            objlblScore2.Visible = True
        End If
        If PlayerCount > 2 Then
            _game.SetPlayerKey(3, Game.Key.Forward) = _Settings.btn11.Tag
            _game.SetPlayerKey(3, Game.Key.Reverse) = _Settings.btn12.Tag
            _game.SetPlayerKey(3, Game.Key.Left) = _Settings.btn13.Tag
            _game.SetPlayerKey(3, Game.Key.Right) = _Settings.btn14.Tag
            _game.SetPlayerKey(3, Game.Key.Fire) = _Settings.btn15.Tag
            _game.SetPlayerName(3) = _Settings.txtName3.Text
            _game.SetPlayerColor(3) = _Settings.btnColor3.BackColor
            objlblScore3.ForeColor = _Settings.btnColor3.BackColor
            objlblScore3.Visible = True
        End If
        If PlayerCount > 3 Then
            _game.SetPlayerKey(4, Game.Key.Forward) = _Settings.btn16.Tag
            _game.SetPlayerKey(4, Game.Key.Reverse) = _Settings.btn17.Tag
            _game.SetPlayerKey(4, Game.Key.Left) = _Settings.btn18.Tag
            _game.SetPlayerKey(4, Game.Key.Right) = _Settings.btn19.Tag
            _game.SetPlayerKey(4, Game.Key.Fire) = _Settings.btn20.Tag
            _game.SetPlayerName(4) = _Settings.txtName4.Text
            _game.SetPlayerColor(4) = _Settings.btnColor4.BackColor
            objlblScore4.ForeColor = _Settings.btnColor4.BackColor
            objlblScore4.Visible = True
        End If
        ' Start runs only after every player is configured.
        _game.Start()
    End Sub
#End Region
#Region " Form Events "
    Private Sub frmGame_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Escape quits from the menu or when no game exists; during play it pauses and reopens the
        ' menu with resume enabled.
        If e.KeyCode = Keys.Escape Then
            If Not _game Is Nothing Then
                If _MainMenu.Visible Then
                    Me.Close()
                Else
                    _game.Pause()
                    _MainMenu.Show()
                    _MainMenu.btnResume.Enabled = True
                End If
            Else : Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Also bound to GotFocus and Move, because drawing made with CreateGraphics is not kept by the
    ''' form and must be repainted after the window changes.
    ''' </summary>
    Private Sub frmGame_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize, MyBase.GotFocus, MyBase.Move
        If Not _game Is Nothing Then
            _game.RedrawAll()
        End If
    End Sub
    Private Sub frmGame_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Answering No cancels every kind of close, including Escape and the menu's exit.
        Dim _Response = MsgBox("Would you like to exit Asteroids.Net?", MsgBoxStyle.YesNo, "Asteroids.Net")
        If _Response = MsgBoxResult.No Then
            e.Cancel = True
        End If
    End Sub
#End Region
End Class
