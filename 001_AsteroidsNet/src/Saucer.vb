' Enemy ship that steers toward a target object on every move, fires at random and speeds up or
' slows down by its distance from the target. It is drawn as a dome over a band with two feet.
' _Energi counts the hits it can still take: Crash lowers it and shrinks and slows the ship, and
' Reload adds back 1.5 per missing point before resetting it to 3.
Imports Asteroids_Net.Interfaces

Public Class Saucer
    Inherits ShootingShip
    Implements iDrawable
    Private _ObjectToChase As InvaderMovingObject
    Private _Energi As Integer

    ''' <summary>
    ''' Starts in the middle of the field, as Reload puts it back, chasing ObjectToChase with up to
    ''' three shots on screen.
    ''' </summary>
    Public Sub New(ByVal Size As Size, ByVal ObjectToChase As InvaderMovingObject, ByVal ShotVelocity As Decimal, ByVal GameArea As Size, _
                   ByVal iDrawableCollection As TypedCollections.InterfaceCollections.iDrawableCollection, ByVal iMovableCollection As iMovableCollection, ByVal Energi As Integer)
        ' Starts at the centre of the game area with red shots and at most three shots on screen.
        MyBase.New(New Point(CInt(GameArea.Width / 2), CInt(GameArea.Height / 2)), Size, Color.Silver, GameArea, _
                   Color.Red, ShotVelocity, 3, iDrawableCollection, iMovableCollection)
        _ObjectToChase = ObjectToChase
        _Energi = Energi
    End Sub
    Public ReadOnly Property Energi() As Integer
        Get
            Return _Energi
        End Get
    End Property
    Public ReadOnly Property ObjectToChase() As InvaderMovingObject
        Get
            Return Me._ObjectToChase
        End Get
    End Property
    Public ReadOnly Property PrintableShape() As System.Drawing.Drawing2D.GraphicsPath _
    Implements iDrawable.PrintableShape
        Get
            Return Me.GraphicsPath(False)
        End Get
    End Property
    Public ReadOnly Property PrintableShapeOld() As System.Drawing.Drawing2D.GraphicsPath _
    Implements iDrawable.PrintableShapeOld
        Get
            Return Me.GraphicsPath(True)
        End Get
    End Property
    ''' <summary>
    ''' With old set, returns the path built last time, or builds one if none exists yet. Otherwise
    ''' it builds a fresh path at the current position and caches it as OldDrawShape. Example: an
    ''' 80x20 saucer at (100,50) gets a band from y 60 to 63 and feet 13 wide and 4 high at x 113
    ''' and x 152, since CInt(80/6) is 13.
    ''' </summary>
    Private ReadOnly Property GraphicsPath(ByVal old As Boolean) As System.Drawing.Drawing2D.GraphicsPath
        Get
            If old AndAlso Not Me.OldDrawShape Is Nothing Then Return Me.OldDrawShape
            Dim GP As New System.Drawing.Drawing2D.GraphicsPath
            ' A start angle of 180 with a sweep of 180 covers the upper half of the bounding
            ' ellipse, which forms the dome.
            GP.AddPie(Me.Position.X, Me.Position.Y, Me.Size.Width, Me.Size.Height, 180.0F, 180.0F)
            GP.AddLine(Me.Position.X, Me.Position.Y + CInt(Me.Size.Height / 2), _
                            Me.Position.X + Me.Size.Width, Me.Position.Y + CInt(Me.Size.Height / 2))
            GP.AddLine(Me.Position.X, Me.Position.Y + CInt(Me.Size.Height / 2) + 3, _
                            Me.Position.X + Me.Size.Width, Me.Position.Y + CInt(Me.Size.Height / 2) + 3)
            GP.AddRectangle(New Rectangle(Me.Position.X, _
                                          Me.Position.Y + CInt(Me.Size.Height / 2), Me.Size.Width, 3))

            GP.AddRectangle(New Rectangle(Me.Position.X + CInt(Me.Size.Width / 6), _
                                           Me.Position.Y + CInt(Me.Size.Height / 2) + 3, CInt(Me.Size.Width / 6), 4))

            GP.AddRectangle(New Rectangle(Me.Position.X + CInt(Me.Size.Width / 6) * 4, _
                                          Me.Position.Y + CInt(Me.Size.Height / 2) + 3, CInt(Me.Size.Width / 6), 4))

            Me.OldDrawShape = GP
            Return GP
        End Get
    End Property
    Public ReadOnly Property BorderColor() As System.Drawing.Color _
        Implements iDrawable.BorderColor
        Get
            Return Color.White
        End Get
    End Property
    Public ReadOnly Property BorderWidth() As Integer _
        Implements iDrawable.BorderWidth
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property FillColor() As System.Drawing.Color _
        Implements iDrawable.FillColor
        Get
            Return Me.Color
        End Get
    End Property
    Public ReadOnly Property HaveBorder() As Boolean _
        Implements iDrawable.HaveBorder
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property NeedsReDraw() As Boolean Implements _
        iDrawable.NeedsReDraw
        Get
            Return Me.MovedMoreThanOnePixel
        End Get
    End Property
    Public Overrides Function Fire() As Boolean
        Fire = MyBase.Fire
        If Fire Then Sound.PlayWaveResource("Saucer_Shot.WAV")
    End Function
    ''' <summary>
    ''' Change everything that normaly happens when and object is hit
    ''' </summary>
    Public Sub Crash()
        Sound.PlayWaveResource("Saucer_Hit.WAV")
        ' Each hit takes 10 off the width and 2 off the height, so two hits turn 80x20 into 60x16.
        _Energi -= 1
        Me.Size = New Size(Me.Size.Width - 10, Me.Size.Height - 2)
        Me.MaxVelocity -= 1.5D
        Me.ShotVelocity -= 2
    End Sub
    Public Sub Reload()
        ' The boost reads _Energi before it is reset below. Energy 1 gives (3 - 1) * 1.5 = 3.0
        ' added to both velocities.
        Me.ShotVelocity += (3 - Me._Energi) * 1.5D
        Me.MaxVelocity += (3 - Me._Energi) * 1.5D
        Me._Energi = 3
        Me.Size = New Size(80, 20)
        Me.Position = New Point(CInt(Me.GameArea.Width / 2), CInt(Me.GameArea.Height / 2))
    End Sub
    Public Overrides Sub Move()
        Dim LengthX As Integer = Me.Position.X - Me._ObjectToChase.Position.X
        Dim LengthY As Integer = Me.Position.Y - Me._ObjectToChase.Position.Y
        ' Only on the target itself is the previous direction kept. LengthY of 0 gives an
        ' infinite Double, and Atan of that plus pi points along the row toward the target.
        If Not (LengthX = 0 AndAlso LengthY = 0) Then
            ' Screen y grows downward, so LengthY >= 0 means the target is level with or above the
            ' saucer. A target straight above (LengthX 0, LengthY 20) gives Atan(0) + pi = pi, and
            ' one straight below (LengthY -20) gives 0.
            If LengthY >= 0 Then
                Me.DirectionRadians = Math.Atan(LengthX / LengthY) + Math.PI

            Else
                Me.DirectionRadians = Math.Atan(LengthX / LengthY)
            End If
        End If
        ' CInt rounds to 1 only when Rnd() * 100 falls roughly between 0.5 and 1.5, so a shot is
        ' tried on about one move in a hundred. Fire still applies the base class limits.
        If CInt(Rnd() * 100) = 1 Then Me.Fire()

        Dim LengthBetween As Integer = InvaderMovingObject.LengthBetweenInPixels(Me, _ObjectToChase)
        ' The bands are tenths of the game width. With a width of 800 the saucer gains 0.4 beyond
        ' 400 pixels, 0.3 from 321 to 400, 0.2 from 321 down to 241 and 0.1 from 161 to 240. It
        ' loses 0.1 from 81 to 160 and 0.3 at 80 or less.
        Select Case LengthBetween
            Case Is > CInt(Me.GameArea.Width / 10) * 5
                Me.Velocity += 0.4D
            Case Is > CInt(Me.GameArea.Width / 10) * 4
                Me.Velocity += 0.3D
            Case Is > CInt(Me.GameArea.Width / 10) * 3
                Me.Velocity += 0.2D
            Case Is > CInt(Me.GameArea.Width / 10) * 2
                Me.Velocity += 0.1D
            Case Is > CInt(Me.GameArea.Width / 10) * 1
                Me.Velocity -= 0.1D
            Case Is > CInt(Me.GameArea.Width / 10)
                Me.Velocity -= 0.2D
            Case Else
                Me.Velocity -= 0.3D
        End Select
        ' The base Move applies the direction and velocity set above, so both must be set first.
        MyBase.Move()
    End Sub

End Class
