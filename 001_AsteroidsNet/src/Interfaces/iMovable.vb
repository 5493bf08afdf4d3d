Namespace Interfaces
    Public Interface iMovable
        Property Position() As Point 'Shall contain the position of the object
        ReadOnly Property CenterPosition() As Point 'Shall contain the position of the object
        Property MaxVelocity() As Decimal ' Max allowed velocity for the object
        ReadOnly Property PixelVelocityX() As Decimal 'The x velocity in the form of pixels instead of velocity part
        ReadOnly Property PixelVelocityY() As Decimal 'The y velocity in the form of pixels instead of velocity part
        ''' <summary>
        ''' Saucer sets this from Math.Atan, giving values from -pi/2 to 3pi/2, not 0 to 2pi.
        ''' </summary>
        Property DirectionRadians() As Decimal 'Direction for the object noted as radians
        Sub Move() ' Moves the object according to velocity and direction
    End Interface
End Namespace
