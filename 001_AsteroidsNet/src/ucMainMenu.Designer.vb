<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMainMenu
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnResume As System.Windows.Forms.Button
    Friend WithEvents btnHighScore As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnSettings = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnResume = New System.Windows.Forms.Button
        Me.btnHighScore = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Red
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(520, 120)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "Asteroids.Net"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnStart
        '
        Me.btnStart.ForeColor = System.Drawing.Color.Red
        Me.btnStart.Location = New System.Drawing.Point(152, 136)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(216, 23)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "Start Game"
        '
        'btnSettings
        '
        Me.btnSettings.ForeColor = System.Drawing.Color.Red
        Me.btnSettings.Location = New System.Drawing.Point(152, 232)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(216, 23)
        Me.btnSettings.TabIndex = 3
        Me.btnSettings.Text = "Settings"
        '
        'btnExit
        '
        Me.btnExit.ForeColor = System.Drawing.Color.Red
        Me.btnExit.Location = New System.Drawing.Point(152, 264)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(216, 23)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "Exit"
        '
        'btnResume
        '
        Me.btnResume.Enabled = False
        Me.btnResume.ForeColor = System.Drawing.Color.Red
        Me.btnResume.Location = New System.Drawing.Point(152, 168)
        Me.btnResume.Name = "btnResume"
        Me.btnResume.Size = New System.Drawing.Size(216, 23)
        Me.btnResume.TabIndex = 1
        Me.btnResume.Text = "Resume game"
        '
        'btnHighScore
        '
        Me.btnHighScore.ForeColor = System.Drawing.Color.Red
        Me.btnHighScore.Location = New System.Drawing.Point(152, 200)
        Me.btnHighScore.Name = "btnHighScore"
        Me.btnHighScore.Size = New System.Drawing.Size(216, 23)
        Me.btnHighScore.TabIndex = 2
        Me.btnHighScore.Text = "High Score"
        '
        'ucMainMenu
        '
        Me.Controls.Add(Me.btnHighScore)
        Me.Controls.Add(Me.btnResume)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "ucMainMenu"
        Me.Size = New System.Drawing.Size(536, 488)
        Me.ResumeLayout(False)

    End Sub

End Class
