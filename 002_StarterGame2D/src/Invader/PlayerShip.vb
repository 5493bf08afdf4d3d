' Defines the player's ship: a shooting ship with lives, a score, a name and key bindings, plus
' the outline it hands to drawing code. Speed_Change goes through the inherited Velocity setter,
' so the MaxVelocity clamp applies. The drawable members build a five-point outline around the
' ship's centre, turned to DirectionRadians, and store it in OldDrawShape so the next
' PrintableShapeOld call returns it. NeedsReDraw forwards the movement flag from the base class.
Imports Invader.Interfaces
Imports Invader.TypedCollections.InterfaceCollections

Namespace Invader
Public Class PlayerShip
    Inherits ShootingShip
    Implements iDrawable

    Sub New( _
    ByVal Position As Point, _
    ByVal Size As Size, _
    ByVal Color As Color, _
    ByVal GameArea As Size, _
    ByVal NumberOfShots As Integer, _
    ByVal ShotColor As Color, _
    ByVal ShotSpeed As Decimal, _
    ByVal MaxNrOfShotOnScreen As Integer, _
    ByVal iDrawableCollection As iDrawableCollection, _
    ByVal iMovableCollection As iMovableCollection _
        )

        ' Passes the shared drawable and movable collections down to ShootingShip, which builds
        ' its shot collection from them.
        MyBase.New( _
        Position, _
        Size, _
        Color, _
        GameArea, _
        ShotColor, _
        ShotSpeed, _
        MaxNrOfShotOnScreen, _
        iDrawableCollection, _
        iMovableCollection _
        )

    End Sub

    ''' <summary>
    ''' Key codes stored as Integer values of the Keys enumeration, defaulting to Space and the
    ''' arrow keys; as public fields, any caller can rebind them.
    ''' </summary>
    Public _KeyFire As Integer = Keys.Space
    Public _KeyAccelerate As Integer = Keys.Up
    Public _KeyDecelerate As Integer = Keys.Down
    Public _KeyLeft As Integer = Keys.Left
    Public _KeyRight As Integer = Keys.Right

    Private _Name As String = ""
    ''' <summary>
    ''' Starts at 3, and only Crash changes it.
    ''' </summary>
    Private _Lives As Integer = 3
    Private _Score As Integer = 0

    Public Enum SpeedChange
        Plus
        Minus
    End Enum

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Sub Crash()
        ' Each crash costs one life; the count has no lower limit at 0.
        _Lives -= 1
    End Sub

    ReadOnly Property Lives() As Integer
        Get
            Return _Lives
        End Get
    End Property

    Public Property Score() As Integer
        Get
            Return _Score
        End Get
        Set(ByVal Value As Integer)
            _Score = Value
        End Set
    End Property


    ''' <summary>
    ''' Goes through Velocity, so the result is clamped to ±MaxVelocity and the step deltas are
    ''' recomputed; at Velocity 4 with MaxVelocity 5, Plus 3 gives 5.
    ''' </summary>
    Public Sub Speed_Change(ByVal Change As SpeedChange, ByVal Amount As Decimal)
        If Change = SpeedChange.Plus Then
            Me.Velocity += Amount
        Else
            Me.Velocity -= Amount
        End If
    End Sub

#Region " iDrawable "

    Public ReadOnly Property BorderColor() As System.Drawing.Color Implements iDrawable.BorderColor
        Get
            Return System.Drawing.Color.LightGray
        End Get
    End Property

    Public ReadOnly Property BorderWidth() As Integer Implements iDrawable.BorderWidth
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property FillColor() As System.Drawing.Color Implements iDrawable.FillColor
        Get
            Return Me.Color
        End Get
    End Property

    Public ReadOnly Property HaveBorder() As Boolean Implements iDrawable.HaveBorder
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property PrintableShape() As System.Drawing.Drawing2D.GraphicsPath Implements iDrawable.PrintableShape
        Get
            ' Builds a new outline for the current position and heading, and caches it as the old
            ' shape.
            Return Me.GraphicsPath(False)
        End Get
    End Property

    Public ReadOnly Property PrintableShapeOld() As System.Drawing.Drawing2D.GraphicsPath Implements iDrawable.PrintableShapeOld
        Get
            ' Returns the outline cached by the last PrintableShape call, so it must be read
            ' before PrintableShape to get the previous frame's outline; if nothing is cached yet,
            ' a new outline is built.
            Return Me.GraphicsPath(True)
        End Get
    End Property

    Public ReadOnly Property NeedsReDraw() As Boolean Implements iDrawable.NeedsReDraw
        Get
            Return MyBase.MovedMoreThanOnePixel
        End Get
    End Property

    Private ReadOnly Property [GraphicsPath](ByVal Old As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        Get
            ' Reuses the cached path only when the old one is asked for and one exists.
            If Old AndAlso OldDrawShape IsNot Nothing Then
                Return OldDrawShape
            Else
                Dim DrawShape As New System.Drawing.Drawing2D.GraphicsPath()

                ' Nose point on an ellipse around the centre, with radii of half the width and
                ' half the height; at Position (100,100), size 20x20 and heading 0 it is
                ' (110,120).
                Dim A As PointF = New PointF( _
                    CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians) * (Size.Width / 2)), Single), _
                    CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians) * Size.Height / 2), Single))

                ' B and C sit on either side of the nose, offset by 1 radian for X and 1.5 radians
                ' for Y.
                Dim B As PointF = New PointF( _
                    CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians - 1) * (Size.Width / 2)), Single), _
                    CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians - 1.5) * Size.Height / 2), Single))

                Dim C As PointF = New PointF( _
                    CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians + 1) * (Size.Width / 2)), Single), _
                    CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians + 1.5) * Size.Height / 2), Single))

                ' D and E are the rear corners, 2 radians on either side of the heading.
                Dim D As PointF = New PointF( _
                    CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians - 2) * (Size.Width / 2)), Single), _
                    CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians - 2) * Size.Height / 2), Single))

                Dim E As PointF = New PointF( _
                    CType(Position.X + (CType(Size.Width, Double) / CType(2, Double)) + (Math.Sin(DirectionRadians + 2) * (Size.Width / 2)), Single), _
                    CType(Position.Y + (CType(Size.Height, Double) / CType(2, Double)) + (Math.Cos(DirectionRadians + 2) * Size.Height / 2), Single))

                ' Joins B, A, C, E, D and back to B into one closed outline.
                DrawShape.AddLine(B, A)
                DrawShape.AddLine(A, C)
                DrawShape.AddLine(C, E)
                DrawShape.AddLine(E, D)
                DrawShape.AddLine(D, B)

                ' Overwrites the cache, so the next PrintableShapeOld call sees this outline.
                OldDrawShape = DrawShape
                Return DrawShape
            End If
        End Get
    End Property

#End Region

End Class
End Namespace
