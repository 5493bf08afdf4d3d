' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft keyboard of Windows CE devices,
' which is not to be had here. A desktop has a real keyboard, so the panel only keeps its
' Enabled flag.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.ComponentModel.Component
        Private _Enabled As Boolean
        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal Value As Boolean)
                _Enabled = Value
            End Set
        End Property
    End Class
End Namespace
