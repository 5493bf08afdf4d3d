Imports System.Reflection
Imports System.Collections.Generic
Imports Asteroids_Net.TypedCollections.ObjectCollections

' Tests run one at a time: the game reads the one X keyboard, and Windows Forms wants one thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reads the game's private state and sets up a game as frmGame builds one, on a bitmap.
''' </summary>
Friend Module Peek
    Public ReadOnly Area As New Size(800, 600)

    Public Function Field(Of T)(ByVal Target As Object, ByVal Name As String) As T
        Return DirectCast(Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target), T)
    End Function

    Public Function SizeOf(ByVal Item As InvaderMovingObject) As Size
        Return DirectCast(GetType(InvaderMovingObject).GetProperty("Size", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Item), Size)
    End Function

    ' The bitmaps that the games draw on, kept from the collector.
    Private ReadOnly Canvases As New List(Of Bitmap)

    Public Function NewGame(ByVal Players As Integer, ByVal Level As Integer) As Game
        Dim Images As New ImageList()
        Images.Images.Add(New Bitmap(100, 100))
        Canvases.Add(New Bitmap(Area.Width, Area.Height))
        Return New Game(Players, Graphics.FromImage(Canvases(Canvases.Count - 1)), Color.MidnightBlue, Level, 30, Area, Images)
    End Function

    Public Function Ships(ByVal Game As Game) As PlayerShipCollection
        Return Field(Of PlayerShipCollection)(Game, "_PlayerShips")
    End Function

    Public Function Rocks(ByVal Game As Game) As AsteroidCollection
        Return Field(Of AsteroidCollection)(Game, "_Asteroids")
    End Function

    ''' <summary>Clears the field's rocks and puts one of the given weight at Position.</summary>
    Public Function OnlyRock(ByVal Game As Game, ByVal Weight As Integer, ByVal Position As Point) As Asteroid
        While Rocks(Game).Count > 0
            Rocks(Game).Remove(Rocks(Game)(0))
        End While
        Dim Rock As New Asteroid(Weight, Area, 0, Nothing, 1)
        Rock.Position = Position
        Rocks(Game).Add(Rock)
        Return Rock
    End Function

    ''' <summary>A standing shot of Ship's, centred on Target.</summary>
    Public Sub ShootAt(ByVal Ship As ShootingShip, ByVal Target As InvaderMovingObject)
        Ship.Shots.Add(New ShootingShip.Shot(Ship, Area, New Point(Target.CenterPosition.X - 5, Target.CenterPosition.Y - 5), 0, 0, Color.Yellow, New Size(10, 10)))
    End Sub

    Public Sub Tick(ByVal Game As Game, Optional ByVal Times As Integer = 1)
        For i As Integer = 1 To Times
            Game.Tick(Nothing, EventArgs.Empty)
        Next
    End Sub

    ''' <summary>Holds a key down on the X display while Action runs, as a player would.</summary>
    Public Sub Holding(ByVal Key As String, ByVal Action As Action)
        Process.Start("xdotool", "keydown " & Key).WaitForExit()
        Try
            Action()
        Finally
            Process.Start("xdotool", "keyup " & Key).WaitForExit()
        End Try
    End Sub
End Module
