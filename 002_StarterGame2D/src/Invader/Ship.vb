' Adds colour and turning to the moving object: Direction_Change subtracts the amount for Right
' and adds it for Left, and the DirectionRadians setter then wraps the angle and recomputes the
' step deltas.
Namespace Invader
Public MustInherit Class Ship
    Inherits InvaderMovingObject

    Sub New( _
        ByVal Position As Point, _
        ByVal shipSize As Size, _
        ByVal Color As Color, _
        ByVal GameArea As Size)

        MyBase.New(Position, shipSize, GameArea)

        Me.Color = Color

    End Sub

    Public Enum TurnChange
        Left
        Right
    End Enum

    Public Sub Direction_Change(ByVal Change As TurnChange, ByVal Amount As Decimal)
        If Change = TurnChange.Right Then
            DirectionRadians -= Amount
        Else
            DirectionRadians += Amount
        End If
    End Sub

End Class
End Namespace
