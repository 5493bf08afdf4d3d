Public Class KeyChooser

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' This stays -1 when the dialog closes without a key being released.
    ''' </summary>
    Private key As Integer = -1
    Private Sub KeyChooser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        key = e.KeyCode
        Me.Close()
    End Sub
    Public Overloads Function ShowDialog() As Integer
        MyBase.ShowDialog()
        Return key
    End Function
End Class
