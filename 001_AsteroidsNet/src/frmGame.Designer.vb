Partial Class frmGame
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents objlblScore2 As System.Windows.Forms.Label
    Friend WithEvents objlblScore3 As System.Windows.Forms.Label
    Friend WithEvents objlblScore4 As System.Windows.Forms.Label
    Friend WithEvents objlblScore1 As System.Windows.Forms.Label
    Friend WithEvents AsteroidImages As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmGame))
        Me.objlblScore1 = New System.Windows.Forms.Label
        Me.objlblScore2 = New System.Windows.Forms.Label
        Me.objlblScore3 = New System.Windows.Forms.Label
        Me.objlblScore4 = New System.Windows.Forms.Label
        Me.AsteroidImages = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'objlblScore1
        '
        Me.objlblScore1.AutoSize = True
        Me.objlblScore1.BackColor = System.Drawing.Color.Transparent
        Me.objlblScore1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.objlblScore1.ForeColor = System.Drawing.Color.Red
        Me.objlblScore1.Location = New System.Drawing.Point(1, 0)
        Me.objlblScore1.Name = "objlblScore1"
        Me.objlblScore1.Size = New System.Drawing.Size(11, 17)
        Me.objlblScore1.TabIndex = 0
        Me.objlblScore1.Text = "0"
        Me.objlblScore1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objlblScore1.Visible = False
        '
        'objlblScore2
        '
        Me.objlblScore2.AutoSize = True
        Me.objlblScore2.BackColor = System.Drawing.Color.Transparent
        Me.objlblScore2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.objlblScore2.ForeColor = System.Drawing.Color.Red
        Me.objlblScore2.Location = New System.Drawing.Point(1, 16)
        Me.objlblScore2.Name = "objlblScore2"
        Me.objlblScore2.Size = New System.Drawing.Size(11, 17)
        Me.objlblScore2.TabIndex = 1
        Me.objlblScore2.Text = "0"
        Me.objlblScore2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objlblScore2.Visible = False
        '
        'objlblScore3
        '
        Me.objlblScore3.AutoSize = True
        Me.objlblScore3.BackColor = System.Drawing.Color.Transparent
        Me.objlblScore3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.objlblScore3.ForeColor = System.Drawing.Color.Red
        Me.objlblScore3.Location = New System.Drawing.Point(1, 32)
        Me.objlblScore3.Name = "objlblScore3"
        Me.objlblScore3.Size = New System.Drawing.Size(11, 17)
        Me.objlblScore3.TabIndex = 2
        Me.objlblScore3.Text = "0"
        Me.objlblScore3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objlblScore3.Visible = False
        '
        'objlblScore4
        '
        Me.objlblScore4.AutoSize = True
        Me.objlblScore4.BackColor = System.Drawing.Color.Transparent
        Me.objlblScore4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.objlblScore4.ForeColor = System.Drawing.Color.Red
        Me.objlblScore4.Location = New System.Drawing.Point(1, 48)
        Me.objlblScore4.Name = "objlblScore4"
        Me.objlblScore4.Size = New System.Drawing.Size(11, 17)
        Me.objlblScore4.TabIndex = 3
        Me.objlblScore4.Text = "0"
        Me.objlblScore4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.objlblScore4.Visible = False
        '
        'AsteroidImages
        '
        Me.AsteroidImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.AsteroidImages.ImageSize = New System.Drawing.Size(100, 100)
        Me.AsteroidImages.ImageStream = CType(resources.GetObject("AsteroidImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AsteroidImages.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        '
        'frmGame
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.MidnightBlue
        Me.ClientSize = New System.Drawing.Size(512, 493)
        Me.Controls.Add(Me.objlblScore4)
        Me.Controls.Add(Me.objlblScore3)
        Me.Controls.Add(Me.objlblScore2)
        Me.Controls.Add(Me.objlblScore1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGame"
        Me.Text = "Asteroids.Net"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
