' Adds firing to a ship. Each ship owns a shot collection built from the shared drawable and
' movable collections, caps how many shots it holds, and keeps its shot speed above its own limit.
' Fire creates a Shot at the ship's nose with the same heading, and Move advances the ship and
' then every shot it owns. The nested Shot is a moving object that is never wrapped at the edges
' and flags itself once it leaves the game area. It draws the same five-point outline as the
' player ship, at its own size.
Imports Invader.Interfaces
Imports Invader.TypedCollections.InterfaceCollections

Namespace Invader
Public Class ShootingShip
    Inherits Ship
    Implements iCanFire

    Sub New( _
        ByVal Position As Point, _
        ByVal Size As Size, _
        ByVal Color As Color, _
        ByVal GameArea As Size, _
        ByVal ShotColor As Color, _
        ByVal ShotVelocity As Decimal, _
        ByVal MaxNrOfShotsOnScreen As Integer, _
        ByVal iDrawableCollection As iDrawableCollection, _
        ByVal iMovableCollection As iMovableCollection _
        )

        ' Base construction must come first, because the ShotVelocity setter below reads
        ' MaxVelocity.
        MyBase.New(Position, Size, Color, GameArea)

        _Shots = New TypedCollections.ObjectCollections.ShotCollection(iDrawableCollection, iMovableCollection)
        ' Uses the property, so the speed is raised above MaxVelocity if needed.
        Me.ShotVelocity = ShotVelocity
        _MaxNrOfShotsOnScreen = MaxNrOfShotsOnScreen
        _ShotColor = ShotColor
    End Sub

    Private _ShotVelocity As Decimal
    Private _ShotColor As Color
    Private _MaxNrOfShotsOnScreen As Integer

    Private _Shots As TypedCollections.ObjectCollections.ShotCollection

    Public Property ShotVelocity() As Decimal Implements iCanFire.ShotVelocity
        Get
            Return _ShotVelocity
        End Get
        Set(ByVal Value As Decimal)
            ' Any value below MaxVelocity is replaced by MaxVelocity + 1; with MaxVelocity 5,
            ' setting 3 stores 6 while 8 is kept. With MaxVelocity -1 (no limit), a value below -1
            ' becomes 0.
            If Value < MaxVelocity Then
                _ShotVelocity = MaxVelocity + 1
            Else
                _ShotVelocity = Value
            End If
        End Set
    End Property

    Public Overloads Overrides Property MaxVelocity() As Decimal
        Get
            Return MyBase.maxvelocity()
        End Get
        Set(ByVal Value As Decimal)
            ' Raising the ship's limit also lifts the shot speed above it, so shots stay faster
            ' than the ship.
            MyBase.maxvelocity() = Value
            If _ShotVelocity < MaxVelocity Then
                _ShotVelocity = MaxVelocity + 1
            End If
        End Set
    End Property

    Public Property MaxNrOfShotsOnScreen() As Integer
        Get
            Return _MaxNrOfShotsOnScreen
        End Get
        Set(ByVal Value As Integer)
            _MaxNrOfShotsOnScreen = Value
        End Set
    End Property

    Public Sub Fire() Implements iCanFire.Fire
        ' Firing is ignored once the number of shots in the collection has reached the cap.
        If Shots.Count < _MaxNrOfShotsOnScreen Then
            ' The spawn point is the nose on the ellipse around the centre, the same point as
            ' vertex A of the player outline; with Position (100,100), size 20x20 and heading 0 it
            ' is (110,120).
            Dim Pos As Point = New Point( _
                Position.X + (Size.Width / 2) + (Math.Sin(DirectionRadians) * (Size.Width / 2)), _
                Position.Y + (Size.Height / 2) + (Math.Cos(DirectionRadians) * Size.Height / 2))

            ' Shots are 10x10 and keep the ship's heading at the moment of firing.
            Dim Shot As Shot = New Shot(Me, GameArea, Pos, _ShotVelocity, DirectionRadians, _ShotColor, New Size(10, 10))
            _Shots.Add(Shot)

        End If
    End Sub

    Public ReadOnly Property Shots() As TypedCollections.ObjectCollections.ShotCollection Implements iCanFire.Shots
        Get
            Return _Shots
        End Get
    End Property

    ''' <summary>
    ''' Interface view of MaxNrOfShotsOnScreen, backed by the same field as the public property.
    ''' </summary>
    Private Property MaxNrOfShotsOnScreen1() As Integer Implements iCanFire.MaxNrOfShotsOnScreen
        Get
            Return _MaxNrOfShotsOnScreen
        End Get
        Set(ByVal Value As Integer)
            _MaxNrOfShotsOnScreen = Value
        End Set
    End Property

    Public Property ShotColor() As Color Implements iCanFire.ShotColor
        Get
            Return _ShotColor
        End Get
        Set(ByVal Value As Color)
            _ShotColor = Value
        End Set
    End Property

    Public Overloads Overrides Sub Move()
        ' The ship moves first, then each owned shot advances one step.
        MyBase.Move()

        'Now move all the Shots.
        For Each Shot As Shot In _Shots
            Shot.Move()
        Next
    End Sub

    ''' <summary>
    ''' Projectile fired by a ShootingShip; Owner lets callers tell which ship fired it.
    ''' </summary>
    Public Class Shot
        Inherits InvaderMovingObject
        Implements iDrawable

        Public Sub New(ByVal ShootingShip As ShootingShip, ByVal GameArea As Size, ByVal startPosition As Point, ByVal ShotVelocity As Decimal, ByVal direction As Decimal, ByVal shotBgColor As Color, ByVal Size As Size)
            MyBase.New(startPosition, Size, GameArea)

            ' -1 removes the speed limit, so the Velocity setter below stores ShotVelocity without
            ' clamping.
            MaxVelocity = -1
            Color = shotBgColor
            ' Velocity and DirectionRadians each recompute the step deltas, so after both setters
            ' run the deltas match the given speed and heading.
            Velocity = ShotVelocity
            DirectionRadians = direction
            _ShootingShip = ShootingShip

        End Sub

        ''' <summary>
        ''' Set by Move and never cleared, so a shot that has left the area stays flagged.
        ''' </summary>
        Private _OutOfGameArea As Boolean = False
        Private _ShootingShip As ShootingShip

        Public ReadOnly Property Owner() As ShootingShip
            Get
                Return _ShootingShip
            End Get
        End Property

        Public ReadOnly Property BgColor() As Color
            Get
                Return Color
            End Get
        End Property


        Public Overloads Overrides Sub Move()
            MyBase.Move()
            ' Inside means overlapping the area, both horizontally and vertically; with area width
            ' 800 and shot width 10, any X from -10 to 800 counts as inside.
            If Position.X + Size.Width >= 0 AndAlso _
               Position.X <= GameArea.Width AndAlso _
               Position.Y <= GameArea.Height AndAlso _
              Position.Y + Size.Height >= 0 Then
            Else
                _OutOfGameArea = True
            End If
        End Sub

        Public ReadOnly Property OutOfGameArea() As Boolean
            Get
                Return _OutOfGameArea
            End Get
        End Property

#Region " iDrawable "

        Public ReadOnly Property PrintableShape() As System.Drawing.Drawing2D.GraphicsPath Implements iDrawable.PrintableShape
            Get
                Return Me.GraphicsPath(False)
            End Get
        End Property

        Public ReadOnly Property PrintableShapeOld() As System.Drawing.Drawing2D.GraphicsPath Implements iDrawable.PrintableShapeOld
            Get
                Return Me.GraphicsPath(True)
            End Get
        End Property

        ''' <summary>
        ''' Same outline as the player ship, scaled to the shot's size and cached the same way in
        ''' OldDrawShape.
        ''' </summary>
        Private ReadOnly Property [GraphicsPath](ByVal Old As Boolean) As System.Drawing.Drawing2D.GraphicsPath
            Get
                If Old AndAlso OldDrawShape IsNot Nothing Then
                    Return OldDrawShape
                Else
                    Dim DrawShape As New System.Drawing.Drawing2D.GraphicsPath()
                    Dim A As PointF = New PointF( _
                        CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians) * (Size.Width / 2)), Single), _
                        CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians) * Size.Height / 2), Single))

                    Dim B As PointF = New PointF( _
                        CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians - 1) * (Size.Width / 2)), Single), _
                        CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians - 1.5) * Size.Height / 2), Single))

                    Dim C As PointF = New PointF( _
                        CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians + 1) * (Size.Width / 2)), Single), _
                        CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians + 1.5) * Size.Height / 2), Single))

                    Dim D As PointF = New PointF( _
                        CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians - 2) * (Size.Width / 2)), Single), _
                        CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians - 2) * Size.Height / 2), Single))

                    Dim E As PointF = New PointF( _
                        CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians + 2) * (Size.Width / 2)), Single), _
                        CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians + 2) * Size.Height / 2), Single))

                    DrawShape.AddLine(B, A)
                    DrawShape.AddLine(A, C)
                    DrawShape.AddLine(C, E)
                    DrawShape.AddLine(E, D)
                    DrawShape.AddLine(D, B)

                    OldDrawShape = DrawShape
                    Return DrawShape
                End If
            End Get
        End Property

        Public ReadOnly Property BorderColor() As System.Drawing.Color Implements iDrawable.BorderColor
            Get
                Return Me.Color
            End Get
        End Property

        Public ReadOnly Property BorderWidth() As Integer Implements iDrawable.BorderWidth
            Get
                ' Shots are drawn as filled outlines only, so border width is 0 and HaveBorder is
                ' False.
                Return 0
            End Get
        End Property

        Public ReadOnly Property FillColor() As System.Drawing.Color Implements iDrawable.FillColor
            Get
                Return Me.Color
            End Get
        End Property

        Public ReadOnly Property HaveBorder() As Boolean Implements iDrawable.HaveBorder
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property NeedsReDraw() As Boolean Implements iDrawable.NeedsReDraw
            Get
                ' Forwards the flag set by the base Move.
                Return MyBase.MovedMoreThanOnePixel
            End Get
        End Property

#End Region

    End Class
End Class

End Namespace
