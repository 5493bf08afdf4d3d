' Contract for shooters: Fire, shot speed, colour, the live shots and an on-screen shot cap.
Imports Invader.TypedCollections.ObjectCollections
Namespace Invader.Interfaces
Public Interface iCanFire
    Sub Fire()
    Property ShotVelocity() As Decimal
    ReadOnly Property Shots() As ShotCollection
    Property ShotColor() As Color
    Property MaxNrOfShotsOnScreen() As Integer

End Interface
End Namespace
