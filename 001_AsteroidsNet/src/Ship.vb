''' <summary>
''' Adds a colour and turning to the moving base: Right subtracts Amount from DirectionRadians and
''' Left adds it, and the setter wraps the angle and recomputes the steps.
''' </summary>
Public MustInherit Class Ship
    Inherits InvaderMovingObject

    Public Enum TurnChange
        Left
        Right
    End Enum

    Public Sub New(ByVal Position As Point, ByVal size As Size, ByVal Color As Color, ByVal GameArea As Size)
        MyBase.New(Position, size, GameArea)
        Me.Color = Color
    End Sub
    Public Sub Direction_Change(ByVal Change As TurnChange, ByVal Amount As Decimal)
        If Change = TurnChange.Right Then
            Me.DirectionRadians -= Amount
        Else
            Me.DirectionRadians += Amount
        End If

    End Sub
End Class
