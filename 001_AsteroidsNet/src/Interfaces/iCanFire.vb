Imports Asteroids_Net.TypedCollections.ObjectCollections
Imports System.Drawing

Namespace Interfaces
    ''' <summary>
    ''' Saucer plays its shot sound only when Fire returns True, so only a real shot should return
    ''' True.
    ''' </summary>
    Public Interface iCanFire

        Function Fire() As Boolean ' Fires a shot from its position at the current direction
        Property ShotVelocity() As Decimal
        ReadOnly Property Shots() As ShotCollection ' All active shots

        Property ShotColor() As Color ' Color of the Shots
        Property MaxNrOfShotsOnScreen() As Integer ' How many active shots allowed from this object
        Property TicksSinceLastShot() As Integer
    End Interface
End Namespace
