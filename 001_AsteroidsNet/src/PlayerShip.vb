''' <summary>
''' Player-controlled ship. It adds key bindings, a name, a score and lives, a configurable size
''' multiplier, speed changes and a five-point outline for drawing. The outline is rebuilt from
''' Position, Size and DirectionRadians on each fresh request and is stored as the old shape.
''' Because of that, reading PrintableShapeOld before PrintableShape yields the outline from the
''' previous build. Firing defers to ShootingShip and adds a sound when a shot is released.
''' </summary>
Public Class PlayerShip
    Inherits ShootingShip
    Implements Asteroids_Net.Interfaces.iDrawable

#Region "MultiUser"
    ''' <summary>
    ''' Key codes are public Integer fields, so each player instance can carry its own controls; the
    ''' defaults are the space bar and the arrow keys.
    ''' </summary>
    Public _KeyFire As Integer = Keys.Space
    Public _KeyAccelerate As Integer = Keys.Up
    Public _KeyDecelerate As Integer = Keys.Down
    Public _KeyLeft As Integer = Keys.Left
    Public _KeyRight As Integer = Keys.Right
#End Region


    Public Enum SpeedChange
        Plus
        Minus
    End Enum

#Region "Privates"
    Private _Name As String = ""
    Private _Lives As Integer = 3
    Private _Score As Integer = 0
#End Region

    Public Sub New(ByVal Position As Point, ByVal Size As Size, ByVal Color As Color, ByVal GameArea As Size, _
                ByVal NumberOfShots As Integer, _
                ByVal ShotColor As Color, ByVal ShotSpeed As Decimal, ByVal MaxNrOfShotOnScreen As Integer, _
                ByVal iDrawableCollection As Asteroids_Net.TypedCollections.InterfaceCollections.iDrawableCollection, ByVal iMovableCollection As iMovableCollection, _
                 ByVal NrOfLives As Integer)


        MyBase.New(Position, Size, Color, GameArea, _
            ShotColor, ShotSpeed, MaxNrOfShotOnScreen, _
            iDrawableCollection, iMovableCollection)

        ' Scales the size given to the base constructor by the SizeMultiplierPlayer app setting,
        ' so width 20 with multiplier 1.5 becomes 30. The Decimal products are rounded to Integer
        ' when the Size is built.
        Me.Size = New System.Drawing.Size(New Decimal(Me.Size.Width) * _
      CDec(Configuration.ConfigurationSettings.AppSettings("SizeMultiplierPlayer")), New Decimal(Me.Size.Height) * _
      CDec(Configuration.ConfigurationSettings.AppSettings("SizeMultiplierPlayer")))

        _Lives = NrOfLives
    End Sub

    ''' <summary>
    ''' Plays the explosion sound and takes one life; nothing here stops Lives from going below
    ''' zero.
    ''' </summary>
    Public Sub Crash()
        Sound.PlayWaveResource("Player_Expl.WAV")
        _Lives = _Lives - 1
    End Sub
    Public Property Name() As String
        Set(ByVal value As String)
            _Name = value
        End Set
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property Lives() As Integer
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
    ''' Goes through the Velocity setter, so the result is clamped to ±MaxVelocity and the pixel
    ''' steps are recomputed. Minus past zero reverses the ship.
    ''' </summary>
    Public Sub Speed_Change(ByVal Change As SpeedChange, ByVal Amount As Decimal)
        If Change = SpeedChange.Plus Then
            Me.Velocity += Amount
        Else
            Me.Velocity -= Amount
        End If
    End Sub

