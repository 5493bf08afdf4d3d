''' <summary>
''' Ship that fires shots. Fire releases a Shot from the ship's nose when fewer than
''' MaxNrOfShotsOnScreen shots exist and more ticks than the ShotDelay app setting have passed since
''' the last shot. Move advances the ship, counts one tick and then moves every shot in the
''' ShotCollection. That collection is built with the drawable and movable collections given to the
''' constructor. Both velocity setters keep shot speed above the ship's MaxVelocity. The nested Shot
''' flies without wrapping and flags itself once it is fully outside the game area.
''' </summary>
Public MustInherit Class ShootingShip
    Inherits Ship
    Implements Interfaces.iCanFire

    Private _Shots As TypedCollections.ObjectCollections.ShotCollection
    Private _ShotVelocity As Decimal
    Private _ShotColor As Color
    Private _MaxNrOfShotsOnScreen As Integer
    ''' <summary>
    ''' Starts at 0 and grows by one per Move; Fire resets it to 1.
    ''' </summary>
    Private _TicksSinceLastShoot As Integer

    Public Sub New(ByVal Position As Point, ByVal Size As Size, ByVal Color As Color, ByVal GameArea As Size, _
                          ByVal ShotColor As Color, ByVal ShotVelocity As Decimal, ByVal MaxNrOfShotsOnScreen As Integer, _
                                        ByVal iDrawableCollection As TypedCollections.InterfaceCollections.iDrawableCollection, ByVal iMovableCollection As iMovableCollection)


        MyBase.New(Position, Size, Color, GameArea)
        _Shots = New TypedCollections.ObjectCollections.ShotCollection(iDrawableCollection, iMovableCollection)
        _ShotVelocity = ShotVelocity
        _MaxNrOfShotsOnScreen = MaxNrOfShotsOnScreen
        _ShotColor = ShotColor
    End Sub

    ''' <summary>
    ''' Raising the ship's limit drags shot speed along: MaxVelocity 6 with shot speed 4 sets shot
    ''' speed to 7. A higher existing shot speed is kept.
    ''' </summary>
    Public Overrides Property MaxVelocity() As Decimal
        Get
            Return MyBase.MaxVelocity
        End Get
        Set(ByVal Value As Decimal)
            MyBase.MaxVelocity = Value
            If _ShotVelocity < MaxVelocity Then
                _ShotVelocity = MaxVelocity + 1
            End If
        End Set
    End Property

    Public Property MaxNrOfShotsOnScreen() As Integer Implements Interfaces.iCanFire.MaxNrOfShotsOnScreen
        Get
            Return _MaxNrOfShotsOnScreen
        End Get
        Set(ByVal Value As Integer)
            _MaxNrOfShotsOnScreen = Value
        End Set
    End Property
    Public Property ShotVelocity() As Decimal Implements Interfaces.iCanFire.ShotVelocity
        Get
            Return _ShotVelocity
        End Get
        Set(ByVal Value As Decimal)
            ' Values below MaxVelocity are replaced by MaxVelocity + 1. With MaxVelocity -1 (no
            ' limit), any value of -1 or more is stored as given, and lower values become 0.
            If Value < MaxVelocity Then
                _ShotVelocity = MaxVelocity + 1
            Else
                _ShotVelocity = Value
            End If
        End Set
    End Property
    Public ReadOnly Property Shots() As TypedCollections.ObjectCollections.ShotCollection Implements Interfaces.iCanFire.Shots
        Get
            Return _Shots
        End Get
    End Property
    Public Property ShotColor() As Color Implements Interfaces.iCanFire.ShotColor
        Get
            Return _ShotColor
        End Get
        Set(ByVal Value As Color)
            _ShotColor = Value
        End Set
    End Property
    Public Overridable Function Fire() As Boolean Implements Interfaces.iCanFire.Fire
        ' Both conditions are tested with And, so the ShotDelay setting is parsed on every call.
        ' With ShotDelay 5, once a shot resets the counter to 1, the ship must Move five times
        ' (counter 6) before the next shot.
        If Me.Shots.Count < _MaxNrOfShotsOnScreen And _TicksSinceLastShoot > CInt(Configuration.ConfigurationSettings.AppSettings("ShotDelay")) Then
            Dim Bullet As Shot
            Dim BulletSpot As Point
            BulletSpot = New Point(CInt((Me.Position.X + (Me.Size.Width / 2)) _
                       + (Math.Sin(DirectionRadians) * (Me.Size.Width / 2))), CInt((Me.Position.Y + _
                       (Me.Size.Height / 2)) + (Math.Cos(DirectionRadians) * (Me.Size.Height / 2))))
            ' Shots are always 10 by 10 and take the ship's current heading and its shot speed.
            Bullet = New Shot(Me, Me.GameArea, BulletSpot, _
                        _ShotVelocity, Me.DirectionRadians, _ShotColor, New Size(10, 10))
            Me._Shots.Add(Bullet)
            _TicksSinceLastShoot = 1
            Return True
        End If
        Return False
    End Function

    Public Class Shot
        Inherits InvaderMovingObject
        Implements Asteroids_Net.Interfaces.iDrawable

#Region "Private vars"
        Private _OutOfGameArea As Boolean = False
        Private _ShootingShip As ShootingShip
#End Region

#Region "Contructor"
        Public Sub New(ByVal ShootingShip As ShootingShip, ByVal GameArea As Size, ByVal position As Point, ByVal ShotVelocity As Decimal, ByVal direction As Decimal, ByVal ShotColor As Color, _
                       ByVal Size As Size)

            MyBase.New(position, Size, GameArea)
            ' Sets no speed cap before Velocity is assigned, so the shot speed is stored
            ' unclamped.
            Me.MaxVelocity = -1
            Me.Color = ShotColor
            Me.Velocity = ShotVelocity
            ' Setting the heading last recomputes the pixel steps with both speed and heading in
            ' place.
            Me.DirectionRadians = direction
            _ShootingShip = ShootingShip
        End Sub
#End Region

#Region "Public properties"
        Public ReadOnly Property Owner() As ShootingShip
            Get
                Return _ShootingShip
            End Get
        End Property
        Public ReadOnly Property BgColor() As System.Drawing.Color
            Get
                Return Me.Color
            End Get
        End Property
        Public ReadOnly Property OutOfGameArea() As Boolean
            Get
                Return _OutOfGameArea
            End Get
        End Property
#End Region

#Region "Implementation of iDrawable"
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
        ''' Same five-point outline as the player ship, scaled to the shot's box, with the same
        ''' stored old-shape rule.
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
                    pt1 = New PointF(CSng((Me.Position.X + (Me.Size.Width / 2)) + _
                        (Math.Sin(DirectionRadians) * (Me.Size.Width / 2))), _
                        CSng((Me.Position.Y + (Me.Size.Height / 2)) + _
                        (Math.Cos(DirectionRadians) * (Me.Size.Height / 2))))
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
                    Me.OldDrawShape = CurrentPath
                    Return CurrentPath
                End If
            End Get
        End Property
        Public ReadOnly Property BorderColor() As System.Drawing.Color Implements Interfaces.iDrawable.BorderColor
            Get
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
                Return MyBase.MovedMoreThanOnePixel
            End Get
        End Property
#End Region

#Region "Public methods"
        Public Overrides Sub Move()
            MyBase.Move()

            ' A shot counts as inside while any part of its box overlaps the area. Once it is
            ' entirely past any edge the flag is set, and nothing here clears it.
            If Me.Position.X + Me.Size.Width >= 0 AndAlso Me.Position.X <= Me.GameArea.Width AndAlso Me.Position.Y <= Me.GameArea.Height AndAlso Me.Position.Y + Me.Size.Height >= 0 Then
            Else
                _OutOfGameArea = True
            End If
        End Sub
#End Region

    End Class

    Public Overrides Sub Move()
        Dim CurrentBullet As Shot
        ' Ticks count ship moves, so ShotDelay is measured in calls to this Move.
        MyBase.Move()
        _TicksSinceLastShoot += 1

        ' Each shot moves once per ship move, after the ship itself.
        For Each CurrentBullet In Me._Shots
            CurrentBullet.Move()
        Next
    End Sub
    ''' <summary>
    ''' Setting this above ShotDelay lets the next Fire pass the delay test at once.
    ''' </summary>
    Public Property TicksSinceLastShot() As Integer Implements Interfaces.iCanFire.TicksSinceLastShot
        Get
            Return _TicksSinceLastShoot
        End Get
        Set(ByVal Value As Integer)
            _TicksSinceLastShoot = Value
        End Set
    End Property

End Class
