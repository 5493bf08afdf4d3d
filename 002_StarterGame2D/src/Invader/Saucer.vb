' A saucer that steers toward one target object, fires at random and shrinks and slows with each
' crash until Reload restores it. Move sets the heading toward the target, tunes speed by
' distance, then hands the step to the base class. The drawable members build the outline from
' Position and Size and share the OldDrawShape cache.
Imports Invader.Interfaces
Imports System.Drawing.Drawing2D
Namespace Invader
Public Class Saucer
    Inherits ShootingShip
    Implements iDrawable
    Private _ObjectToChase As InvaderMovingObject


    ''' <summary>
    ''' Reload sets this to 3 and each Crash takes one away.
    ''' </summary>
    Private _Energi As Integer

    Public ReadOnly Property Energi() As Integer
        Get
            Return _Energi
        End Get
    End Property

    ''' <summary>
    ''' Each crash costs one energy, 10 px of width, 2 px of height and 2 off both top speed and
    ''' shot speed.
    ''' </summary>
    Public Sub Crash()

        _Energi -= 1
        Me.Size = New Size(Me.Size.Width - 10, Me.Size.Height - 2)

        MaxVelocity -= 2
        Me.ShotVelocity -= 2

    End Sub


    ''' <summary>
    ''' Gives back 2 speed per missing energy, undoing the Crash penalties: after two crashes energy
    ''' is 1, so both speeds rise by (3-1)*2 = 4.
    ''' </summary>
    Public Sub Reload()
        ShotVelocity += (3 - _Energi) * 2
        MyBase.MaxVelocity += (3 - _Energi) * 2
        _Energi = 3
        Me.Size = New Size(80, 20)
        Me.Position = New Point(GameArea.Width / 2, GameArea.Height / 2)
    End Sub

    Public ReadOnly Property ObjectToChase() As InvaderMovingObject
        Get
            Return _ObjectToChase
        End Get
    End Property

    Public ReadOnly Property PrintableShape() As GraphicsPath Implements Interfaces.iDrawable.PrintableShape
        Get
            Return Me.GraphicsPath(False)
        End Get
    End Property

    Public ReadOnly Property PrintableShapeOld() As GraphicsPath Implements Interfaces.iDrawable.PrintableShapeOld
        Get
            Return Me.GraphicsPath(True)
        End Get
    End Property

    ''' <summary>
    ''' Every fresh build overwrites OldDrawShape, so PrintableShapeOld yields the previous outline
    ''' only if read before PrintableShape.
    ''' </summary>
    Private ReadOnly Property GraphicsPath(ByVal old As Boolean) As GraphicsPath
        Get
            If old AndAlso Not OldDrawShape Is Nothing Then
                Return OldDrawShape
            Else
                ' Dome from the top half of the Size ellipse, a 3 px band at mid-height and two 4
                ' px feet at 1/6 and 4/6 of the width; at 80x20 the feet start at x+13 and x+53.
                Dim gp As New GraphicsPath
                Dim rec As Rectangle
                gp.AddPie(Position.X, Position.Y, Size.Width, Size.Height, 180, 180)
                gp.AddLine(Position.X, Position.Y + Size.Height / 2, Position.X + Size.Width, Position.Y + Size.Height / 2)
                gp.AddLine(Position.X, Position.Y + Size.Height / 2 + 3, Position.X + Size.Width, Position.Y + Size.Height / 2 + 3)
                rec = New Rectangle(Position.X, Position.Y + Size.Height / 2, Size.Width, 3)
                gp.AddRectangle(rec)

                rec = New Rectangle(Position.X + Size.Width / 6, Position.Y + Size.Height / 2 + 3, Size.Width / 6, 4)
                gp.AddRectangle(rec)

                rec = New Rectangle(Position.X + Size.Width / 6 * 4, Position.Y + Size.Height / 2 + 3, Size.Width / 6, 4)
                gp.AddRectangle(rec)

                OldDrawShape = gp
                Return gp
            End If
        End Get
    End Property


    Public Overrides Sub Move()
        ' _ObjectToChase must be set before Move, since its Position is read here.
        Dim opp As Integer = Me.Position.X - _ObjectToChase.Position.X
        Dim near As Integer = Me.Position.Y - _ObjectToChase.Position.Y


        ' Only on the target itself is the heading kept. Integer / gives a Double, so near = 0
        ' yields ±infinity and Atan returns ±π/2 instead of failing. Adding π covers the half that
        ' Atan cannot reach, and turns a ±π/2 toward the target.
        If opp <> 0 OrElse near <> 0 Then
            If near >= 0 Then
                Me.DirectionRadians = Math.Atan(opp / near) + Math.PI

            Else
                Me.DirectionRadians = Math.Atan(opp / near)

            End If
        End If

        ' CInt rounds Rnd()*30 to 1 only between 0.5 and 1.5, so about one Move in 30 fires.
        If CInt(Rnd() * 30) = 1 Then
            Fire()
        End If

        ' Beyond half the width it speeds up most, nearer bands add less, and within one tenth it
        ' brakes by 0.3; at width 800, d = 500 adds 0.4 and d = 100 subtracts 0.1.
        Dim d As Integer = InvaderMovingObject.LengthBetweenInPixels(Me, _ObjectToChase)
        If d > GameArea.Width / 10 * 5 Then
            Me.Velocity += 0.4
        ElseIf d > GameArea.Width / 10 * 4 Then
            Me.Velocity += 0.3
        ElseIf d > GameArea.Width / 10 * 3 Then
            Me.Velocity += 0.2
        ElseIf d > GameArea.Width / 10 * 2 Then
            Me.Velocity += 0.1
        ElseIf d > GameArea.Width / 10 * 1 Then
            Me.Velocity -= 0.1
        ElseIf d > GameArea.Width / 10 Then
            Me.Velocity -= 0.2
        Else
            Me.Velocity -= 0.3
        End If

        MyBase.Move()

    End Sub

    Public ReadOnly Property BorderColor() As System.Drawing.Color Implements Interfaces.iDrawable.BorderColor
        Get
            Return Color.White
        End Get
    End Property

    Public ReadOnly Property BorderWidth() As Integer Implements Interfaces.iDrawable.BorderWidth
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property FillColor() As System.Drawing.Color Implements Interfaces.iDrawable.FillColor
        Get
            Return Me.Color
        End Get
    End Property

    Public ReadOnly Property HaveBorder() As Boolean Implements Interfaces.iDrawable.HaveBorder
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property NeedsReDraw() As Boolean Implements Interfaces.iDrawable.NeedsReDraw
        Get
            Return Me.MovedMoreThanOnePixel
        End Get
    End Property
End Class
End Namespace
