Imports System.Runtime.InteropServices

''' <summary>
''' A game as frmGame runs it: Tick reads the keys, moves, collides, draws and drops shots.
''' </summary>
Public Class GameTests
    ''' <summary>
    ''' Declared against winmm.dll; the test reads this count before and after a tick to check that
    ''' a hit played a sound.
    ''' </summary>
    <DllImport("winmm.dll")>
    Private Shared Function PlayedSounds() As Integer
    End Function

    <Fact>
    Public Sub ShipsStartAtTheirCornersInTheirOwnSlots()
        ' With an 800 by 600 area, the four corners are (20, 20), (750, 20), (20, 550) and (750,
        ' 550), and ships fill them in slot order.
        Dim Game As Game = NewGame(4, 1)
        Dim Fleet = Ships(Game)
        Assert.Equal(New Point(20, 20), Fleet(0).Position)
        Assert.Equal(New Point(Area.Width - 50, 20), Fleet(1).Position)
        Assert.Equal(New Point(20, Area.Height - 50), Fleet(2).Position)
        Assert.Equal(New Point(Area.Width - 50, Area.Height - 50), Fleet(3).Position)
        For Slot As Integer = 0 To 3
            ' Game's default indexer takes a ship and returns its slot, which is the ship's index
            ' in the fleet.
            Assert.Equal(Slot, Game(Fleet(Slot)))
        Next
    End Sub

    <Fact>
    Public Sub HeldKeysTurnMoveAndFireWithinTheShotLimits()
        Dim Game As Game = NewGame(1, 1)
        Dim Ship As PlayerShip = Ships(Game)(0)
        ' A single rock away from the start corner keeps the field from being empty while the ship
        ' moves and fires.
        OnlyRock(Game, 3, New Point(600, 400))
        ' Players are numbered from 1 here, while slots count from 0; this rebinds the first
        ' player's fire key to A.
        Game.SetPlayerKey(1, Game.Key.Fire) = Keys.A
        ' One tick reads the key that xdotool holds on the X display, so a single held tick is one
        ' turn step.
        Holding("Left", Sub() Tick(Game))
        Assert.Equal(0.1047197551196598333333333333D, Ship.DirectionRadians)
        ' Three ticks of thrust are enough to move the ship off its start point.
        Holding("Up", Sub() Tick(Game, 3))
        Assert.NotEqual(New Point(20, 20), Ship.Position)
        ' ShotDelay 11: the first shot needs twelve moves, the next another eleven.
        Tick(Game, 8)
        ' The ticks so far add up to 1 + 3 + 8 = 12, so fire held on the thirteenth tick gives the
        ' first shot.
        Holding("a", Sub() Tick(Game))
        Assert.Equal(1, Ship.Shots.Count)
        ' Ten more ticks are one short of the eleven-tick delay, so no second shot comes yet.
        Holding("a", Sub() Tick(Game, 10))
        Assert.Equal(1, Ship.Shots.Count)
        ' This is the eleventh tick since the first shot, so the delay has passed and a second
        ' shot is added.
        Holding("a", Sub() Tick(Game))
        Assert.Equal(2, Ship.Shots.Count)
        ' NrOfShotsOnScreen 5
        Ship.Shots.Clear()
        For Shot As Integer = 1 To 6
            ' Setting the counter to 20 before every call clears the delay, so only the on-screen
            ' limit decides: Fire returns True for shots one to five and False for the sixth.
            Ship.TicksSinceLastShot = 20
            Assert.Equal(Shot <= 5, Ship.Fire())
        Next
        Assert.Equal(5, Ship.Shots.Count)
    End Sub

    <Fact>
    Public Sub ShotsLeavingTheFieldAreDropped()
        Dim Game As Game = NewGame(1, 1)
        Dim Ship As PlayerShip = Ships(Game)(0)
        OnlyRock(Game, 3, New Point(600, 100))
        ' The ship is moved to mid-field, so its shot starts well inside the edges.
        Ship.Position = New Point(400, 400)
        Ship.TicksSinceLastShot = 20
        Ship.Fire()
        Tick(Game)
        ' After one tick the shot is still on the field.
        Assert.Equal(1, Ship.Shots.Count)
        Tick(Game, 10)
        ' Ten more ticks carry the shot past an edge, and Tick removes it from the ship's list.
        Assert.Equal(0, Ship.Shots.Count)
    End Sub

    <Fact>
    Public Sub AShotRockSplitsScoresAndSounds()
        Dim Game As Game = NewGame(1, 1)
        Dim Ship As PlayerShip = Ships(Game)(0)
        Dim Changed As PlayerShip = Nothing
        ' The handler keeps the ship that ScoreChange reports, so the test can check who scored.
        AddHandler Game.ScoreChange, Sub(Who As PlayerShip) Changed = Who
        Dim Rock As Asteroid = OnlyRock(Game, 3, New Point(400, 300))
        Dim Sounds As Integer = PlayedSounds()
        ' ShootAt places a motionless shot on the rock's centre, so the next tick finds the
        ' overlap.
        ShootAt(Ship, Rock)
        Tick(Game)
        ' The weight-3 rock is replaced by two weight-2 pieces, the shot is used up, and the ship
        ' gains 100 points.
        Assert.Equal(2, Rocks(Game).Count)
        Assert.All(Rocks(Game).Cast(Of Asteroid)(), Sub(Piece) Assert.Equal(2, Piece.StoneWeight))
        Assert.Equal(0, Ship.Shots.Count)
        Assert.Equal(100, Ship.Score)
        Assert.Same(Ship, Changed)
        Assert.True(PlayedSounds() > Sounds)
    End Sub

    <Fact>
    Public Sub TheLightestRockVanishesAndAClearedFieldStartsTheNextLevel()
        ' The game starts at level 2, so clearing the field should take it to level 3.
        Dim Game As Game = NewGame(1, 2)
        Dim Ship As PlayerShip = Ships(Game)(0)
        Dim Rock As Asteroid = OnlyRock(Game, 1, New Point(400, 300))
        ShootAt(Ship, Rock)
        Tick(Game)
        Assert.DoesNotContain(Rock, Rocks(Game).Cast(Of Asteroid)())
        ' Removing the last rock moves the level from 2 to 3, and the new level starts with three
        ' rocks of weight 3.
        Assert.Equal(3, Field(Of Integer)(Game, "_GameLevel"))
        Assert.Equal(3, Rocks(Game).Count)
        Assert.All(Rocks(Game).Cast(Of Asteroid)(), Sub(Piece) Assert.Equal(3, Piece.StoneWeight))
    End Sub

    <Fact>
    Public Sub ASaucerHitScoresShrinksSlowsAndGoesAtNoEnergy()
        Dim Game As Game = NewGame(1, 1)
        Dim Ship As PlayerShip = Ships(Game)(0)
        OnlyRock(Game, 3, New Point(700, 500))
        ' The saucer goes into the game's own private collections, so Tick moves it, draws it and
        ' checks it for hits.
        Dim Saucers = Field(Of TypedCollections.ObjectCollections.SaucerCollection)(Game, "_Saucers")
        Dim Saucer As New Saucer(New Size(80, 20), Ship, 4, Area, Field(Of TypedCollections.InterfaceCollections.iDrawableCollection)(Game, "_Drawables"), Field(Of iMovableCollection)(Game, "_Movables"), 3)
        Saucer.MaxVelocity = 4
        Saucers.Add(Saucer)
        Dim Distance As Integer = InvaderMovingObject.LengthBetweenInPixels(Saucer, Ship)
        ' Five ticks bring the saucer closer to the ship it targets.
        Tick(Game, 5)
        Assert.True(InvaderMovingObject.LengthBetweenInPixels(Saucer, Ship) < Distance)
        ShootAt(Ship, Saucer)
        Tick(Game)
        ' One hit scores 500 points and lowers Energi from 3 to 2. It also shrinks the saucer from
        ' 80x20 to 70x18 and cuts MaxVelocity from 4 to 2.5.
        Assert.Equal(500, Ship.Score)
        Assert.Equal(2, Saucer.Energi)
        Assert.Equal(New Size(70, 18), SizeOf(Saucer))
        Assert.Equal(2.5D, Saucer.MaxVelocity)
        ShootAt(Ship, Saucer)
        Tick(Game)
        ShootAt(Ship, Saucer)
        Tick(Game)
        ' Two more hits bring Energi to 0, and the saucer is removed from _Saucers.
        Assert.Equal(0, Saucer.Energi)
        Assert.False(Saucers.Contains(Saucer))
    End Sub

    <Fact>
    Public Sub ASaucerInTheRowOrColumnOfItsShipHeadsForIt()
        Dim Ship As PlayerShip = Ships(NewGame(1, 1))(0)
        ' The saucer gets fresh empty collections and no game, so only its own Move runs here.
        Dim Saucer As New Saucer(New Size(80, 20), Ship, 4, Area, New TypedCollections.InterfaceCollections.iDrawableCollection, New iMovableCollection, 3)
        Saucer.MaxVelocity = 4
        ' Lined up on the ship's row, the saucer heads left toward the ship at X = 20.
        Saucer.Position = New Point(600, Ship.Position.Y)
        For Moves As Integer = 1 To 5
            Saucer.Move()
        Next
        Assert.True(Saucer.Position.X < 600)
        ' Lined up on the ship's column, the saucer moves up toward Y = 20 after a single move.
        Saucer.Position = New Point(Ship.Position.X, 500)
        Saucer.Move()
        Assert.True(Saucer.Position.Y < 500)
    End Sub

    <Fact>
    Public Sub ARockSplitOnAShipMovesItsPiecesClearAndStaysWhereItWas()
        Dim Game As Game = NewGame(1, 1)
        Dim Rock As Asteroid = OnlyRock(Game, 3, New Point(400, 300))
        ' The ship overlaps the rock, so both new pieces must be placed clear of it.
        Ships(Game)(0).Position = New Point(410, 310)
        For Each Piece As Asteroid In {Rock.NewAsteroid1(Ships(Game)), Rock.NewAsteroid2(Ships(Game))}
            Assert.NotNull(Piece)
            Assert.False(InvaderMovingObject.Collide(Ships(Game)(0), Piece))
        Next
        ' Splitting places the pieces without moving the parent rock.
        Assert.Equal(New Point(400, 300), Rock.Position)
    End Sub

    <Fact>
    Public Sub ACrashCostsALifeAndTheLastEndsTheGame()
        Dim Game As Game = NewGame(2, 1)
        Dim Ship As PlayerShip = Ships(Game)(1)
        Dim Over As TypedCollections.ObjectCollections.PlayerShipCollection = Nothing
        ' GameOver passes the collection of ships whose game has ended.
        AddHandler Game.GameOver, Sub(Dead) Over = Dead
        Ship.Position = OnlyRock(Game, 3, New Point(400, 300)).Position
        ' The crash takes one life, leaving 2, and sends the ship back to its corner at (750, 20).
        Tick(Game)
        Assert.Equal(2, Ship.Lives)
        Assert.Equal(New Point(Area.Width - 50, 20), Ship.Position)
        ' ToArray takes a snapshot, because a ship that runs out of lives is removed from the live
        ' collection during the loop.
        For Each Player As PlayerShip In Ships(Game).Cast(Of PlayerShip)().ToArray()
            While Player.Lives > 0
                Player.Position = OnlyRock(Game, 3, New Point(400, 300)).Position
                ' Two rocks on the last life: a ship that is out takes no second crash.
                If Player.Lives = 1 Then Rocks(Game).Add(New Asteroid(3, Area, 0, Nothing, 1) With {.Position = Player.Position})
                Tick(Game)
            End While
            Assert.Equal(0, Player.Lives)
            ' The second ship keeps slot 1, both after the first ship is out and after it is out
            ' itself.
            Assert.Equal(1, Game(Ship))
        Next
        Assert.Equal(0, Ships(Game).Count)
        ' Both ships are reported once each.
        Assert.Equal(2, Over.Count)
        Assert.Contains(Ship, Over.Cast(Of PlayerShip)())
    End Sub

    <Fact>
    Public Sub TheShotsOfAShipOutOfLivesAndOfAShotDownSaucerLeaveTheGame()
        Dim Game As Game = NewGame(2, 1)
        Dim Ship As PlayerShip = Ships(Game)(0)
        Dim Movables As iMovableCollection = Field(Of iMovableCollection)(Game, "_Movables")
        ' A standing shot away from the rocks stays in play until its owner runs out of lives.
        Ship.Shots.Add(New ShootingShip.Shot(Ship, Area, New Point(400, 100), 0, 0, Color.Yellow, New Size(10, 10)))
        While Ship.Lives > 0
            Ship.Position = OnlyRock(Game, 3, New Point(400, 300)).Position
            Tick(Game)
        End While
        ' After the first ship is out, index 0 holds the second ship; the saucer targets it and
        ' ends at zero energy after one hit.
        Dim Saucer As New Saucer(New Size(80, 20), Ships(Game)(0), 4, Area, Field(Of TypedCollections.InterfaceCollections.iDrawableCollection)(Game, "_Drawables"), Movables, 1)
        Field(Of TypedCollections.ObjectCollections.SaucerCollection)(Game, "_Saucers").Add(Saucer)
        Saucer.Shots.Add(New ShootingShip.Shot(Saucer, Area, New Point(100, 500), 0, 0, Color.Red, New Size(10, 10)))
        ShootAt(Ships(Game)(0), Saucer)
        Tick(Game)
        Assert.Equal(0, Saucer.Energi)
        ' Neither the ship that is out nor the destroyed saucer may still own a shot in the shared
        ' moving list.
        For Each Item As Object In Movables
            If TypeOf Item Is ShootingShip.Shot Then Assert.False(DirectCast(Item, ShootingShip.Shot).Owner Is Ship OrElse DirectCast(Item, ShootingShip.Shot).Owner Is Saucer)
        Next
    End Sub

    <Fact>
    Public Sub RocksWrapOnceFullyPastAnEdgeAndCollideWithinHalfTheirWidths()
        Dim Rock As New Asteroid(1, Area, CDec(Math.PI / 2), Nothing, 1)
        ' A weight-1 rock measures 25 by 25.
        Assert.Equal(New Size(25, 25), SizeOf(Rock))
        Rock.Position = New Point(Area.Width - 1, 300)
        ' Starting one pixel inside the right edge, a single move at pi/2 places it just left of X
        ' = 0.
        Rock.Move()
        Assert.InRange(Rock.Position.X, -25, -1)
        Dim Big As New Asteroid(2, Area, 0, Nothing, 1)
        Dim Other As New Asteroid(2, Area, 0, Nothing, 1)
        Big.Position = New Point(100, 300)
        Other.Position = New Point(149, 300)
        ' Centres 49 px apart count as a collision; at 50 px apart they do not.
        Assert.True(InvaderMovingObject.Collide(Big, Other))
        Other.Position = New Point(150, 300)
        Assert.False(InvaderMovingObject.Collide(Big, Other))
    End Sub
End Class