#Region "Implementation of IDrawable"
    Public ReadOnly Property BorderColor() As System.Drawing.Color Implements Interfaces.iDrawable.BorderColor
        Get
            Return Color.LightGray
        End Get
    End Property

    Public ReadOnly Property BorderWidth() As Integer Implements Interfaces.iDrawable.BorderWidth
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property FillColor() As System.Drawing.Color Implements Interfaces.iDrawable.FillColor
        Get
            Return Color
        End Get
    End Property

    Public ReadOnly Property HaveBorder() As Boolean Implements Interfaces.iDrawable.HaveBorder
        Get
            Return True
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
    ''' Points lie on the ellipse inscribed in the ship's box, measured from the centre with the
    ''' same sin-for-X, cos-for-Y convention as the motion. pt1 is the nose along the heading, pt2
    ''' and pt3 flank it, pt4 and pt5 form the tail, and the five lines close the outline. For an
    ''' old request, a stored path is returned if one exists; otherwise a fresh path is built.
    ''' </summary>
    Private ReadOnly Property GraphicsPath(ByVal old As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        Get
            If old AndAlso Not OldDrawShape Is Nothing Then
                Return OldDrawShape
            Else
                Dim CurrentPath As New System.Drawing.Drawing2D.GraphicsPath
                Dim pt1 As PointF
                Dim pt2 As PointF
                Dim pt3 As PointF
                Dim pt4 As PointF
                Dim pt5 As PointF
                ' This is the same spot ShootingShip.Fire uses for a new shot, so shots leave from
                ' the nose.
                pt1 = New PointF(CSng((Me.Position.X + (Me.Size.Width / 2)) + _
                    (Math.Sin(DirectionRadians) * (Me.Size.Width / 2))), _
                    CSng((Me.Position.Y + (Me.Size.Height / 2)) + _
                    (Math.Cos(DirectionRadians) * (Me.Size.Height / 2))))
                ' The side points use a 1 radian offset for X but a 1.5 radian offset for Y.
                pt2 = New PointF(CSng((Me.Position.X + (Me.Size.Width / 2)) + _
                    (Math.Sin(DirectionRadians - 1) * (Me.Size.Width / 2))), _
                    CSng((Me.Position.Y + (Me.Size.Height / 2)) + _
                     (Math.Cos(DirectionRadians - 1.5) * (Me.Size.Height / 2))))
                pt3 = New PointF(CSng((Me.Position.X + (Me.Size.Width / 2)) + _
                    (Math.Sin(DirectionRadians + 1) * (Me.Size.Width / 2))), _
                    CSng((Me.Position.Y + (Me.Size.Height / 2)) + _
                    (Math.Cos(DirectionRadians + 1.5) * (Me.Size.Height / 2))))
                pt4 = New PointF(CSng((Me.Position.X + (Me.Size.Width / 2)) + _
                   (Math.Sin(DirectionRadians - 2) * (Me.Size.Width / 2))), _
                   CSng((Me.Position.Y + (Me.Size.Height / 2)) + _
                   (Math.Cos(DirectionRadians - 2) * (Me.Size.Height / 2))))
                pt5 = New PointF(CSng((Me.Position.X + (Me.Size.Width / 2)) + _
                    (Math.Sin(DirectionRadians + 2) * (Me.Size.Width / 2))), _
                    CSng((Me.Position.Y + (Me.Size.Height / 2)) + _
                    (Math.Cos(DirectionRadians + 2) * (Me.Size.Height / 2))))
                CurrentPath.AddLine(pt2, pt1)
                CurrentPath.AddLine(pt1, pt3)
                CurrentPath.AddLine(pt3, pt5)
                CurrentPath.AddLine(pt5, pt4)
                CurrentPath.AddLine(pt4, pt2)
                ' Every fresh build replaces OldDrawShape, including one asked for as old when
                ' none was stored, so the next old request returns this path.
                Me.OldDrawShape = CurrentPath
                Return CurrentPath
            End If
        End Get
    End Property

    Public ReadOnly Property NeedsReDraw() As Boolean Implements Interfaces.iDrawable.NeedsReDraw
        Get
            Return Me.MovedMoreThanOnePixel
        End Get
    End Property

    Public Overrides Function Fire() As Boolean
        Fire = MyBase.Fire
        ' The sound plays only when a shot was actually released and ShotDelay is above 10 ticks,
        ' so shorter delays fire silently.
        If Fire AndAlso CInt(System.Configuration.ConfigurationSettings.AppSettings("ShotDelay")) > 10 Then
            Sound.PlayWaveResource(("Player_Shoot.WAV"))
        End If
    End Function

#End Region

End Class
