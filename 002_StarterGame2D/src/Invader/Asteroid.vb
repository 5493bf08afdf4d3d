' Builds the polygon outline of a drawable asteroid and spawns its two smaller offspring when it
' breaks. The outline is rebuilt on each PrintableShape read from corner angles, per-corner
' variance and a rotation that advances during the build. The result is cached in OldDrawShape, so
' PrintableShapeOld can hand back the shape last drawn for erasing. The two NewAsteroid properties
' create children one weight lower, heading 45 degrees to either side of the parent, and nudge
' them forward until they are clear of every player ship. The remaining iDrawable members make the
' asteroid a borderless shape filled with its Color.
Namespace Invader
Partial Public Class Asteroid
    Inherits InvaderMovingObject
    Implements Interfaces.iDrawable

    Private _NumberOfCorners As Integer
    Private _StoneWeight As Integer
    Private _RotateVelocity As Decimal
    ''' <summary>
    ''' Angle in radians added to every corner; it grows by _RotateVelocity for each corner whenever
    ''' a new outline is built.
    ''' </summary>
    Private _CurrentRotation As Decimal
    ''' <summary>
    ''' Pixel offset added to the size for each corner's radius, indexed by corner, so it needs at
    ''' least _NumberOfCorners entries.
    ''' </summary>
    Private _PointVariance() As Integer
    Private _Image As Drawing.Image

#Region "GetProperties"
    Public ReadOnly Property StoneWeight() As Integer
        Get
            Return _StoneWeight
        End Get
    End Property
    Public ReadOnly Property Image() As System.Drawing.Image
        Get
            ' Only asteroids wider than 40 pixels expose their image: width 40 gives Nothing,
            ' width 41 gives the image.
            If Size.Width > 40 Then Return _Image Else Return Nothing
        End Get
    End Property

    Public ReadOnly Property PrintableShape() As System.Drawing.Drawing2D.GraphicsPath Implements Interfaces.iDrawable.PrintableShape
        Get
            Return Me.GraphicsPath(False)
        End Get
    End Property

    Public ReadOnly Property PrintableShapeOld() As System.Drawing.Drawing2D.GraphicsPath Implements Interfaces.iDrawable.PrintableShapeOld
        Get
            Return Me.GraphicsPath(True)
        End Get
    End Property

    Overrides Sub Move()
        MyBase.Move()
    End Sub
    Private ReadOnly Property GraphicsPath(ByVal Old As Boolean) As Drawing2D.GraphicsPath
        Get
            ' An outline cached by an earlier build is reused for erasing; only when none exists
            ' yet does an old-shape request fall through and build and cache a fresh one.
            If Old AndAlso Not (OldDrawShape Is Nothing) Then
                Return OldDrawShape
            End If

            Dim NewGraphicsPath As New Drawing2D.GraphicsPath
            Dim Line1 As Drawing.PointF
            Dim Line2 As Drawing.PointF
            ' Angular step between corners: with 6 corners it is 2π/6, about 1.047 radians.
            Dim Radians As Decimal = (2 * Math.PI) / _NumberOfCorners
            Dim Height As Integer
            Dim Width As Integer

            For i As Integer = 0 To _NumberOfCorners - 1
                Width = Size.Width + _PointVariance(i)
                Height = Size.Width + _PointVariance(i)
                ' Corner i lies on an ellipse centred on Position plus half the size; with
                ' rotation 0 and i = 0, Sin gives 0 and Cos gives 1, placing the point at (X +
                ' W/2, Y + H), the bottom centre.
                Line1 = New Drawing.PointF(CSng(Position.X + (Width / 2) + Math.Sin(_CurrentRotation + (i * Radians)) * (Width / 2)), CSng(Position.Y + (Height / 2) + Math.Cos(_CurrentRotation + (i * Radians)) * (Height / 2)))


                ' The last edge uses corner 0's variance and the angle N × step = 2π, which closes
                ' the outline back onto its start.
                If i = _NumberOfCorners - 1 Then
                    Width = Size.Width + _PointVariance(0)
                    Height = Size.Height + _PointVariance(0)
                Else
                    Width = Size.Width + _PointVariance(i + 1)
                    Height = Size.Height + _PointVariance(i + 1)
                End If

                Line2 = New Drawing.PointF(CSng(Position.X + (Width / 2) + Math.Sin(_CurrentRotation + ((i + 1) * Radians)) * (Width / 2)), CSng(Position.Y + (Height / 2) + Math.Cos(_CurrentRotation + ((i + 1) * Radians)) * (Height / 2)))
                NewGraphicsPath.AddLine(Line1, Line2)

                ' Reading a fresh shape changes state: each build turns the asteroid by N ×
                ' _RotateVelocity.
                _CurrentRotation += _RotateVelocity
            Next

            ' Caching here is what lets PreDraw erase exactly the outline that Draw painted last.
            Me.OldDrawShape = NewGraphicsPath
            Return NewGraphicsPath
        End Get
    End Property
