''' <summary>
''' Base for every moving game object. It keeps a fractional position in Decimal fields next to the
''' integer Point that the rest of the game reads, and it turns a speed and a heading into per-tick
''' pixel steps. Setting Velocity or DirectionRadians recomputes those steps, and Velocity starts at
''' 0, so nothing moves until it is set. Each Move adds the steps, wraps non-shot objects around the
''' game area, rounds the result into Position and records whether the rounded position changed,
''' which drawables report as NeedsReDraw.
''' </summary>
Public MustInherit Class InvaderMovingObject
    Implements Asteroids_Net.Interfaces.iMovable

#Region "Shared methods"
    ''' <summary>
    ''' Rounds the distance between the two centres to an Integer; centres 3 px apart in X and 4 in
    ''' Y give 5. The same instance passed twice returns 0 without reading its position.
    ''' </summary>
    Public Shared Function LengthBetweenInPixels(ByVal InvaderObject1 As InvaderMovingObject, ByVal InvaderObject2 As InvaderMovingObject) As Integer
        Dim lngtX As Integer
        Dim lngtY As Integer
        If object.ReferenceEquals(InvaderObject1, InvaderObject2) Then Return 0
        lngtX = InvaderObject1.CenterPosition.X - InvaderObject2.CenterPosition.X
        lngtY = InvaderObject1.CenterPosition.Y - InvaderObject2.CenterPosition.Y
        Return CInt(Math.Sqrt(lngtX * lngtX + lngtY * lngtY))
    End Function
    ''' <summary>
    ''' Treats both objects as circles whose radius is half their width, ignoring height. Widths 40
    ''' and 20 give a threshold of 30, so centres 29 apart collide and centres 30 apart do not.
    ''' Nothing on either side, or the same object twice, never collides.
    ''' </summary>
    Public Shared Function Collide(ByVal InvaderObject1 As InvaderMovingObject, ByVal InvaderObject2 As InvaderMovingObject) As Boolean
        Dim lngtDiameter As Int32
        If InvaderObject1 Is Nothing Or InvaderObject2 Is Nothing Then Return False
        If object.ReferenceEquals(InvaderObject1, InvaderObject2) Then Return False
        lngtDiameter = CInt(InvaderObject1.Size.Width / 2 + InvaderObject2.Size.Width / 2)
        Return LengthBetweenInPixels(InvaderObject1, InvaderObject2) < lngtDiameter
    End Function
#End Region

#Region "Private members"
    Private _Position As Point
    ''' <summary>
    ''' _X and _Y accumulate sub-pixel movement between ticks; _Position holds their rounded values.
    ''' </summary>
    Private _X As Decimal
    Private _Y As Decimal
    Private _size As Size
    Private _PixelVelocityX As Decimal = 0
    Private _PixelVelocityY As Decimal = 0
    Private _Velocity As Decimal = 0
    ''' <summary>
    ''' -1 means no speed limit, and the Velocity setter skips clamping for it.
    ''' </summary>
    Private _MaxVelocity As Decimal = -1
    Private _DirectionRadians As Decimal
    Private _GameArea As Size
    Private _Color As Color
    Private _oldShape As System.Drawing.Drawing2D.GraphicsPath
    Private _MovedMoreThanOnePixel As Boolean = True
#End Region

#Region "Private methods"
    ''' <summary>
    ''' Heading 0 moves along +Y (down the screen) and π/2 moves along +X. With velocity 5 and
    ''' heading π/2 the steps are X 5 and Y about 0.
    ''' </summary>
    Private Sub CalculatePixelVelocity()
        _PixelVelocityX = New Decimal(Math.Sin(_DirectionRadians)) * _Velocity
        _PixelVelocityY = New Decimal(Math.Cos(_DirectionRadians)) * _Velocity
    End Sub
#End Region

#Region "Constructor"
    Public Sub New(ByVal Position As Point, ByVal size As Size, ByVal GameArea As Size)
        Me.Size = size
        Me.Position = Position
        _GameArea = GameArea
        Me._MaxVelocity = Me.MaxVelocity
    End Sub
#End Region

#Region "Public methods"
    Public Overridable Sub Move() Implements Interfaces.iMovable.Move
        _X += _PixelVelocityX
        _Y += _PixelVelocityY
        ' Shots are not wrapped; they leave the area and Shot.Move flags them instead.
        If TypeOf Me Is ShootingShip.Shot Then
            '  Do nothing
        Else
            ' Wrapping puts the object just past the opposite edge. With an area width of 800 and
            ' an object width of 40, X 801 becomes -39, and on the left side X -41 becomes 759.
            ' Each edge is checked only in the direction of travel.
            If _PixelVelocityX > 0 AndAlso _X > _GameArea.Width Then
                _X -= _GameArea.Width + Me.Size.Width
            End If
            If _PixelVelocityX < 0 Then
                If _X + Me.Size.Width < 0 Then
                    _X += _GameArea.Width
                End If
            End If
            If _PixelVelocityY < 0 Then
                If _Y + Me.Size.Height < 0 Then
                    _Y += _GameArea.Height
                End If
            End If
            If _PixelVelocityY > 0 AndAlso _Y > _GameArea.Height Then
                _Y -= _GameArea.Height + Me.Size.Height
            End If
        End If
        ' Decimal rounding goes half to even. X moving from 10.1 to 10.4 rounds to 10 both times
        ' and gives False, unless Y changed. A zero Velocity always gives True.
        If CInt(Math.Round(_X, 0)) <> _Position.X OrElse CInt(Math.Round(_Y, 0)) <> _Position.Y OrElse Me.Velocity = 0 Then
            _MovedMoreThanOnePixel = True
        Else
            _MovedMoreThanOnePixel = False
        End If
        _Position.X = CInt(Math.Round(_X, 0))
        _Position.Y = CInt(Math.Round(_Y, 0))
    End Sub
#End Region

#Region "Public properties"
    Public ReadOnly Property MovedMoreThanOnePixel() As Boolean
        Get
            Return _MovedMoreThanOnePixel
        End Get
    End Property
    Public Property GameArea() As Size
        Get
            Return _GameArea
        End Get
        Set(ByVal Value As Size)
            _GameArea = Value
        End Set
    End Property
    Protected Property OldDrawShape() As System.Drawing.Drawing2D.GraphicsPath
        Get
            Return _oldShape
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.GraphicsPath)
            _oldShape = Value
        End Set
    End Property
    Public Property DirectionRadians() As Decimal Implements Interfaces.iMovable.DirectionRadians
        Get
            Return _DirectionRadians
        End Get
        Set(ByVal Value As Decimal)
            ' Only one full turn is added or removed, so 6.5 becomes about 0.217. Values more than
            ' one turn out of range keep their excess.
            If Value > CDec(2 * Math.PI) Then
                Value -= CDec(2 * Math.PI)
            ElseIf Value < 0 Then
                Value += CDec(2 * Math.PI)
            End If
            _DirectionRadians = Value
            CalculatePixelVelocity()
        End Set
    End Property
    Public Property Position() As Point Implements Interfaces.iMovable.Position
        Get
            Return _Position
        End Get
        Set(ByVal Value As Point)
            ' Setting Position also resets the accumulators, dropping any sub-pixel remainder.
            _Position = Value
            _X = Value.X
            _Y = Value.Y
        End Set
    End Property
    Friend Property Size() As Size
        Get
            Return _size
        End Get
        Set(ByVal Value As Size)
            _size = Value
        End Set
    End Property
    Public Overridable Property MaxVelocity() As Decimal Implements Interfaces.iMovable.MaxVelocity
        Get
            Return _MaxVelocity
        End Get
        Set(ByVal Value As Decimal)
            _MaxVelocity = Value
        End Set
    End Property
    Private ReadOnly Property PixelVelocityX() As Decimal Implements Interfaces.iMovable.PixelVelocityX
        Get
            Return _PixelVelocityX
        End Get
    End Property
    Private ReadOnly Property PixelVelocityY() As Decimal Implements Interfaces.iMovable.PixelVelocityY
        Get
            Return _PixelVelocityY
        End Get
    End Property
    Protected Property Velocity() As Decimal
        Get
            Return _Velocity
        End Get
        Set(ByVal Value As Decimal)
            ' With MaxVelocity 5, setting 7 stores 5 and setting -7 stores -5. Negative speeds run
            ' backwards along the heading.
            If _MaxVelocity <> -1 Then
                If Value > _MaxVelocity Then
                    Value = _MaxVelocity
                ElseIf Value < -_MaxVelocity Then
                    Value = -_MaxVelocity
                End If
            End If
            _Velocity = Value
            CalculatePixelVelocity()
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal Value As Color)
            _Color = Value
        End Set
    End Property
    Public ReadOnly Property CenterPosition() As Point Implements Interfaces.iMovable.CenterPosition
        Get
            ' The half sizes are Doubles, so the sum is narrowed to Integer half to even: X 100
            ' with width 41 gives 120.
            Return New Point(Me.Position.X + (Me.Size.Width / 2), _
                               Me.Position.Y + (Me.Size.Height / 2))
        End Get
    End Property
#End Region

End Class
