Imports System.Configuration
Imports System.Drawing.Drawing2D
Partial Public Class Asteroid
    Inherits InvaderMovingObject
    Implements Interfaces.iDrawable

    ''' <summary>
    ''' A rock that spins and splits when hit. Its outline is rebuilt from the corner count and the
    ''' per-corner radius changes each time it is drawn.
    ''' </summary>
    Private _NumberOfCorners As Integer
    Private _StoneWeight As Integer
    Private _RotateVelocity As Decimal
    Private _CurrentRotation As Decimal
    Private _PointVariance() As Integer 'The change to the radius at every corner to make the shape more organic
    Private _Image As Image
    Public ReadOnly Property StoneWeight() As Integer
        Get
            Return _StoneWeight
        End Get
    End Property
    ''' <summary>
    ''' Only rocks wider than 40 pixels return their image; smaller ones return Nothing.
    ''' </summary>
    Public ReadOnly Property Image() As Image
        Get
            If Me.Size.Width > 40 Then
                Return _Image
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property PrintableShape() As System.Drawing.Drawing2D.GraphicsPath Implements Interfaces.iDrawable.PrintableShape
        Get
            Return GraphicsPath(False)
        End Get
    End Property
    Public ReadOnly Property PrintableShapeOld() As System.Drawing.Drawing2D.GraphicsPath Implements Interfaces.iDrawable.PrintableShapeOld
        Get
            Return GraphicsPath(True)
        End Get
    End Property
    ''' <summary>
    ''' With old set, returns the last built shape so the erase pass covers exactly what was
    ''' painted. Otherwise builds a new outline and keeps it as the next old shape.
    ''' </summary>
    Private ReadOnly Property GraphicsPath(ByVal old As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        Get
            If old AndAlso Not OldDrawShape Is Nothing Then Return OldDrawShape
            Dim _GraphicsPath As New GraphicsPath
            Dim StartPoint, EndPoint As PointF
            ' With 8 corners each edge spans 2π/8 ≈ 0.785 rad. _PointVariance must hold at least
            ' _NumberOfCorners entries.
            Dim RadianSegment As Decimal = (2 * Math.PI) / _NumberOfCorners
            Dim CornerRadiusX, CornerRadiusY As Integer

            For Corner As Integer = 0 To _NumberOfCorners - 1

                CornerRadiusX = Me.Size.Width + _PointVariance(Corner)
                CornerRadiusY = Me.Size.Width + _PointVariance(Corner)
                ' The centre is Position plus half the radius, so Position is the top-left of the
                ' bounding box. Sin drives X and cos drives Y, so angle 0 points down.
                StartPoint = New PointF((Me.Position.X + CornerRadiusX / 2 + Math.Sin(_CurrentRotation + Corner * RadianSegment) * (CornerRadiusX / 2)), (Me.Position.Y + CornerRadiusY / 2 + Math.Cos(_CurrentRotation + Corner * RadianSegment) * CornerRadiusY / 2))
                ' The last edge ends on corner 0, which closes the polygon.
                If Corner = _NumberOfCorners - 1 Then
                    CornerRadiusX = Me.Size.Width + _PointVariance(0)
                    CornerRadiusY = Me.Size.Height + _PointVariance(0)
                Else
                    CornerRadiusX = Me.Size.Width + _PointVariance(Corner + 1)
                    CornerRadiusY = Me.Size.Height + _PointVariance(Corner + 1)
                End If
                EndPoint = New PointF((Me.Position.X + CornerRadiusX / 2 + Math.Sin(_CurrentRotation + (Corner + 1) * RadianSegment) * (CornerRadiusX / 2)), (Me.Position.Y + CornerRadiusY / 2 + Math.Cos(_CurrentRotation + (Corner + 1) * RadianSegment) * CornerRadiusY / 2))
                _GraphicsPath.AddLine(StartPoint, EndPoint) ' Add next line to path
                ' The rock turns on every rebuild, by corner count times _RotateVelocity. With 8
                ' corners and 0.01 that is 0.08 rad.
                _CurrentRotation += _RotateVelocity
            Next
            OldDrawShape = _GraphicsPath
            Return _GraphicsPath
        End Get
    End Property
    ''' <summary>
    ''' A weight of -1 makes a fresh rock of weight 3, placed off the top edge in the middle half of
    ''' the field, away from the ships' corners. Each weight adds 25 pixels, times SizeMultiplier, so
    ''' lighter rocks are smaller and faster.
    ''' </summary>
    Public Sub New(ByVal StoneWeight As Integer, ByVal GameArea As Size, ByVal DirectionRadians As Decimal, ByVal Image As Image, ByVal SizeMultiplier As Decimal)
        MyBase.New(New Point(0, 0), New Size(0, 0), GameArea)
        If StoneWeight = -1 Then StoneWeight = 3
        _StoneWeight = StoneWeight
        _Image = Image
        Dim Diameter As Integer = CInt(StoneWeight * 25 * SizeMultiplier)
        Me.Size = New Size(Diameter, Diameter)
        Me.Position = New Point(CInt(GameArea.Width / 4 + Rnd() * GameArea.Width / 2), -Diameter)
        Me.Color = Color.Gray
        _NumberOfCorners = 6 + CInt(Rnd() * 4)
        ReDim _PointVariance(_NumberOfCorners - 1)
        For Corner As Integer = 0 To _NumberOfCorners - 1
            _PointVariance(Corner) = CInt((Rnd() - 0.5) * Diameter / 3)
        Next
        _RotateVelocity = CDec((Rnd() - 0.5) * 0.02)
        Me.DirectionRadians = DirectionRadians
        Me.Velocity = CDec(4 - StoneWeight + Rnd())
    End Sub
    Public Sub Crash()
        Sound.PlayWaveResource("Asteroid_Crash.WAV")
    End Sub
    ''' <summary>
    ''' The child is one weight lighter, starts on the parent's position and heads π/4 from the
    ''' parent. It returns Nothing if it still overlaps a player ship after the 16th pass.
    ''' </summary>
    Public ReadOnly Property NewAsteroid1(ByVal PlayerShips As Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection) As Asteroid
        Get
            Dim Asteroid As New Asteroid(_StoneWeight - 1, Me.GameArea, Me.DirectionRadians + (System.Math.PI / 4), _Image, configurationsettings.AppSettings("SizeMultiplierAsteroid"))
            Asteroid.Position = Me.Position

            Dim PlayerCollision As Boolean = True
            For a As Integer = 0 To 15
                ' This is reset on each pass, so only the last pass decides whether Nothing is
                ' returned.
                PlayerCollision = False
                For Each PlayerShip As PlayerShip In PlayerShips
                    If Asteroids_Net.InvaderMovingObject.Collide(PlayerShip, Asteroid) Then
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        PlayerCollision = True
                    End If
                Next
            Next
            If PlayerCollision Then Return Nothing
            Return Asteroid
        End Get
    End Property
    ''' <summary>
    ''' This is the mirror of NewAsteroid1 at -π/4, so the two halves part at 90°.
    ''' </summary>
    Public ReadOnly Property NewAsteroid2(ByVal PlayerShips As Asteroids_Net.TypedCollections.ObjectCollections.PlayerShipCollection) As Asteroid
        Get
            Dim Asteroid As New Asteroid(_StoneWeight - 1, Me.GameArea, Me.DirectionRadians - (System.Math.PI / 4), _Image, configurationsettings.AppSettings("SizeMultiplierAsteroid"))
            Asteroid.Position = Me.Position

            Dim PlayerCollision As Boolean = True
            For a As Integer = 0 To 15
                PlayerCollision = False
                For Each PlayerShip As PlayerShip In PlayerShips
                    If Asteroids_Net.InvaderMovingObject.Collide(PlayerShip, Asteroid) Then
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        Asteroid.Move ' Move the new asteroid to try to unoverlap the shapes
                        PlayerCollision = True
                    End If
                Next
            Next
            If PlayerCollision Then Return Nothing
            Return Asteroid
        End Get
    End Property

    ReadOnly Property BorderColor() As System.Drawing.Color Implements Asteroids_Net.Interfaces.iDrawable.BorderColor
        Get
            Return Color
        End Get
    End Property

    ReadOnly Property BorderWidth() As Integer Implements Asteroids_Net.Interfaces.iDrawable.BorderWidth
        Get
            Return (0)
        End Get
    End Property

    ReadOnly Property FillColor() As System.Drawing.Color Implements Asteroids_Net.Interfaces.iDrawable.FillColor
        Get
            Return Color
        End Get
    End Property

    ReadOnly Property HaveBorder() As Boolean Implements Asteroids_Net.Interfaces.iDrawable.HaveBorder
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Moves of one pixel or less skip both the erase and the redraw.
    ''' </summary>
    ReadOnly Property NeedsReDraw() As Boolean Implements Asteroids_Net.Interfaces.iDrawable.NeedsReDraw
        Get
            Return Me.MovedMoreThanOnePixel
        End Get
    End Property

    Public Overrides Sub Move()
        MyBase.Move()
    End Sub
End Class
