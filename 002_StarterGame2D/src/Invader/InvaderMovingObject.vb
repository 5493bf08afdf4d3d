' Gives each moving game object a fractional position, a heading and a speed, and advances it one
' step per Move call. Setting DirectionRadians or Velocity recomputes the per-step X and Y deltas.
' Move adds those deltas to the Decimal coordinates, wraps objects other than shots across the
' game area edges, and rounds the result into the integer Position. MovedMoreThanOnePixel records
' whether that rounding changed anything, so drawing code can skip objects that did not move. The
' shared Collide and LengthBetweenInPixels treat each object as a circle around CenterPosition.
Namespace Invader
Public MustInherit Class InvaderMovingObject
    Implements Interfaces.iMovable

    Sub New( _
        ByVal Position As Point, _
        ByVal objectSize As Size, _
        ByVal GameArea As Size)
        Size = objectSize
        Me.Position = Position
        _GameArea = GameArea
        _MaxVelocity = MaxVelocity
    End Sub

    Private _Position As Point
    ''' <summary>
    ''' Unrounded coordinates that build up sub-pixel movement between steps; Position holds their
    ''' rounded copy.
    ''' </summary>
    Private _X, _Y As Decimal
    Private _size As Size
    Private _PixelVelocityX As Decimal = 0
    Private _PixelVelocityY As Decimal = 0
    Private _Velocity As Decimal = 0
    ''' <summary>
    ''' -1 means no speed limit; the Velocity setter clamps only when this differs from -1.
    ''' </summary>
    Private _MaxVelocity As Decimal = -1
    Private _DirectionRadians As Decimal
    Private _GameArea As Size
    Private _Color As Color
    Private _oldShape As System.Drawing.Drawing2D.GraphicsPath
    ''' <summary>
    ''' Starts True, so a new object reports a needed redraw before its first Move.
    ''' </summary>
    Private _MovedMoreThanOnePixel As Boolean = True

    ReadOnly Property MovedMoreThanOnePixel() As Boolean
        Get
            Return _MovedMoreThanOnePixel
        End Get
    End Property

    Public Property GameArea() As Size
        Get
            Return _GameArea
        End Get
        Set(ByVal value As Size)
            _GameArea = value
        End Set
    End Property

    Protected Property OldDrawShape() As System.Drawing.Drawing2D.GraphicsPath
        Get
            Return _oldShape
        End Get
        Set(ByVal value As System.Drawing.Drawing2D.GraphicsPath)
            _oldShape = value
        End Set
    End Property

	Public Property DirectionRadians() As Decimal Implements Interfaces.iMovable.DirectionRadians
		Get
			Return _DirectionRadians
		End Get
		Set(ByVal Value As Decimal)
			' Wraps by only one full turn, so it expects a change smaller than 2π from an in-range
			' angle; for example, 7 becomes about 0.717 and -0.5 becomes about 5.783.
			If Value > CDec(Math.PI * 2) Then
				Value -= CDec(Math.PI * 2)
			ElseIf Value < 0 Then
				Value += CDec(Math.PI * 2)
			End If
			_DirectionRadians = Value
			' Keeps the per-step deltas in line with the new heading.
			fnCalculatePixelVelocity()
		End Set
	End Property

	Friend Property Position() As Point
		Set(ByVal Value As Point)
			' Writing Position also resets the fractional coordinates, which drops any sub-pixel
			' progress.
			_Position = Value
			_X = Value.X
			_Y = Value.Y
		End Set
		Get
			Return _Position
		End Get
	End Property

	Public Shared Function Collide( _
	    ByVal InvaderObject1 As InvaderMovingObject, _
	    ByVal InvaderObject2 As InvaderMovingObject) As Boolean
		If InvaderObject1 Is Nothing Or InvaderObject2 Is Nothing Then Return False
		If InvaderObject1 Is InvaderObject2 Then Return False
		' Only the widths are used, so both objects count as circles whose diameter is their
		' width; with widths 20 and 30 they collide when their centres are less than 25 pixels
		' apart.
		Dim Length As Integer = (InvaderObject1.Size.Width / 2) + (InvaderObject2.Size.Width / 2)
		Return LengthBetweenInPixels(InvaderObject1, InvaderObject2) < Length
	End Function

	Public Shared Function LengthBetweenInPixels( _
	    ByVal InvaderObject1 As InvaderMovingObject, _
	    ByVal InvaderObject2 As InvaderMovingObject) As Integer
		If InvaderObject1 Is InvaderObject2 Then Return 0

		Dim LengthX As Integer = InvaderObject1.CenterPosition.X - InvaderObject2.CenterPosition.X
		Dim lengthY As Integer = InvaderObject1.CenterPosition.Y - InvaderObject2.CenterPosition.Y

		' The Double root is converted to Integer on return, so the distance is rounded to whole
		' pixels.
		Return Math.Sqrt((LengthX * LengthX) + (lengthY * lengthY))
	End Function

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
			' Clamps to the range -MaxVelocity to MaxVelocity; with MaxVelocity 5, setting 8
			' stores 5 and setting -8 stores -5.
			If _MaxVelocity <> -1 Then
				If Value > _MaxVelocity Then
					Value = _MaxVelocity
				ElseIf Value < -_MaxVelocity Then
					Value = -_MaxVelocity
				End If
			End If
			_Velocity = Value
			fnCalculatePixelVelocity()
		End Set
	End Property

	''' <summary>
	''' Heading 0 moves along +Y and π/2 moves along +X; with Velocity 3 and heading π/2, X gains 3
	''' per step and Y about 0.
	''' </summary>
	Private Sub fnCalculatePixelVelocity()
		_PixelVelocityX = CDec(Math.Sin(_DirectionRadians)) * _Velocity
		_PixelVelocityY = CDec(Math.Cos(_DirectionRadians)) * _Velocity
	End Sub

    Public Overridable Sub Move() Implements Interfaces.iMovable.Move

        _X += _PixelVelocityX
        _Y += _PixelVelocityY
        ' Shots are not wrapped, so they can leave the area and be flagged by Shot.Move.
        If Not TypeOf Me Is ShootingShip.Shot Then
            ' Leaving the right edge puts the object just off the left edge; with area width 800
            ' and object width 20, X 805 becomes -15.
            If _PixelVelocityX > 0 AndAlso _X > _GameArea.Width Then
                _X -= _GameArea.Width + Size.Width
            End If
            If _PixelVelocityX < 0 Then
                ' Once the object is fully past the left edge it reappears near the right; X -21
                ' becomes 779 with area width 800 and object width 20.
                If _X + Size.Width < 0 Then _X += _GameArea.Width
            End If
            If _PixelVelocityY < 0 Then
                If _Y + Size.Height < 0 Then _Y += _GameArea.Height
            End If
            If _PixelVelocityY > 0 AndAlso _Y > _GameArea.Height Then
                _Y -= _GameArea.Height + Size.Height
            End If
        End If

        ' False only when the rounded position is unchanged while the speed is nonzero, that is,
        ' when the object moved less than a whole pixel this step.
        If _Position.X = Convert.ToInt32(Math.Round(_X, 0)) AndAlso _
           _Position.Y = Convert.ToInt32(Math.Round(_Y, 0)) AndAlso _
           Me.Velocity <> 0 Then
            _MovedMoreThanOnePixel = False
        Else
            _MovedMoreThanOnePixel = True
        End If
        _Position.X = Convert.ToInt32(Math.Round(_X, 0))
        _Position.Y = Convert.ToInt32(Math.Round(_Y, 0))

    End Sub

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
            ' Adds half the size to the top-left Position; the Double sums are converted back to
            ' Integer for the Point.
            Return New Point(Position.X + (Size.Width / 2), _
                             Position.Y + (Size.Height / 2))
        End Get
    End Property

End Class
End Namespace
