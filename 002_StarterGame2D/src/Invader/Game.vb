' Runs an asteroid-shooting game on a Graphics surface supplied by the host and driven by a
' Windows Forms timer. The asteroid, saucer and player-ship collections are built over the shared
' _Drawables and _Movables lists. Each Tick walks those lists in a fixed order: poll keys, move
' everything, resolve collisions, erase old shapes, draw new ones, then drop shots that have left
' the area. The constructor creates the players and the first level but leaves the timer off until
' Start, and Pause turns it off again. Score and game-over changes reach the host only through the
' ScoreChange and GameOver events.
Namespace Invader
Public Class Game
    Public Event ScoreChange(ByVal PlayerShip As PlayerShip)
    Public Event GameOver(ByVal DeadPlayers As TypedCollections.ObjectCollections.PlayerShipCollection)

    ''' <summary>
    ''' Every drawable and movable object lives in these two lists; Tick iterates them directly for
    ''' moving, collision checks and painting.
    ''' </summary>
    Private _Drawables As New TypedCollections.InterfaceCollections.iDrawableCollection
    Private _Movables As New iMovableCollection

    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer
    ''' <summary>
    ''' CollisionCheck stops gathering once the count exceeds this, so at most three colliding pairs
    ''' are handled per tick and the rest wait for later ticks.
    ''' </summary>
    Private Const _MaxCollisionsPerTick As Integer = 2
    Private _Asteroids As New TypedCollections.ObjectCollections.AsteroidCollection(_Drawables, _Movables)
    Private _Saucers As New TypedCollections.ObjectCollections.SaucerCollection(_Drawables, _Movables)
    Private _StartTime As Date
    Private _GameLevel As Integer
    Private _NrOfShips As Integer
    Private _PlayerShips As New TypedCollections.ObjectCollections.PlayerShipCollection(_Drawables, _Movables)
    ''' <summary>
    ''' Built without the shared draw and move lists, unlike _PlayerShips; it only records
    ''' eliminated ships for the GameOver event.
    ''' </summary>
    Private _PlayerShipsDead As New TypedCollections.ObjectCollections.PlayerShipCollection
    Private _GameArea As Drawing.Size

    Private _AccelerationAmount As Decimal = 1
    Private _DecelerationAmount As Decimal = 1
    ''' <summary>
    ''' Equals π/30 radians, or 6 degrees per tick a turn key is held, so a full turn takes 60
    ''' ticks.
    ''' </summary>
    Private _TurnAmount As Decimal = 0.1047197551196598333333333333D

    Private _PenBorder As New Pen(System.Drawing.Color.Black)
    Private _BrushFill As New SolidBrush(Drawing.Color.Black)

    Private timer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Counts down in fnCrashPlayerShip; reaching zero raises GameOver.
    ''' </summary>
    Private _PlayersAlive As Integer
    Private _Graphic As Graphics

    Private _BgColor As Drawing.Color
    Private _AsteroidImages As System.Windows.Forms.ImageList


    Enum Key
        Forward
        Reverse
        Left
        Right
        Fire
    End Enum


#Region "Init"
    Public Sub New(ByVal NumberOfPlayers As Integer, ByVal Graphic As Graphics, ByVal BgColor As Drawing.Color, ByVal NrOfShips As Integer, ByVal GameLevel As Integer, ByVal gameSpeed As Integer, ByVal GameSize As Drawing.Size, ByVal AsteroidImages As System.Windows.Forms.ImageList)
        _Graphic = Graphic
        ' _GameLevel and _GameArea are set before the players are created, because fnCreateSaucer
        ' reads the level and fnShipStartPosition reads the area.
        _GameArea = GameSize
        _AsteroidImages = AsteroidImages
        _BgColor = BgColor
        _GameLevel = GameLevel
        'set time
        Me.timer.Enabled = False
        Me.timer.Interval = gameSpeed
        AddHandler Me.timer.Tick, AddressOf Tick

        For c As Integer = 0 To NumberOfPlayers - 1
            Call fnCreatePlayer()
        Next c
        _PlayersAlive = NumberOfPlayers

        ' Saucers can come from both fnCreatePlayer and fnNewLevel, but only when the level is
        ' above 2.
        fnNewLevel()

        ' The caller's Graphics is reconfigured here and later disposed by Dispose, so it belongs
        ' to the game from now on.
        _Graphic.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
    End Sub
#End Region

#Region "Control"
    Default Public ReadOnly Property IndexOfShip(ByVal PlayerShip As PlayerShip) As Integer
        Get
            ' Indexes shift when a dead ship is removed from _PlayerShips, so a ship's index can
            ' change during play.
            Return _PlayerShips.IndexOf(PlayerShip)
        End Get
    End Property


    Public Sub Start()
        timer.Enabled = True
        'Draw Starting Score
        For Each Ship As PlayerShip In _PlayerShips
            RaiseEvent ScoreChange(Ship)
        Next
    End Sub
    Public Sub Pause()
        timer.Enabled = False
    End Sub
#End Region

#Region "Levels"
    Private Sub fnNewLevel()
        Dim Asteroid As Asteroid
        Dim Random As Integer

        Randomize()
        ' Spawns one asteroid per level number, so level 3 starts with three asteroids, each with
        ' a random heading and a random image.
        For i As Integer = 0 To _GameLevel - 1
            Random = CInt(Rnd() * _AsteroidImages.Images.Count)
            ' CInt rounds Rnd() × Count to the nearest whole number, so it can reach Count itself:
            ' with 4 images, 0.9 × 4 = 3.6 rounds to 4, which is out of range and retried. The
            ' image list must hold at least one image, because with none Count − 1 is −1 and this
            ' loop never exits.
            Do Until Random >= 0 And Random <= _AsteroidImages.Images.Count - 1
                Randomize()
                Random = CInt(Rnd() * _AsteroidImages.Images.Count)
            Loop

            Asteroid = New Asteroid(-1, _GameArea, Rnd() * 2 * Math.PI, _AsteroidImages.Images.Item(Random))
            _Asteroids.Add(Asteroid)
        Next i

        For Each Ship As Invader.PlayerShip In _PlayerShips
            Call fnCreateSaucer(Ship)
        Next
    End Sub
#End Region

#Region "User Input"
    Public WriteOnly Property SetPlayerKey(ByVal Player As Integer, ByVal key As Key) As Integer
        Set(ByVal Value As Integer)
            Select Case key
                Case Invader.Game.Key.Fire
                    _PlayerShips.Item(Player - 1)._KeyFire = Value
                Case Invader.Game.Key.Forward
                    _PlayerShips.Item(Player - 1)._KeyAccelerate = Value
                Case Invader.Game.Key.Left
                    _PlayerShips.Item(Player - 1)._KeyLeft = Value
                Case Invader.Game.Key.Reverse
                    _PlayerShips.Item(Player - 1)._KeyDecelerate = Value
                Case Invader.Game.Key.Right
                    _PlayerShips.Item(Player - 1)._KeyRight = Value
            End Select
        End Set
    End Property


    Public WriteOnly Property SetPlayerName(ByVal Player As Int32) As String
        Set(ByVal Value As String)
            _PlayerShips.Item(Player - 1).Name = Value
        End Set
    End Property


    Public WriteOnly Property SetPlayerColor(ByVal Player As Int32) As Drawing.Color
        Set(ByVal Value As Drawing.Color)
            _PlayerShips.Item(Player - 1).Color = Value
        End Set
    End Property

    Private Sub fnInput()
        'loop through ships
        For Each Ship As PlayerShip In _PlayerShips
            'User Key Input

            If GetAsyncKeyState(Ship._KeyFire) <> 0 Then
                ' Each key is read twice: the first read must be nonzero, and the second must not
                ' be exactly 1, the value that means the key was pressed since the last read but
                ' is no longer down. A key therefore acts on every tick while it is held, and
                ' firing repeats for as long as the fire key stays down.
                If GetAsyncKeyState(Ship._KeyFire) <> 1 Then
                    Ship.Fire()
                End If
            End If

            If GetAsyncKeyState(Ship._KeyDecelerate) <> 0 Then
                If GetAsyncKeyState(Ship._KeyDecelerate) <> 1 Then
                    Ship.Speed_Change(PlayerShip.SpeedChange.Minus, _DecelerationAmount)
                End If
            End If
            If GetAsyncKeyState(Ship._KeyAccelerate) <> 0 Then
                If GetAsyncKeyState(Ship._KeyAccelerate) <> 1 Then
                    Ship.Speed_Change(PlayerShip.SpeedChange.Plus, _AccelerationAmount)
                End If
            End If
            If GetAsyncKeyState(Ship._KeyLeft) <> 0 Then
                If GetAsyncKeyState(Ship._KeyLeft) <> 1 Then
                    Ship.Direction_Change(Invader.Ship.TurnChange.Left, _TurnAmount)
                End If
            End If
            If GetAsyncKeyState(Ship._KeyRight) <> 0 Then
                If GetAsyncKeyState(Ship._KeyRight) <> 1 Then
                    Ship.Direction_Change(Invader.Ship.TurnChange.Right, _TurnAmount)
                End If
            End If

        Next
    End Sub
#End Region

    Public Sub Tick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Movable As Invader.Interfaces.iMovable


        Dim CanFire As Invader.Interfaces.iCanFire
        Dim Drawable As Invader.Interfaces.iDrawable

        'Check Keyboard Input
        Call fnInput()

        'Do All Moving
        For i As Integer = 0 To _Movables.Count - 1
            ' Every object moves before collisions are checked, so collisions are tested at this
            ' tick's positions.
            _Movables.Item(i).Move()
        Next i

        Call CollisionCheck()

        ' Every old shape is erased before any new one is drawn, so no erase, widened as it is,
        ' covers a fresh image.
        For Each Drawable In _Drawables
            PreDraw(Drawable)
        Next
        For Each Drawable In _Drawables
            Draw(Drawable)
        Next

        ' Shots that have left the area are dropped only after drawing, and ClearShots erases them
        ' with a forced PreDraw.
        For Each CanFire In _PlayerShips
            ClearShots(CanFire)
        Next
        For Each CanFire In _Saucers
            ClearShots(CanFire)
        Next

    End Sub

#Region "CrashEvents"
    Private Sub fnCrashSaucer(ByVal Saucer As Saucer, ByVal DamageInflictedBy As Invader.Interfaces.iMovable)
        ' A saucer is not damaged by other saucers, asteroids or saucer-fired shots, so only
        ' player ships and their shots can wear its energy down.
        If Not TypeOf DamageInflictedBy Is Invader.Saucer AndAlso Not TypeOf DamageInflictedBy Is Invader.Asteroid AndAlso Not (TypeOf DamageInflictedBy Is Invader.ShootingShip.Shot AndAlso TypeOf CType(DamageInflictedBy, Invader.ShootingShip.Shot).Owner Is Invader.Saucer) Then
            Saucer.Crash()
            ' The saucer is erased and removed only once its energy reaches exactly 0.
            If Saucer.Energi = 0 Then
                PreDraw(Saucer)
                _Saucers.Remove(Saucer)
            End If
        End If
    End Sub
    Private Sub fnCrashPlayerShip(ByVal PlayerShip As PlayerShip, ByVal DamageInflictedBy As Invader.Interfaces.iMovable)
        Dim Shot As Invader.ShootingShip.Shot

        'Predraw playership
        PreDraw(PlayerShip, True)

        'Crash Player
        PlayerShip.Crash()
        RaiseEvent ScoreChange(PlayerShip)

        ' At zero lives the ship's shots are erased with it, because after removal they are no
        ' longer handled through _PlayerShips.
        If PlayerShip.Lives = 0 Then
            _PlayerShipsDead.Add(PlayerShip)

            For Each Shot In PlayerShip.Shots
                PreDraw(Shot, True)
            Next

            _PlayerShips.Remove(PlayerShip)
            _PlayersAlive -= 1
            If _PlayersAlive = 0 Then
                RaiseEvent GameOver(_PlayerShipsDead)
            End If
        Else
            ' The respawn corner comes from the ship's current index, so after player 1 is
            ' eliminated the old player 2 sits at index 0 and respawns top-left.
            fnShipStartPosition(PlayerShip)

        End If


    End Sub
    Private Sub ChangeScore(ByVal InvaderMovingObject1 As InvaderMovingObject, ByVal InvaderMovingObject2 As InvaderMovingObject)
        Dim PlayerShip As PlayerShip
        ' Points are given only for the shot-first ordering of a pair: 100 for an asteroid and 500
        ' for a saucer, and only when the shot's owner is a PlayerShip.
        If TypeOf InvaderMovingObject1 Is Invader.ShootingShip.Shot AndAlso TypeOf InvaderMovingObject2 Is Invader.Asteroid Then
            If TypeOf CType(InvaderMovingObject1, Invader.ShootingShip.Shot).Owner Is Invader.PlayerShip Then
                PlayerShip = CType(InvaderMovingObject1, Invader.ShootingShip.Shot).Owner
                PlayerShip.Score += 100
                RaiseEvent ScoreChange(CType(InvaderMovingObject1, Invader.ShootingShip.Shot).Owner)

            End If
        ElseIf TypeOf InvaderMovingObject1 Is Invader.ShootingShip.Shot AndAlso TypeOf InvaderMovingObject2 Is Invader.Saucer Then
            If TypeOf CType(InvaderMovingObject1, Invader.ShootingShip.Shot).Owner Is Invader.PlayerShip Then
                PlayerShip = CType(InvaderMovingObject1, Invader.ShootingShip.Shot).Owner
                PlayerShip.Score += 500
                RaiseEvent ScoreChange(CType(InvaderMovingObject1, Invader.ShootingShip.Shot).Owner)

            End If
        End If
    End Sub
    Private Sub fnCrashShot(ByVal Shot As Invader.ShootingShip.Shot, ByVal DamageInflictedBy As Invader.Interfaces.iMovable)
        PreDraw(Shot)
        Shot.Owner.Shots.Remove(Shot)
    End Sub
    Private Sub CollisionCheck()

        Dim Collisions As Microsoft.VisualBasic.Collection
        Dim Collision As Microsoft.VisualBasic.Collection
        ' The loops visit every ordered pair, so a colliding pair is normally recorded twice, once
        ' in each order, and each side's handler then runs on its own entry.
        For Each outer As InvaderMovingObject In _Movables
            For Each inner As InvaderMovingObject In _Movables
                If InvaderMovingObject.Collide(outer, inner) Then

                    ChangeScore(outer, inner)

                    If Collisions Is Nothing Then
                        Collisions = New Microsoft.VisualBasic.Collection
                    End If
                    Collision = New Microsoft.VisualBasic.Collection
                    Collision.Add(outer)
                    Collision.Add(inner)

                    Collisions.Add(Collision)

                    If Not (Collisions Is Nothing) Then
                        If Collisions.Count > _MaxCollisionsPerTick Then Exit For
                    End If
                End If
            Next
            If Not (Collisions Is Nothing) Then
                If Collisions.Count > _MaxCollisionsPerTick Then Exit For
            End If
        Next

        If Not (Collisions Is Nothing) Then
            ' VB Collection items are 1-based: Item(1) is the object being crashed, and Item(2) is
            ' what hit it.
            For Each Collision In Collisions
                If TypeOf Collision.Item(1) Is Invader.Asteroid Then
                    fnCrashAsteroid(Collision.Item(1), Collision.Item(2))
                ElseIf TypeOf Collision.Item(1) Is Invader.Saucer Then
                    fnCrashSaucer(Collision.Item(1), Collision.Item(2))
                ElseIf TypeOf Collision.Item(1) Is Invader.PlayerShip Then
                    fnCrashPlayerShip(Collision.Item(1), Collision.Item(2))
                ElseIf TypeOf Collision.Item(1) Is Invader.ShootingShip.Shot Then
                    fnCrashShot(Collision.Item(1), Collision.Item(2))
                End If
            Next
        End If

        ' Clearing the last asteroid raises the level, and fnNewLevel spawns that many new
        ' asteroids plus any saucers.
        If _Asteroids.Count = 0 Then
            _GameLevel += 1
            fnNewLevel()
        End If

    End Sub
#End Region

#Region "Create"
    Private Sub fnCreatePlayer()
        Dim PlayerShip As PlayerShip

        ' The ship starts off-screen at (-50,-50) and is added before positioning, because
        ' fnShipStartPosition looks up its index in _PlayerShips.
        PlayerShip = New PlayerShip(New Point(-50, -50), New Size(30, 30), Color.Black, _GameArea, -1, Color.Yellow, New Decimal(4), 1, _Drawables, _Movables)
        PlayerShip.MaxVelocity = New Decimal(10)

        _PlayerShips.Add(PlayerShip)
        Call fnShipStartPosition(PlayerShip)
        Call fnCreateSaucer(PlayerShip)
    End Sub

    Private Sub fnCreateSaucer(ByVal NewPlayerShip As PlayerShip)
        If _GameLevel > 2 Then
            Dim NewSaucer As Saucer
            For i As Integer = 0 To _GameLevel - 1
                ' Rnd() × 5 rounds to 2 for values from about 1.5 to 2.5, roughly a one-in-five
                ' chance per try; at level 3 each ship gets three tries, about 0.6 saucers on
                ' average.
                If CInt(Rnd() * 5) = 2 Then
                    NewSaucer = New Saucer(New Size(80, 20), NewPlayerShip, New Decimal(5), _GameArea, _Drawables, _Movables)
                    NewSaucer.MaxVelocity = New Decimal(5)
                    _Saucers.Add(NewSaucer)
                End If
            Next i
        End If
    End Sub

#End Region

#Region "DeadShip"
    Private Sub fnShipStartPosition(ByVal PlayerShip As PlayerShip)
        ' Indexes 0 to 3 map to the four corners with a 20-pixel margin; on an 800-wide area a
        ' 30-wide ship at index 1 gets x = 750. Any higher index leaves the position unchanged.
        Select Case _PlayerShips.IndexOf(PlayerShip)
            Case 0
                PlayerShip.Position = New Point(20, 20)
                PlayerShip.DirectionRadians = 0
            Case 1
                PlayerShip.Position = New Point(_GameArea.Width - 20 - PlayerShip.Size.Width, 20)
                PlayerShip.DirectionRadians = 0
            Case 2
                PlayerShip.Position = New Point(20, _GameArea.Height - 20 - PlayerShip.Size.Height)
                PlayerShip.DirectionRadians = Math.PI
            Case 3
                PlayerShip.Position = New Point(_GameArea.Width - 20 - PlayerShip.Size.Height, _GameArea.Height - 20 - PlayerShip.Size.Height)
                PlayerShip.DirectionRadians = Math.PI
        End Select
    End Sub
#End Region

#Region "Game"
    Private Sub fnCrashAsteroid(ByVal AsteroidToDivide As Asteroid, ByVal DamageInflictedBy As Invader.Interfaces.iMovable)
        Dim Asteroid1 As Asteroid
        Dim Asteroid2 As Asteroid

        'Create Baby asteroids
        Asteroid1 = AsteroidToDivide.NewAsteroid1(_PlayerShips)
        Asteroid2 = AsteroidToDivide.NewAsteroid2(_PlayerShips)

        'Oldstyle crash
        While Invader.InvaderMovingObject.Collide(Asteroid1, Asteroid2)
            Asteroid1.Move()
            Asteroid2.Move()
        End While

        If AsteroidToDivide.StoneWeight > 1 Then
            _Asteroids.Add(Asteroid1)
            _Asteroids.Add(Asteroid2)

        End If

        'Remove mother asteroid
        PreDraw(AsteroidToDivide, True)
        _Asteroids.Remove(AsteroidToDivide)

    End Sub
    Private Sub ClearShots(ByVal FireingObject As Invader.Interfaces.iCanFire)
        ' Removing a shot invalidates this enumeration, so after one removal the method restarts
        ' itself on a fresh enumeration and exits the loop; each level of recursion removes one
        ' out-of-area shot.
        For Each Shot As Invader.ShootingShip.Shot In FireingObject.Shots
            If Shot.OutOfGameArea Then
                PreDraw(Shot, True)
                FireingObject.Shots.Remove(Shot)
                Call ClearShots(FireingObject)
                Exit For
            End If
        Next
    End Sub
#End Region

#Region "Draw"
    Private Sub Draw(ByVal iDrawable As Invader.Interfaces.iDrawable, Optional ByVal Forced As Boolean = False)

        If iDrawable.NeedsReDraw OrElse Forced Then
            _BrushFill.Color = iDrawable.FillColor
            ' PrintableShape is read once for the fill and again for the border; for shapes built
            ' on each read, such as Asteroid's, the second read rebuilds the path.
            _Graphic.FillPath(_BrushFill, iDrawable.PrintableShape)
            If iDrawable.HaveBorder Then
                _PenBorder.Color = iDrawable.BorderColor
                _PenBorder.Width = iDrawable.BorderWidth
                _Graphic.DrawPath(_PenBorder, iDrawable.PrintableShape)
            End If
        End If
    End Sub
    Private Sub PreDraw(ByVal iDrawable As Invader.Interfaces.iDrawable, Optional ByVal Forced As Boolean = False)

        If iDrawable.NeedsReDraw OrElse Forced Then
            _BrushFill.Color = _BgColor
            ' Erasing paints the cached old outline in the background colour instead of clearing
            ' the whole surface.
            _Graphic.FillPath(_BrushFill, iDrawable.PrintableShapeOld)

            If iDrawable.HaveBorder Then
                _PenBorder.Color = _BgColor
                ' The border is erased with a stroke 20 pixels wider than it was drawn, for
                ' example 22 for a 2-pixel border, so its edge pixels are covered too.
                _PenBorder.Width = iDrawable.BorderWidth + 20
                _Graphic.DrawPath(_PenBorder, iDrawable.PrintableShapeOld)
            End If
        End If

    End Sub

    Public Sub RedrawAll()
        For Each iDrawable As Invader.Interfaces.iDrawable In _Drawables
            ' Forcing both calls repaints every object whether or not it has moved.
            PreDraw(iDrawable, True)
            Draw(iDrawable, True)
        Next
    End Sub
#End Region

#Region "Dispose"
    Public Sub Dispose()
        ' The timer is disposed first so that no Tick fires against the pen, brush and Graphics
        ' disposed after it.
        timer.Dispose()
        _PenBorder.Dispose()
        _BrushFill.Dispose()
        _Saucers.Clear()
        _PlayerShipsDead.Clear()
        _Asteroids.Clear()
        _Graphic.Dispose()
        _PlayerShips.Clear()
    End Sub
#End Region


End Class

End Namespace
