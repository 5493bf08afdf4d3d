' Runs one round of the asteroid game on a caller-supplied Graphics surface, driven by a Windows
' Forms timer. Each tick reads the keyboard, moves every movable object, finds and resolves
' collisions, erases and repaints changed shapes, and drops shots that left the field. Asteroids,
' saucers and live ships are kept in typed collections that are handed the shared _Drawables and
' _Movables lists, and the tick loops walk those shared lists. A caller constructs the game, which
' already creates the ships and the first level, then may set player keys, names and colors before
' Start. Pause stops ticking, and ScoreChange and GameOver report progress outward.
Imports System.Configuration
Imports System.Drawing.Drawing2D
Public Class Game
    'Call the GetAsyncKeyState function from Win32 API
    Private Declare Function GetAsyncKeyState Lib "user32" _
        (ByVal vKey As Integer) As Integer
    ''' <summary>
    ''' Selects which of a player's five control key codes SetPlayerKey stores.
    ''' </summary>
    Public Enum Key
        Forward
        Reverse
        Left
        Right
        Fire
    End Enum
    'Events

    Public Event GameOver(ByVal DeadPlayers As Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection)
    Public Event ScoreChange(ByVal PlayerShip As PlayerShip)

    Private _Drawables As New Asteroids_Net.TypedCollections.InterfaceCollections.iDrawableCollection
    Private _Movables As New Asteroids_Net.iMovableCollection
    ''' <summary>
    ''' The collision scan stops once the list holds more than this many pairs, so at most five
    ''' pairs are handled per tick; later pairs are found again on a following tick if they still
    ''' overlap.
    ''' </summary>
    Private Const _MaxCollisionsPerTick As Integer = 4
    Private _Asteroids As Asteroids_Net.TypedCollections.ObjectCollections.AsteroidCollection
    Private _Saucers As Asteroids_Net.TypedCollections.ObjectCollections.SaucerCollection
    ''' <summary>
    ''' The number of asteroids a new level spawns and the number of saucer chances per ship;
    ''' saucers only appear above level 2.
    ''' </summary>
    Private _GameLevel As Integer
    Private _PlayerShips As Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection
    Private _PlayerShipsDead As Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection
    ' Every ship in the order it was created: its index here is its score slot, also after it is out.
    Private _PlayerShipSlots As New Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection
    Private _GameArea As Drawing.Size
    Private _ShipAccelerationAmount As Decimal = 1
    Private _ShipDecelerationAmount As Decimal = 1
    ''' <summary>
    ''' Equals pi/30 radians, six degrees per tick while a turn key is held, so a full turn takes 60
    ''' ticks.
    ''' </summary>
    Private _ShipTurnAmount As Decimal = 0.1047197551196598333333333333D
    'Drawing stuff
    Private _PenBorder As New Pen(Color.Black)
    Private _BrushFill As New SolidBrush(Color.Black)
    ''' <summary>
    ''' A Forms timer raises Tick on the UI thread, so moving, drawing and collision handling never
    ''' overlap.
    ''' </summary>
    Private _timer As New System.Windows.Forms.Timer
    Private _Graphic As Graphics
    Private _BgColor As Drawing.Color
    'Add images if it is not to be drawn as circles and triangles
    Private _AsteroidImages As System.Windows.Forms.ImageList
    'Public Properties
    Default Public ReadOnly Property IndexOfPlayerShip(ByVal PlayerShip As PlayerShip) As Integer
        Get
            ' Uses the slot list rather than the live list, so a ship keeps its index after other
            ' ships are removed.
            Return _PlayerShipSlots.IndexOf(PlayerShip)
        End Get
    End Property
    'Public Subs
    Public Sub New(ByVal NumberOfPlayers As Integer, ByVal Graphic As Graphics, ByVal BgColor As Drawing.Color, ByVal GameLevel As Integer, ByVal gameSpeed As Integer, ByVal GameSize As Drawing.Size, ByVal AsteroidImages As System.Windows.Forms.ImageList)
        ' Only these three collections receive the shared lists, while the dead-ship list does
        ' not, so a ship that is out is no longer walked by Tick.
        _Asteroids = New Asteroids_Net.TypedCollections.ObjectCollections.AsteroidCollection(_Drawables, _Movables)
        _Saucers = New Asteroids_Net.TypedCollections.ObjectCollections.SaucerCollection(_Drawables, _Movables)
        _PlayerShips = New Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection(_Drawables, _Movables)
        _PlayerShipsDead = New Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection
        _Graphic = Graphic
        _GameArea = GameSize
        _AsteroidImages = AsteroidImages
        _BgColor = Bgcolor
        _GameLevel = GameLevel
        _timer.Enabled = False
        ' The Forms timer interval is in milliseconds, so a larger gameSpeed gives slower play.
        _timer.Interval = gameSpeed
        AddHandler _timer.Tick, AddressOf Tick

        ' The loop reuses the parameter as its counter, but VB evaluates the upper bound once, so
        ' exactly NumberOfPlayers ships are created.
        For NumberOfPlayers = 0 To NumberOfPlayers - 1
            CreatePlayer()
        Next
        ' Runs after the ships exist, so NewLevel's saucer pass covers every ship.
        NewLevel()
        'New asteroids on the screen
        _Graphic.SmoothingMode = SmoothingMode.HighSpeed
    End Sub

    ''' <summary>
    ''' Player is 1-based and indexes the live ship list, which shrinks as ships go out, so after a
    ''' removal a number can reach a different ship.
    ''' </summary>
    Public WriteOnly Property SetPlayerKey(ByVal Player As Integer, ByVal key As Game.Key) As Integer
        Set(ByVal Value As Integer)
            Select Case key
                Case Key.Fire
                    _PlayerShips(Player - 1)._KeyFire = Value
                Case Key.Forward
                    _PlayerShips(Player - 1)._KeyAccelerate = Value
                Case Key.Left
                    _PlayerShips(Player - 1)._KeyLeft = Value
                Case Key.Reverse
                    _PlayerShips(Player - 1)._KeyDecelerate = Value
                Case Key.Right
                    _PlayerShips(Player - 1)._KeyRight = Value
            End Select
        End Set
    End Property
    Public WriteOnly Property SetPlayerName(ByVal Player As Integer) As String
        Set(ByVal Value As String)
            _PlayerShips(Player - 1).Name = Value
        End Set
    End Property
    Public WriteOnly Property SetPlayerColor(ByVal Player As Integer) As System.Drawing.Color
        Set(ByVal Value As System.Drawing.Color)
            _PlayerShips(Player - 1).Color = Value
        End Set
    End Property
    ''' <summary>
    ''' GetAsyncKeyState also sets the low bit when the key was pressed since the last query. The
    ''' first query clears that bit, so the second is 0 unless the key is held now, and only a key
    ''' held now acts.
    ''' </summary>
    Private Sub Input()
        ' Get what keys are pressed GetAsyncKeyState returns
        ' 00000000 00000000 when the key is not pressed and
        ' 10000000 00000000 when the key is in the down state
        For Each Playership As PlayerShip In _PlayerShips
            If GetAsyncKeyState(Playership._KeyFire) <> 0 Then
                If GetAsyncKeyState(Playership._KeyFire) <> 0 Then
                    Playership.Fire()
                End If
            End If
            ' Each held key acts once per tick; both speed keys held together apply a deceleration
            ' and then an acceleration of equal amounts.
            If GetAsyncKeyState(Playership._KeyDecelerate) <> 0 Then
                If GetAsyncKeyState(Playership._KeyDecelerate) <> 0 Then
                    Playership.Speed_Change(Asteroids_Net.PlayerShip.SpeedChange.Minus, _ShipDecelerationAmount)
                End If
            End If
            If GetAsyncKeyState(Playership._KeyAccelerate) <> 0 Then
                If GetAsyncKeyState(Playership._KeyAccelerate) <> 0 Then
                    Playership.Speed_Change(Asteroids_Net.PlayerShip.SpeedChange.Plus, _ShipAccelerationAmount)
                End If
            End If
            If GetAsyncKeyState(Playership._KeyLeft) <> 0 Then
                If GetAsyncKeyState(Playership._KeyLeft) <> 0 Then
                    Playership.Direction_Change(Asteroids_Net.Ship.TurnChange.Left, _ShipTurnAmount)
                End If
            End If
            If GetAsyncKeyState(Playership._KeyRight) <> 0 Then
                If GetAsyncKeyState(Playership._KeyRight) <> 0 Then
                    Playership.Direction_Change(Asteroids_Net.Ship.TurnChange.Right, _ShipTurnAmount)
                End If
            End If
        Next
    End Sub
    Public Sub Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Order matters: input changes speed and heading, Move applies them, and only then are
        ' overlaps tested and the new positions drawn.
        Input()
        ' The count is read once when the loop starts.
        For Move As Integer = 0 To _Movables.Count - 1
            _Movables.Item(Move).Move()
        Next
        CollisionCheck()
        ' PreDraw erases the previous outline with the background and Draw paints the current one;
        ' both skip objects whose NeedsReDraw is false, which for an asteroid means it moved less
        ' than two pixels.
        For Each Drawable As Asteroids_Net.Interfaces.iDrawable In _Drawables
            PreDraw(Drawable)
            Draw(Drawable)
        Next


        'Clear outside area shots
        For Each PlayerShip As Asteroids_Net.Interfaces.iCanFire In _PlayerShips
            ClearShots(PlayerShip)
        Next
        For Each Saucer As Asteroids_Net.Interfaces.iCanFire In _Saucers
            ClearShots(Saucer)
        Next
    End Sub
    'Private Subs
    Private Sub CrashSaucer(ByVal Saucer As Saucer, ByVal DamageInflictedBy As Asteroids_Net.Interfaces.iMovable)
        ' A saucer takes no damage from saucers, asteroids or shots owned by a saucer; any other
        ' collider costs it a crash.
        If Not TypeOf DamageInflictedBy Is Saucer AndAlso Not TypeOf DamageInflictedBy Is Asteroid AndAlso Not (TypeOf DamageInflictedBy Is ShootingShip.Shot AndAlso TypeOf (DirectCast(DamageInflictedBy, ShootingShip.Shot).Owner) Is Saucer) Then

            Saucer.Crash()
            ' Only at zero energy is the saucer erased and removed, together with every shot it
            ' still owns.
            If Saucer.Energi = 0 Then
                PreDraw(Saucer)
                _Saucers.Remove(Saucer)
                ClearShots(Saucer, True)
            End If
        End If
    End Sub
    Private Sub CrashPlayerShip(ByVal PlayerShip As PlayerShip, ByVal DamageInflictedBy As Asteroids_Net.Interfaces.iMovable)
        ' A ship is not hurt by its own shots, nor once it is out of the game.
        If _PlayerShips.Contains(PlayerShip) AndAlso (Not TypeOf DamageInflictedBy Is ShootingShip.Shot OrElse DirectCast(DamageInflictedBy, ShootingShip.Shot).Owner IsNot PlayerShip) Then
            ' The forced erase uses the outline from before Crash and any repositioning, so the
            ' old image is cleared even if the ship did not move this tick.
            PreDraw(PlayerShip, True)
            PlayerShip.Crash()
            ' Raised on every hit, not only on score changes, so listeners can refresh the state
            ' that Crash changes.
            RaiseEvent ScoreChange(PlayerShip)
            If PlayerShip.Lives = 0 Then
                ' The ship joins the dead list before leaving the live list; when the last live
                ' ship leaves, GameOver receives all ships that went out.
                _PlayerShipsDead.Add(PlayerShip)
                ClearShots(PlayerShip, True) '   Remove shots from area
                _PlayerShips.Remove(PlayerShip)
                If _PlayerShips.Count = 0 Then
                    RaiseEvent GameOver(_PlayerShipsDead)
                End If
            Else
                ShipStartPosition(PlayerShip)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The scan reports each overlap twice, once in each order, so only the order with the shot
    ''' first adds points: 100 for an asteroid and 500 for a saucer, and only for shots owned by a
    ''' player ship.
    ''' </summary>
    Private Sub ChangeScore(ByVal InvaderMovingObject1 As InvaderMovingObject, ByVal InvaderMovingObject2 As InvaderMovingObject)
        If TypeOf InvaderMovingObject1 Is ShootingShip.Shot AndAlso TypeOf InvaderMovingObject2 Is Asteroid Then
            If TypeOf DirectCast(InvaderMovingObject1, ShootingShip.Shot).Owner Is Asteroids_Net.PlayerShip Then
                CType(DirectCast(InvaderMovingObject1, ShootingShip.Shot).Owner, PlayerShip).Score += 100
                RaiseEvent ScoreChange(DirectCast(InvaderMovingObject1, ShootingShip.Shot).Owner)
            End If
        ElseIf TypeOf InvaderMovingObject1 Is ShootingShip.Shot AndAlso TypeOf InvaderMovingObject2 Is Saucer Then
            If TypeOf DirectCast(InvaderMovingObject1, ShootingShip.Shot).Owner Is PlayerShip Then
                CType(DirectCast(InvaderMovingObject1, ShootingShip.Shot).Owner, PlayerShip).Score += 500
                RaiseEvent ScoreChange(DirectCast(InvaderMovingObject1, ShootingShip.Shot).Owner)
            End If
        End If
    End Sub
    Private Sub CrashShot(ByVal Shot As ShootingShip.Shot, ByVal DamageInflictedBy As Asteroids_Net.Interfaces.iMovable)
        ' A shot that touches its own owner is kept.
        If Not Shot.Owner Is DamageInflictedBy Then
            PreDraw(Shot)
            Shot.Owner.Shots.Remove(Shot)
        End If
    End Sub
    Private Sub CollisionCheck()
        Dim CrashObjectsList As Collection '' items (i)(j): j=1 DamageReceiver, j=2 DamageInflictedBy
        ' Every ordered pair of movables is tested, so both objects of a collision appear once as
        ' the damage receiver in the first slot.
        For Each Mover As InvaderMovingObject In _Movables
            For Each Invader As InvaderMovingObject In _Movables
                If InvaderMovingObject.Collide(Mover, Invader) Then
                    ' Points are added during the scan, before any object is removed.
                    ChangeScore(Mover, Invader) 'Add score
                    If CrashObjectsList Is Nothing Then
                        CrashObjectsList = New Collection
                    End If
                    Dim CollisionObjects As New Collection
                    CollisionObjects.Add(Mover)
                    CollisionObjects.Add(Invader)
                    CrashObjectsList.Add(CollisionObjects)
                    If Not CrashObjectsList Is Nothing AndAlso CrashObjectsList.Count > _MaxCollisionsPerTick Then Exit For
                End If
            Next
            If Not CrashObjectsList Is Nothing AndAlso CrashObjectsList.Count > _MaxCollisionsPerTick Then Exit For
        Next
        ' The crash handlers run only after both loops finish, so no object is added or removed
        ' while the For Each loops are still walking _Movables.
        If Not CrashObjectsList Is Nothing Then
            For Each CollidingObjects As Collection In CrashObjectsList
                If TypeOf CollidingObjects(1) Is Asteroid Then
                    CrashAsteroid(CollidingObjects(1), CollidingObjects(2))
                ElseIf TypeOf CollidingObjects(1) Is Saucer Then
                    CrashSaucer(CollidingObjects(1), CollidingObjects(2))
                ElseIf TypeOf CollidingObjects(1) Is PlayerShip Then
                    CrashPlayerShip(CollidingObjects(1), CollidingObjects(2))
                ElseIf TypeOf CollidingObjects(1) Is ShootingShip.Shot Then
                    CrashShot(CollidingObjects(1), CollidingObjects(2))
                End If

            Next
        End If
        ' Clearing the last asteroid raises the level by one, so the next wave holds one rock more
        ' than the last.
        If _Asteroids.Count = 0 Then _GameLevel += 1 : NewLevel()

    End Sub
    Private Sub CreatePlayer()
        ' The ship starts off-screen at -50,-50, and ShipStartPosition moves it only when its live
        ' index is 0 to 3.
        Dim NewPlayerShip As New PlayerShip(New Point(-50, -50), New Size(30, 30), Color.Black, _GameArea, -1, Color.Yellow, 4, CInt(configurationsettings.AppSettings("NrOfShotsOnScreen")), _Drawables, _Movables, CInt(configurationsettings.AppSettings("NrOfLives")))
        NewPlayerShip.MaxVelocity = 10
        _PlayerShips.Add(NewPlayerShip)
        _PlayerShipSlots.Add(NewPlayerShip)
        ShipStartPosition(NewPlayerShip)
        CreateSaucer(NewPlayerShip)
    End Sub
    Private Sub CreateSaucer(ByVal NewPlayerShip As PlayerShip)
        ' At level 3 or higher each of _GameLevel tries adds a saucer when CInt(Rnd()*5) rounds to
        ' 2, which happens for Rnd()*5 from 1.5 to 2.5, about one try in five.
        If _GameLevel > 2 Then
            For a As Integer = 0 To _GameLevel - 1
                If CInt(Rnd() * 5) = 2 Then
                    Dim Saucer As New Saucer(New Size(80, 20), NewPlayerShip, 4, _GameArea, _Drawables, _Movables, CInt(configurationsettings.AppSettings("SaucerEnergi")))
                    Saucer.MaxVelocity = 4
                    _Saucers.Add(Saucer)
                End If
            Next
        End If
    End Sub
    Private Sub ShipStartPosition(ByVal PlayerShip As PlayerShip)
        ' The corner comes from the ship's current index in the live list, so after another ship
        ' goes out a respawning ship can take a different corner.
        Select Case _PlayerShips.IndexOf(PlayerShip)
            Case 0
                PlayerShip.Position = New Drawing.Point(20, 20)
                PlayerShip.DirectionRadians = 0.0
            Case 1
                PlayerShip.Position = New Drawing.Point(_GameArea.Width - 20 - PlayerShip.Size.Width, 20)
                PlayerShip.DirectionRadians = 0.0
            Case 2
                PlayerShip.Position = New Drawing.Point(20, _GameArea.Height - 20 - PlayerShip.Size.Height)
                PlayerShip.DirectionRadians = Math.PI
            Case 3
                PlayerShip.Position = New Drawing.Point(_GameArea.Width - 20 - PlayerShip.Size.Height, _GameArea.Height - 20 - PlayerShip.Size.Height)
                PlayerShip.DirectionRadians = Math.PI
        End Select
    End Sub
    ''' <summary>
    ''' Both halves are built at once, turned pi/4 left and right of the parent's heading, and
    ''' pushed apart until they no longer overlap.
    ''' </summary>
    Private Sub CrashAsteroid(ByVal AsteroidToDivide As Asteroid, ByVal DamageInflictedBy As Asteroids_Net.Interfaces.iMovable)
        AsteroidToDivide.Crash()
        Dim Asteroid1 As Asteroid = AsteroidToDivide.NewAsteroid1(_PlayerShips)
        Dim Asteroid2 As Asteroid = AsteroidToDivide.NewAsteroid2(_PlayerShips)
        While InvaderMovingObject.Collide(Asteroid1, Asteroid2)
            Asteroid1.Move() ' Move this asteroid N times to unoverlap the shapes
            Asteroid2.Move() ' Move this asteroid N times to unoverlap the shapes
        End While
        ' A rock of weight 1 leaves nothing behind: its halves are made but never added, so a
        ' level-start rock of weight 3 yields at most 2 + 4 pieces.
        If AsteroidToDivide.StoneWeight > 1 Then
            _Asteroids.Add(Asteroid1) ' Add these asteroids
            _Asteroids.Add(Asteroid2)
        End If
        ' Forced erase, because a removed rock is never visited by the Tick drawing loop again.
        PreDraw(AsteroidToDivide, True) ' Remove this asteroid
        _Asteroids.Remove(AsteroidToDivide) ' Remove this asteroid
    End Sub
    Private Sub ClearShots(ByVal FireingObject As Asteroids_Net.Interfaces.iCanFire, Optional ByVal AllShots As Boolean = False)
        ' With AllShots true every shot is erased and removed, which is used when its owner leaves
        ' the game.
        For Each Shot As ShootingShip.Shot In FireingObject.Shots
            If Shot.OutOfGameArea OrElse AllShots Then
                PreDraw(Shot, True)
                ' Removing ends this enumeration, so scanning restarts by recursion and the
                ' current loop exits. Depth equals the number of shots removed.
                FireingObject.Shots.Remove(Shot)
                ClearShots(FireingObject, AllShots)
                Exit For
            End If
        Next
    End Sub
    Private Sub Draw(ByVal iDrawable As Asteroids_Net.Interfaces.iDrawable, Optional ByVal Forced As Boolean = False)
        If iDrawable.NeedsReDraw OrElse Forced Then
            _BrushFill.Color = iDrawable.FillColor
            ' For an asteroid, reading PrintableShape rebuilds the path and stores it as the old
            ' shape that the next PreDraw erases.
            _Graphic.FillPath(_BrushFill, iDrawable.PrintableShape)
            If iDrawable.HaveBorder Then
                _PenBorder.Color = iDrawable.BorderColor
                _PenBorder.Width = iDrawable.BorderWidth
                _Graphic.DrawPath(_PenBorder, iDrawable.PrintableShape)
            End If
        End If
    End Sub
    Private Sub PreDraw(ByVal iDrawable As Asteroids_Net.Interfaces.iDrawable, Optional ByVal Forced As Boolean = False)
        If iDrawable.NeedsReDraw OrElse Forced Then
            ' With the ShowDrawTrace setting at "1", erased areas are filled red instead of
            ' background so the redraw regions can be seen.
            If (Configurationsettings.AppSettings("ShowDrawTrace") = "1") Then
                _BrushFill.Color = Color.Red
            Else
                _BrushFill.Color = _BgColor
            End If
            ' The fill uses PrintableShapeOld, the outline drawn last time, not the current
            ' position.
            _Graphic.FillPath(_BrushFill, iDrawable.PrintableShapeOld)
            If iDrawable.HaveBorder Then
                _PenBorder.Color = _BgColor
                _PenBorder.Width = iDrawable.BorderWidth
                _Graphic.DrawPath(_PenBorder, iDrawable.PrintableShapeOld)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Forces an erase and repaint of every drawable, whether or not it moved.
    ''' </summary>
    Public Sub RedrawAll()
        For Each Drawable As Asteroids_Net.Interfaces.iDrawable In _Drawables
            PreDraw(Drawable, True)
            Draw(Drawable, True)
        Next
    End Sub
    ''' <summary>
    ''' The Graphics object supplied by the caller is disposed here as well, so the caller must not
    ''' draw with it afterwards.
    ''' </summary>
    Public Sub Dispose()
        _timer.Dispose()
        _PenBorder.Dispose()
        _BrushFill.Dispose()
        _Saucers.Clear()
        _PlayerShipsDead.Clear()
        _Asteroids.Clear()
        _Graphic.Dispose()
        _PlayerShips.Clear()
    End Sub
    ''' <summary>
    ''' Raises ScoreChange once per live ship so listeners show the starting values before the first
    ''' tick.
    ''' </summary>
    Public Sub Start()
        _timer.Enabled = True
        For Each PlayerShip As PlayerShip In _PlayerShips
            RaiseEvent ScoreChange(PlayerShip)
        Next
    End Sub
    ''' <summary>
    ''' Only stops the timer; the state stays, and Start resumes from it.
    ''' </summary>
    Public Sub Pause()
        _timer.Enabled = False
    End Sub
    Private Sub NewLevel()
        Randomize()
        For a As Integer = 0 To _GameLevel - 1
            Dim RandomImage As Integer
            ' CInt rounds to the nearest integer, so the result can equal the image count, for
            ' example 0.9 times 4 gives 3.6 and then 4, and the loop below draws again until the
            ' index is in range.
            RandomImage = CInt(Rnd() * _AsteroidImages.Images.Count)
            While RandomImage < 0 Or RandomImage > _AsteroidImages.Images.Count - 1
                Randomize()
                RandomImage = CInt(Rnd() * _AsteroidImages.Images.Count)
            End While

            ' A weight of -1 makes each new rock weight 3, entering above the top edge with a
            ' random heading.
            Dim NewAsteroid As New Asteroid(-1, _GameArea, Rnd() * System.Math.PI * 2, _AsteroidImages.Images(RandomImage), configurationsettings.AppSettings("SizeMultiplierAsteroid"))
            _Asteroids.Add(NewAsteroid)
        Next
        ' Each live ship gets a new round of saucer chances at every level.
        For Each PlayerShip As PlayerShip In _PlayerShips
            CreateSaucer(PlayerShip)
        Next
    End Sub
End Class
