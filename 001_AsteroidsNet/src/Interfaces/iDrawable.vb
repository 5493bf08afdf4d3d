Imports System.Drawing

Namespace Interfaces
    Public Interface iDrawable
        ReadOnly Property PrintableShape() As System.Drawing.Drawing2D.GraphicsPath 'Shall contain the specifont for drawing the shape
        ''' <summary>
        ''' Saucer returns the path built last, so the previous outline stays available after a
        ''' move.
        ''' </summary>
        ReadOnly Property PrintableShapeOld() As System.Drawing.Drawing2D.GraphicsPath
        ReadOnly Property BorderColor() As Color ' Contains the color of the border
        ReadOnly Property FillColor() As Color ' For all solid objects
        ReadOnly Property BorderWidth() As Integer ' Shows the width of the border
        ReadOnly Property HaveBorder() As Boolean ' Shows true if the border is to be drawn
        ReadOnly Property NeedsReDraw() As Boolean ' Shows true if this shape need to be drawn again
    End Interface
End Namespace
