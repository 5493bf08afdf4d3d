Namespace Invader
Partial Class TopScore
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then InputPanel1.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Nome_1 As System.Windows.Forms.Label
    Friend WithEvents Nome_2 As System.Windows.Forms.Label
    Friend WithEvents Nome_3 As System.Windows.Forms.Label
    Friend WithEvents Nome_4 As System.Windows.Forms.Label
    Friend WithEvents Nome_5 As System.Windows.Forms.Label
    Friend WithEvents Nome_6 As System.Windows.Forms.Label
    Friend WithEvents Nome_7 As System.Windows.Forms.Label
    Friend WithEvents Nome_8 As System.Windows.Forms.Label
    Friend WithEvents Nome_9 As System.Windows.Forms.Label
    Friend WithEvents Nome_10 As System.Windows.Forms.Label
    Friend WithEvents Score_1 As System.Windows.Forms.Label
    Friend WithEvents Score_2 As System.Windows.Forms.Label
    Friend WithEvents Score_3 As System.Windows.Forms.Label
    Friend WithEvents Score_4 As System.Windows.Forms.Label
    Friend WithEvents Score_5 As System.Windows.Forms.Label
    Friend WithEvents Score_6 As System.Windows.Forms.Label
    Friend WithEvents Score_7 As System.Windows.Forms.Label
    Friend WithEvents Score_8 As System.Windows.Forms.Label
    Friend WithEvents Score_9 As System.Windows.Forms.Label
    Friend WithEvents Score_10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents NewScore As System.Windows.Forms.TextBox
    Friend WithEvents NewPos As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Nome_1 = New System.Windows.Forms.Label
        Me.Nome_2 = New System.Windows.Forms.Label
        Me.Nome_3 = New System.Windows.Forms.Label
        Me.Nome_4 = New System.Windows.Forms.Label
        Me.Nome_5 = New System.Windows.Forms.Label
        Me.Nome_6 = New System.Windows.Forms.Label
        Me.Nome_7 = New System.Windows.Forms.Label
        Me.Nome_8 = New System.Windows.Forms.Label
        Me.Nome_9 = New System.Windows.Forms.Label
        Me.Nome_10 = New System.Windows.Forms.Label
        Me.Score_1 = New System.Windows.Forms.Label
        Me.Score_2 = New System.Windows.Forms.Label
        Me.Score_3 = New System.Windows.Forms.Label
        Me.Score_4 = New System.Windows.Forms.Label
        Me.Score_5 = New System.Windows.Forms.Label
        Me.Score_6 = New System.Windows.Forms.Label
        Me.Score_7 = New System.Windows.Forms.Label
        Me.Score_8 = New System.Windows.Forms.Label
        Me.Score_9 = New System.Windows.Forms.Label
        Me.Score_10 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label15 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.NewScore = New System.Windows.Forms.TextBox
        Me.NewPos = New System.Windows.Forms.TextBox
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(13, 216)
        Me.Label11.Size = New System.Drawing.Size(32, 16)
        Me.Label11.Text = "10."
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(21, 200)
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.Text = "9."
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(21, 184)
        Me.Label9.Size = New System.Drawing.Size(24, 16)
        Me.Label9.Text = "8."
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(21, 168)
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.Text = "7."
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(21, 152)
        Me.Label7.Size = New System.Drawing.Size(24, 16)
        Me.Label7.Text = "6."
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(21, 136)
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.Text = "5."
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(21, 120)
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.Text = "4."
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(21, 104)
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.Text = "3."
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(21, 88)
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.Text = "2."
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(21, 72)
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.Text = "1."
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 24.0!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)
        Me.Label1.ForeColor = System.Drawing.Color.DarkTurquoise
        Me.Label1.Location = New System.Drawing.Point(17, 4)
        Me.Label1.Size = New System.Drawing.Size(204, 44)
        Me.Label1.Text = "Top Score"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MenuItem1.Text = "Back"
        Me.Nome_1.Location = New System.Drawing.Point(44, 72)
        Me.Nome_1.Size = New System.Drawing.Size(116, 16)
        Me.Nome_1.Text = "Nome do gajo"
        Me.Nome_2.Location = New System.Drawing.Point(44, 88)
        Me.Nome_2.Size = New System.Drawing.Size(116, 16)
        Me.Nome_2.Text = "Nome do gajo"
        Me.Nome_3.Location = New System.Drawing.Point(44, 104)
        Me.Nome_3.Size = New System.Drawing.Size(116, 16)
        Me.Nome_3.Text = "Nome do gajo"
        Me.Nome_4.Location = New System.Drawing.Point(44, 120)
        Me.Nome_4.Size = New System.Drawing.Size(116, 16)
        Me.Nome_4.Text = "Nome do gajo"
        Me.Nome_5.Location = New System.Drawing.Point(44, 136)
        Me.Nome_5.Size = New System.Drawing.Size(116, 16)
        Me.Nome_5.Text = "Nome do gajo"
        Me.Nome_6.Location = New System.Drawing.Point(44, 152)
        Me.Nome_6.Size = New System.Drawing.Size(116, 16)
        Me.Nome_6.Text = "Nome do gajo"
        Me.Nome_7.Location = New System.Drawing.Point(44, 168)
        Me.Nome_7.Size = New System.Drawing.Size(116, 16)
        Me.Nome_7.Text = "Nome do gajo"
        Me.Nome_8.Location = New System.Drawing.Point(44, 184)
        Me.Nome_8.Size = New System.Drawing.Size(116, 16)
        Me.Nome_8.Text = "Nome do gajo"
        Me.Nome_9.Location = New System.Drawing.Point(44, 200)
        Me.Nome_9.Size = New System.Drawing.Size(116, 16)
        Me.Nome_9.Text = "Nome do gajo"
        Me.Nome_10.Location = New System.Drawing.Point(44, 216)
        Me.Nome_10.Size = New System.Drawing.Size(116, 16)
        Me.Nome_10.Text = "Nome do gajo"
        Me.Score_1.Location = New System.Drawing.Point(164, 72)
        Me.Score_1.Size = New System.Drawing.Size(56, 16)
        Me.Score_1.Text = "1234567"
        Me.Score_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_2.Location = New System.Drawing.Point(164, 88)
        Me.Score_2.Size = New System.Drawing.Size(56, 16)
        Me.Score_2.Text = "1234567"
        Me.Score_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_3.Location = New System.Drawing.Point(164, 104)
        Me.Score_3.Size = New System.Drawing.Size(56, 16)
        Me.Score_3.Text = "1234567"
        Me.Score_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_4.Location = New System.Drawing.Point(164, 120)
        Me.Score_4.Size = New System.Drawing.Size(56, 16)
        Me.Score_4.Text = "1234567"
        Me.Score_4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_5.Location = New System.Drawing.Point(164, 136)
        Me.Score_5.Size = New System.Drawing.Size(56, 16)
        Me.Score_5.Text = "1234567"
        Me.Score_5.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_6.Location = New System.Drawing.Point(164, 152)
        Me.Score_6.Size = New System.Drawing.Size(56, 16)
        Me.Score_6.Text = "1234567"
        Me.Score_6.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_7.Location = New System.Drawing.Point(164, 168)
        Me.Score_7.Size = New System.Drawing.Size(56, 16)
        Me.Score_7.Text = "1234567"
        Me.Score_7.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_8.Location = New System.Drawing.Point(164, 184)
        Me.Score_8.Size = New System.Drawing.Size(56, 16)
        Me.Score_8.Text = "1234567"
        Me.Score_8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_9.Location = New System.Drawing.Point(164, 200)
        Me.Score_9.Size = New System.Drawing.Size(56, 16)
        Me.Score_9.Text = "1234567"
        Me.Score_9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Score_10.Location = New System.Drawing.Point(164, 216)
        Me.Score_10.Size = New System.Drawing.Size(56, 16)
        Me.Score_10.Text = "1234567"
        Me.Score_10.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.Color.SeaGreen
        Me.Label12.Location = New System.Drawing.Point(12, 52)
        Me.Label12.Size = New System.Drawing.Size(36, 16)
        Me.Label12.Text = "Pos."
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label13.ForeColor = System.Drawing.Color.SeaGreen
        Me.Label13.Location = New System.Drawing.Point(52, 52)
        Me.Label13.Size = New System.Drawing.Size(52, 16)
        Me.Label13.Text = "Name"
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label14.ForeColor = System.Drawing.Color.SeaGreen
        Me.Label14.Location = New System.Drawing.Point(168, 52)
        Me.Label14.Size = New System.Drawing.Size(52, 16)
        Me.Label14.Text = "Score"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Location = New System.Drawing.Point(8, 92)
        Me.Panel1.Size = New System.Drawing.Size(220, 72)
        Me.Panel1.Visible = False
        Me.Label15.Location = New System.Drawing.Point(12, 8)
        Me.Label15.Size = New System.Drawing.Size(92, 16)
        Me.Label15.Text = "Your name"
        Me.Button1.Location = New System.Drawing.Point(168, 28)
        Me.Button1.Size = New System.Drawing.Size(44, 24)
        Me.Button1.Text = "Save"
        Me.TextBox1.Location = New System.Drawing.Point(12, 28)
        Me.TextBox1.Size = New System.Drawing.Size(144, 22)
        Me.TextBox1.Text = ""
        Me.NewScore.Location = New System.Drawing.Point(16, 260)
        Me.NewScore.Size = New System.Drawing.Size(52, 22)
        Me.NewScore.Text = ""
        Me.NewScore.Visible = False
        Me.NewPos.Location = New System.Drawing.Point(80, 260)
        Me.NewPos.Size = New System.Drawing.Size(52, 22)
        Me.NewPos.Text = ""
        Me.NewPos.Visible = False
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(234, 386)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewPos)
        Me.Controls.Add(Me.NewScore)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Score_10)
        Me.Controls.Add(Me.Score_9)
        Me.Controls.Add(Me.Score_8)
        Me.Controls.Add(Me.Score_7)
        Me.Controls.Add(Me.Score_6)
        Me.Controls.Add(Me.Score_5)
        Me.Controls.Add(Me.Score_4)
        Me.Controls.Add(Me.Score_3)
        Me.Controls.Add(Me.Score_2)
        Me.Controls.Add(Me.Score_1)
        Me.Controls.Add(Me.Nome_10)
        Me.Controls.Add(Me.Nome_9)
        Me.Controls.Add(Me.Nome_8)
        Me.Controls.Add(Me.Nome_7)
        Me.Controls.Add(Me.Nome_6)
        Me.Controls.Add(Me.Nome_5)
        Me.Controls.Add(Me.Nome_4)
        Me.Controls.Add(Me.Nome_3)
        Me.Controls.Add(Me.Nome_2)
        Me.Controls.Add(Me.Nome_1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Text = "Top Score"

    End Sub

End Class
End Namespace
