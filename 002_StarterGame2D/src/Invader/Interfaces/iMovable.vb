' Contract for moving objects: centre point, speed cap, per-axis pixel velocity, heading in
' radians and a Move step.
Namespace Invader.Interfaces
Public Interface iMovable
    ReadOnly Property CenterPosition() As Point
    Property MaxVelocity() As Decimal
    ReadOnly Property PixelVelocityX() As Decimal
    ReadOnly Property PixelVelocityY() As Decimal
    Property DirectionRadians() As Decimal
    Sub Move()

End Interface
End Namespace