#End Region

#Region "Asteroid"
    Public ReadOnly Property NewAsteroid1(ByVal PlayerShips As TypedCollections.ObjectCollections.PlayerShipCollection) As Asteroid
        Get
            ' The child is one weight lower and heads π/4 to one side of the parent; NewAsteroid2
            ' uses −π/4, so the pair splits 90 degrees apart.
            Dim Asteroid As New Asteroid(_StoneWeight - 1, GameArea, Me.DirectionRadians + (Math.PI / 4), _Image)

            Asteroid.Position = Me.Position

            Dim PlayerCollision As Boolean
            PlayerCollision = True
            Const maxcounter As Integer = 15
            ' Runs 16 passes (0 to 15). Each pass clears the flag and steps the child six moves
            ' for every ship it overlaps, so only the last pass decides the result: a child still
            ' on a ship after it comes back as Nothing.
            For a As Integer = 0 To maxcounter
                PlayerCollision = False

                'Check is safe Spawn
                For Each Ship As PlayerShip In PlayerShips
                    If Collide(Ship, Asteroid) Then
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        PlayerCollision = True
                    End If
                Next
            Next
            If PlayerCollision Then Return Nothing Else Return Asteroid
        End Get
    End Property
    Public ReadOnly Property NewAsteroid2(ByVal PlayerShips As TypedCollections.ObjectCollections.PlayerShipCollection) As Asteroid
        Get
            ' Mirror of NewAsteroid1, with the heading offset on the other side of the parent.
            Dim Asteroid As New Asteroid(_StoneWeight - 1, GameArea, Me.DirectionRadians - (Math.PI / 4), _Image)
            Asteroid.Position = Me.Position
            Dim PlayerCollision As Boolean
            PlayerCollision = True

            Const maxcounter As Integer = 15
            For a As Integer = 0 To maxcounter
                PlayerCollision = False
                'Check is safe Spawn
                For Each Ship As PlayerShip In PlayerShips
                    If Collide(Ship, Asteroid) Then
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        Asteroid.Move()
                        PlayerCollision = True
                    End If
                Next
            Next
            If PlayerCollision Then Return Nothing Else Return Asteroid
        End Get
    End Property
#End Region

#Region "Properties"
    Public ReadOnly Property BorderColor() As System.Drawing.Color Implements Interfaces.iDrawable.BorderColor
        Get
            ' Border and fill share Color; with HaveBorder False and width 0, Draw only fills the
            ' shape.
            Return Me.Color
        End Get
    End Property

    Public ReadOnly Property BorderWidth() As Integer Implements Interfaces.iDrawable.BorderWidth
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property FillColor() As System.Drawing.Color Implements Interfaces.iDrawable.FillColor
        Get
            Return Me.Color
        End Get
    End Property

    Public ReadOnly Property HaveBorder() As Boolean Implements Interfaces.iDrawable.HaveBorder
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property NeedsReDraw() As Boolean Implements Interfaces.iDrawable.NeedsReDraw
        Get
            ' When the asteroid has moved no more than a pixel, Draw and PreDraw skip it unless
            ' forced.
            Return Me.MovedMoreThanOnePixel
        End Get
    End Property
#End Region

End Class
End Namespace
