' What a renderer needs to paint an object: current and previous outline, border and fill styling,
' and whether a repaint is needed.
Imports System.Drawing.Drawing2D

Namespace Invader.Interfaces
Public Interface iDrawable
    ReadOnly Property PrintableShape() As GraphicsPath
    ReadOnly Property PrintableShapeOld() As GraphicsPath
    ReadOnly Property BorderColor() As Color
    ReadOnly Property FillColor() As Color
    ReadOnly Property BorderWidth() As Integer
    ReadOnly Property HaveBorder() As Boolean
    ReadOnly Property NeedsReDraw() As Boolean

End Interface

End Namespace
