Partial Class ucSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.btnStart = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btn5 = New System.Windows.Forms.Button
        Me.btn4 = New System.Windows.Forms.Button
        Me.btn3 = New System.Windows.Forms.Button
        Me.btn2 = New System.Windows.Forms.Button
        Me.btn1 = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnColor1 = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtName1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btn10 = New System.Windows.Forms.Button
        Me.btn9 = New System.Windows.Forms.Button
        Me.btn8 = New System.Windows.Forms.Button
        Me.btn7 = New System.Windows.Forms.Button
        Me.btn6 = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.btnColor2 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtName2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btn15 = New System.Windows.Forms.Button
        Me.btn14 = New System.Windows.Forms.Button
        Me.btn13 = New System.Windows.Forms.Button
        Me.btn12 = New System.Windows.Forms.Button
        Me.btn11 = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.btnColor3 = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtName3 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btn20 = New System.Windows.Forms.Button
        Me.btn19 = New System.Windows.Forms.Button
        Me.btn18 = New System.Windows.Forms.Button
        Me.btn17 = New System.Windows.Forms.Button
        Me.btn16 = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.btnColor4 = New System.Windows.Forms.Button
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtName4 = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(151, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number of players"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.ForeColor = System.Drawing.Color.Red
        Me.NumericUpDown1.Location = New System.Drawing.Point(304, 8)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(41, 21)
        Me.NumericUpDown1.TabIndex = 1
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(208, 456)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(120, 23)
        Me.btnStart.TabIndex = 3
        Me.btnStart.Text = "To main menu"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn5)
        Me.GroupBox1.Controls.Add(Me.btn4)
        Me.GroupBox1.Controls.Add(Me.btn3)
        Me.GroupBox1.Controls.Add(Me.btn2)
        Me.GroupBox1.Controls.Add(Me.btn1)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.btnColor1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtName1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 200)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Player 1"
        '
        'btn5
        '
        Me.btn5.Location = New System.Drawing.Point(88, 160)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(160, 23)
        Me.btn5.TabIndex = 13
        Me.btn5.Tag = "32"
        Me.btn5.Text = "Space"
        '
        'btn4
        '
        Me.btn4.Location = New System.Drawing.Point(88, 136)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(160, 23)
        Me.btn4.TabIndex = 12
        Me.btn4.Tag = "39"
        Me.btn4.Text = "Right"
        '
        'btn3
        '
        Me.btn3.Location = New System.Drawing.Point(88, 112)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(160, 23)
        Me.btn3.TabIndex = 11
        Me.btn3.Tag = "37"
        Me.btn3.Text = "Left"
        '
        'btn2
        '
        Me.btn2.Location = New System.Drawing.Point(88, 88)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(160, 23)
        Me.btn2.TabIndex = 10
        Me.btn2.Tag = "40"
        Me.btn2.Text = "Down"
        '
        'btn1
        '
        Me.btn1.ForeColor = System.Drawing.Color.Red
        Me.btn1.Location = New System.Drawing.Point(88, 64)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(160, 23)
        Me.btn1.TabIndex = 9
        Me.btn1.Tag = "38"
        Me.btn1.Text = "Up"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 168)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Fire"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 144)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "Right"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 120)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Left"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 96)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Reverse"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Forward"
        '
        'btnColor1
        '
        Me.btnColor1.BackColor = System.Drawing.Color.LightSalmon
        Me.btnColor1.ForeColor = System.Drawing.Color.Black
        Me.btnColor1.Location = New System.Drawing.Point(88, 40)
        Me.btnColor1.Name = "btnColor1"
        Me.btnColor1.Size = New System.Drawing.Size(160, 23)
        Me.btnColor1.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Color"
        '
        'txtName1
        '
        Me.txtName1.ForeColor = System.Drawing.Color.Red
        Me.txtName1.Location = New System.Drawing.Point(88, 16)
        Me.txtName1.Name = "txtName1"
        Me.txtName1.Size = New System.Drawing.Size(160, 21)
        Me.txtName1.TabIndex = 0
        Me.txtName1.Text = "Player 1"
        Me.txtName1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Name"
        '
        'ColorDialog1
        '
        Me.ColorDialog1.SolidColorOnly = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btn10)
        Me.GroupBox2.Controls.Add(Me.btn9)
        Me.GroupBox2.Controls.Add(Me.btn8)
        Me.GroupBox2.Controls.Add(Me.btn7)
        Me.GroupBox2.Controls.Add(Me.btn6)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.btnColor2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtName2)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(272, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(256, 200)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Player 2"
        '
        'btn10
        '
        Me.btn10.Location = New System.Drawing.Point(88, 160)
        Me.btn10.Name = "btn10"
        Me.btn10.Size = New System.Drawing.Size(160, 23)
        Me.btn10.TabIndex = 23
        Me.btn10.Tag = "81"
        Me.btn10.Text = "Q"
        '
        'btn9
        '
        Me.btn9.Location = New System.Drawing.Point(88, 136)
        Me.btn9.Name = "btn9"
        Me.btn9.Size = New System.Drawing.Size(160, 23)
        Me.btn9.TabIndex = 22
        Me.btn9.Tag = "68"
        Me.btn9.Text = "D"
        '
        'btn8
        '
        Me.btn8.Location = New System.Drawing.Point(88, 112)
        Me.btn8.Name = "btn8"
        Me.btn8.Size = New System.Drawing.Size(160, 23)
        Me.btn8.TabIndex = 21
        Me.btn8.Tag = "65"
        Me.btn8.Text = "A"
        '
        'btn7
        '
        Me.btn7.Location = New System.Drawing.Point(88, 88)
        Me.btn7.Name = "btn7"
        Me.btn7.Size = New System.Drawing.Size(160, 23)
        Me.btn7.TabIndex = 20
        Me.btn7.Tag = "83"
        Me.btn7.Text = "S"
        '
        'btn6
        '
        Me.btn6.Location = New System.Drawing.Point(88, 64)
        Me.btn6.Name = "btn6"
        Me.btn6.Size = New System.Drawing.Size(160, 23)
        Me.btn6.TabIndex = 19
        Me.btn6.Tag = "87"
        Me.btn6.Text = "W"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 168)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "Fire"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 144)
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 17
        Me.Label14.Text = "Right"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 120)
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 16
        Me.Label15.Text = "Left"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 96)
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "Reverse"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 72)
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "Forward"
        '
        'btnColor2
        '
        Me.btnColor2.BackColor = System.Drawing.Color.LightCyan
        Me.btnColor2.ForeColor = System.Drawing.Color.Black
        Me.btnColor2.Location = New System.Drawing.Point(88, 40)
        Me.btnColor2.Name = "btnColor2"
        Me.btnColor2.Size = New System.Drawing.Size(160, 23)
        Me.btnColor2.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Color"
        '
        'txtName2
        '
        Me.txtName2.ForeColor = System.Drawing.Color.Red
        Me.txtName2.Location = New System.Drawing.Point(88, 16)
        Me.txtName2.Name = "txtName2"
        Me.txtName2.Size = New System.Drawing.Size(160, 21)
        Me.txtName2.TabIndex = 0
        Me.txtName2.Text = "Player 2"
        Me.txtName2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Name"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btn15)
        Me.GroupBox3.Controls.Add(Me.btn14)
        Me.GroupBox3.Controls.Add(Me.btn13)
        Me.GroupBox3.Controls.Add(Me.btn12)
        Me.GroupBox3.Controls.Add(Me.btn11)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.btnColor3)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.txtName3)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 248)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(256, 200)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Player 3"
        '
        'btn15
        '
        Me.btn15.Location = New System.Drawing.Point(88, 160)
        Me.btn15.Name = "btn15"
        Me.btn15.Size = New System.Drawing.Size(160, 23)
        Me.btn15.TabIndex = 23
        Me.btn15.Tag = "82"
        Me.btn15.Text = "R"
        '
        'btn14
        '
        Me.btn14.Location = New System.Drawing.Point(88, 136)
        Me.btn14.Name = "btn14"
        Me.btn14.Size = New System.Drawing.Size(160, 23)
        Me.btn14.TabIndex = 22
        Me.btn14.Tag = "72"
        Me.btn14.Text = "H"
        '
        'btn13
        '
        Me.btn13.Location = New System.Drawing.Point(88, 112)
        Me.btn13.Name = "btn13"
        Me.btn13.Size = New System.Drawing.Size(160, 23)
        Me.btn13.TabIndex = 21
        Me.btn13.Tag = "70"
        Me.btn13.Text = "F"
        '
        'btn12
        '
        Me.btn12.Location = New System.Drawing.Point(88, 88)
        Me.btn12.Name = "btn12"
        Me.btn12.Size = New System.Drawing.Size(160, 23)
        Me.btn12.TabIndex = 20
        Me.btn12.Tag = "71"
        Me.btn12.Text = "G"
        '
        'btn11
        '
        Me.btn11.Location = New System.Drawing.Point(88, 64)
        Me.btn11.Name = "btn11"
        Me.btn11.Size = New System.Drawing.Size(160, 23)
        Me.btn11.TabIndex = 19
        Me.btn11.Tag = "84"
        Me.btn11.Text = "T"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 160)
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 18
        Me.Label18.Text = "Fire"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 136)
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Right"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 112)
        Me.Label20.Name = "Label20"
        Me.Label20.TabIndex = 16
        Me.Label20.Text = "Left"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 88)
        Me.Label21.Name = "Label21"
        Me.Label21.TabIndex = 15
        Me.Label21.Text = "Reverse"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 64)
        Me.Label22.Name = "Label22"
        Me.Label22.TabIndex = 14
        Me.Label22.Text = "Forward"
        '
        'btnColor3
        '
        Me.btnColor3.BackColor = System.Drawing.Color.Pink
        Me.btnColor3.ForeColor = System.Drawing.Color.Black
        Me.btnColor3.Location = New System.Drawing.Point(88, 40)
        Me.btnColor3.Name = "btnColor3"
        Me.btnColor3.Size = New System.Drawing.Size(160, 23)
        Me.btnColor3.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Color"
        '
        'txtName3
        '
        Me.txtName3.ForeColor = System.Drawing.Color.Red
        Me.txtName3.Location = New System.Drawing.Point(88, 16)
        Me.txtName3.Name = "txtName3"
        Me.txtName3.Size = New System.Drawing.Size(160, 21)
        Me.txtName3.TabIndex = 0
        Me.txtName3.Text = "Player 3"
        Me.txtName3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Name"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btn20)
        Me.GroupBox4.Controls.Add(Me.btn19)
        Me.GroupBox4.Controls.Add(Me.btn18)
        Me.GroupBox4.Controls.Add(Me.btn17)
        Me.GroupBox4.Controls.Add(Me.btn16)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.Label27)
        Me.GroupBox4.Controls.Add(Me.btnColor4)
        Me.GroupBox4.Controls.Add(Me.Label28)
        Me.GroupBox4.Controls.Add(Me.txtName4)
        Me.GroupBox4.Controls.Add(Me.Label29)
        Me.GroupBox4.Location = New System.Drawing.Point(272, 248)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(256, 200)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Player 4"
        '
        'btn20
        '
        Me.btn20.Location = New System.Drawing.Point(88, 160)
        Me.btn20.Name = "btn20"
        Me.btn20.Size = New System.Drawing.Size(160, 23)
        Me.btn20.TabIndex = 28
        Me.btn20.Tag = "85"
        Me.btn20.Text = "U"
        '
        'btn19
        '
        Me.btn19.Location = New System.Drawing.Point(88, 136)
        Me.btn19.Name = "btn19"
        Me.btn19.Size = New System.Drawing.Size(160, 23)
        Me.btn19.TabIndex = 27
        Me.btn19.Tag = "76"
        Me.btn19.Text = "L"
        '
        'btn18
        '
        Me.btn18.Location = New System.Drawing.Point(88, 112)
        Me.btn18.Name = "btn18"
        Me.btn18.Size = New System.Drawing.Size(160, 23)
        Me.btn18.TabIndex = 26
        Me.btn18.Tag = "74"
        Me.btn18.Text = "J"
        '
        'btn17
        '
        Me.btn17.Location = New System.Drawing.Point(88, 88)
        Me.btn17.Name = "btn17"
        Me.btn17.Size = New System.Drawing.Size(160, 23)
        Me.btn17.TabIndex = 25
        Me.btn17.Tag = "75"
        Me.btn17.Text = "K"
        '
        'btn16
        '
        Me.btn16.Location = New System.Drawing.Point(88, 64)
        Me.btn16.Name = "btn16"
        Me.btn16.Size = New System.Drawing.Size(160, 23)
        Me.btn16.TabIndex = 24
        Me.btn16.Tag = "73"
        Me.btn16.Text = "I"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(8, 160)
        Me.Label23.Name = "Label23"
        Me.Label23.TabIndex = 18
        Me.Label23.Text = "Fire"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(8, 136)
        Me.Label24.Name = "Label24"
        Me.Label24.TabIndex = 17
        Me.Label24.Text = "Right"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 112)
        Me.Label25.Name = "Label25"
        Me.Label25.TabIndex = 16
        Me.Label25.Text = "Left"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(8, 88)
        Me.Label26.Name = "Label26"
        Me.Label26.TabIndex = 15
        Me.Label26.Text = "Reverse"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(8, 64)
        Me.Label27.Name = "Label27"
        Me.Label27.TabIndex = 14
        Me.Label27.Text = "Forward"
        '
        'btnColor4
        '
        Me.btnColor4.BackColor = System.Drawing.Color.PeachPuff
        Me.btnColor4.ForeColor = System.Drawing.Color.Black
        Me.btnColor4.Location = New System.Drawing.Point(88, 40)
        Me.btnColor4.Name = "btnColor4"
        Me.btnColor4.Size = New System.Drawing.Size(160, 23)
        Me.btnColor4.TabIndex = 3
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(8, 40)
        Me.Label28.Name = "Label28"
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "Color"
        '
        'txtName4
        '
        Me.txtName4.ForeColor = System.Drawing.Color.Red
        Me.txtName4.Location = New System.Drawing.Point(88, 16)
        Me.txtName4.Name = "txtName4"
        Me.txtName4.Size = New System.Drawing.Size(160, 21)
        Me.txtName4.TabIndex = 0
        Me.txtName4.Text = "Player 4"
        Me.txtName4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(8, 16)
        Me.Label29.Name = "Label29"
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "Name"
        '
        'ucSettings
        '
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Red
        Me.Name = "ucSettings"
        Me.Size = New System.Drawing.Size(536, 488)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents btnColor1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents btnColor2 As System.Windows.Forms.Button
    Friend WithEvents btnColor3 As System.Windows.Forms.Button
    Friend WithEvents btnColor4 As System.Windows.Forms.Button
    Friend WithEvents btn5 As System.Windows.Forms.Button
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents btn3 As System.Windows.Forms.Button
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents btn10 As System.Windows.Forms.Button
    Friend WithEvents btn9 As System.Windows.Forms.Button
    Friend WithEvents btn8 As System.Windows.Forms.Button
    Friend WithEvents btn7 As System.Windows.Forms.Button
    Friend WithEvents btn6 As System.Windows.Forms.Button
    Friend WithEvents btn15 As System.Windows.Forms.Button
    Friend WithEvents btn14 As System.Windows.Forms.Button
    Friend WithEvents btn13 As System.Windows.Forms.Button
    Friend WithEvents btn12 As System.Windows.Forms.Button
    Friend WithEvents btn11 As System.Windows.Forms.Button
    Friend WithEvents btn20 As System.Windows.Forms.Button
    Friend WithEvents btn19 As System.Windows.Forms.Button
    Friend WithEvents btn18 As System.Windows.Forms.Button
    Friend WithEvents btn17 As System.Windows.Forms.Button
    Friend WithEvents btn16 As System.Windows.Forms.Button
    Public WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents txtName1 As System.Windows.Forms.TextBox
    Friend WithEvents txtName2 As System.Windows.Forms.TextBox
    Friend WithEvents txtName3 As System.Windows.Forms.TextBox
    Friend WithEvents txtName4 As System.Windows.Forms.TextBox
End Class
