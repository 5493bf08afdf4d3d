' Lets players set four names, four colors and twenty key bindings, and stores them with the VB
' GetSetting and SaveSetting functions under application "InvaderNet", section "Settings". The
' constructor fills the controls from stored values right after the designer builds them. The
' start button saves the controls back and then raises GoToMainMenu so the host can switch
' screens. Each key binding lives in its button's Tag as a numeric Keys code, with the key's name
' shown as the button text.
Option Strict On

Public Class ucSettings
    ''' <summary>
    ''' Raised only after WriteToRegistry has run, so a handler reading the settings sees the new
    ''' values.
    ''' </summary>
    Public Event GoToMainMenu()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must follow InitializeComponent, because it writes into the text boxes and buttons that
        ' InitializeComponent creates.
        ReadFromRegistry()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' One handler serves all four color buttons, and sender tells which one was clicked. The
    ''' button's BackColor is the value WriteToRegistry saves, and cancelling the dialog leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub btnColor1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColor1.Click, btnColor2.Click, btnColor3.Click, btnColor4.Click
        ' ColorDialog1 is shared and is not preset from the clicked button, so it opens on
        ' whatever color was last picked in it.
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            CType(sender, Button).BackColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub btnKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn5.Click, btn6.Click, btn7.Click, _
    btn8.Click, btn9.Click, btn10.Click, btn11.Click, btn12.Click, btn13.Click, btn14.Click, _
    btn15.Click, btn16.Click, btn17.Click, btn18.Click, btn19.Click, btn20.Click

        ' The chooser's DialogResult is read as an integer key code, so KeyChooser must close with
        ' its result set to the chosen Keys value. For example, a result of 65 shows "A" on the
        ' button and stores 65 in its Tag.
        Dim kc As New KeyChooser
        Dim keycode As Integer = kc.ShowDialog
        ' ShowDialog does not dispose a modal form, so it is disposed here once its result has
        ' been read.
        kc.Dispose()
        CType(sender, Button).Text = CType(keycode, Keys).ToString
        ' Here Tag holds an Integer, but after loading it holds a String. Both produce the same
        ' digits when WriteToRegistry calls ToString.
        CType(sender, Button).Tag = keycode

    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        WriteToRegistry()
        RaiseEvent GoToMainMenu()
    End Sub

    ''' <summary>
    ''' Loads every setting, or nothing if the settings were never saved.
    ''' </summary>
    Private Sub ReadFromRegistry()
        Try
            ' "-zxc" is only a default meaning "not present". If Name1 was never saved, all
            ' controls keep their designer defaults. Only Name1 is checked because WriteToRegistry
            ' always writes the whole set together.
            If GetSetting("InvaderNet", "Settings", "Name1", "-zxc") <> "-zxc" Then
                txtName1.Text = GetSetting("InvaderNet", "Settings", "Name1", "")
                txtName2.Text = GetSetting("InvaderNet", "Settings", "Name2", "")
                txtName3.Text = GetSetting("InvaderNet", "Settings", "Name3", "")
                txtName4.Text = GetSetting("InvaderNet", "Settings", "Name4", "")
                ' Colors are stored as WriteToRegistry wrote them: a known color by its name, any
                ' other as #RRGGBB.
                btnColor1.BackColor = ColorTranslator.FromHtml(GetSetting("InvaderNet", "Settings", "Color1", ""))
                btnColor2.BackColor = ColorTranslator.FromHtml(GetSetting("InvaderNet", "Settings", "Color2", ""))
                btnColor3.BackColor = ColorTranslator.FromHtml(GetSetting("InvaderNet", "Settings", "Color3", ""))
                btnColor4.BackColor = ColorTranslator.FromHtml(GetSetting("InvaderNet", "Settings", "Color4", ""))
                ' The stored value is a decimal key code. CInt parses it and the Keys cast gives
                ' the display name, so "32" shows "Space". The Tag keeps the raw string.
                btn1.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b1", "")), Keys).ToString
                btn1.Tag = GetSetting("InvaderNet", "Settings", "b1", "")
                btn2.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b2", "")), Keys).ToString
                btn2.Tag = GetSetting("InvaderNet", "Settings", "b2", "")
                btn3.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b3", "")), Keys).ToString
                btn3.Tag = GetSetting("InvaderNet", "Settings", "b3", "")
                btn4.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b4", "")), Keys).ToString
                btn4.Tag = GetSetting("InvaderNet", "Settings", "b4", "")
                btn5.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b5", "")), Keys).ToString
                btn5.Tag = GetSetting("InvaderNet", "Settings", "b5", "")
                btn6.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b6", "")), Keys).ToString
                btn6.Tag = GetSetting("InvaderNet", "Settings", "b6", "")
                btn7.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b7", "")), Keys).ToString
                btn7.Tag = GetSetting("InvaderNet", "Settings", "b7", "")
                btn8.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b8", "")), Keys).ToString
                btn8.Tag = GetSetting("InvaderNet", "Settings", "b8", "")
                btn9.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b9", "")), Keys).ToString
                btn9.Tag = GetSetting("InvaderNet", "Settings", "b9", "")
                btn10.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b10", "")), Keys).ToString
                btn10.Tag = GetSetting("InvaderNet", "Settings", "b10", "")
                btn11.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b11", "")), Keys).ToString
                btn11.Tag = GetSetting("InvaderNet", "Settings", "b11", "")
                btn12.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b12", "")), Keys).ToString
                btn12.Tag = GetSetting("InvaderNet", "Settings", "b12", "")
                btn13.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b13", "")), Keys).ToString
                btn13.Tag = GetSetting("InvaderNet", "Settings", "b13", "")
                btn14.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b14", "")), Keys).ToString
                btn14.Tag = GetSetting("InvaderNet", "Settings", "b14", "")
                btn15.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b15", "")), Keys).ToString
                btn15.Tag = GetSetting("InvaderNet", "Settings", "b15", "")
                btn16.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b16", "")), Keys).ToString
                btn16.Tag = GetSetting("InvaderNet", "Settings", "b16", "")
                btn17.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b17", "")), Keys).ToString
                btn17.Tag = GetSetting("InvaderNet", "Settings", "b17", "")
                btn18.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b18", "")), Keys).ToString
                btn18.Tag = GetSetting("InvaderNet", "Settings", "b18", "")
                btn19.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b19", "")), Keys).ToString
                btn19.Tag = GetSetting("InvaderNet", "Settings", "b19", "")
                btn20.Text = CType(CInt(GetSetting("InvaderNet", "Settings", "b20", "")), Keys).ToString
                btn20.Tag = GetSetting("InvaderNet", "Settings", "b20", "")
            End If
        Catch ex As Exception
            ' Any failure, such as a non-numeric key code or a color FromHtml cannot parse, stops
            ' loading at that point. Controls filled before it keep their loaded values, and later
            ' ones keep their defaults.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every setting each time, whether or not it changed. Each key button's Tag must hold a
    ''' value by now, set either by ReadFromRegistry or by btnKey_Click.
    ''' </summary>
    Private Sub WriteToRegistry()
        Try
            SaveSetting("InvaderNet", "Settings", "Name1", txtName1.Text)
            SaveSetting("InvaderNet", "Settings", "Name2", txtName2.Text)
            SaveSetting("InvaderNet", "Settings", "Name3", txtName3.Text)
            SaveSetting("InvaderNet", "Settings", "Name4", txtName4.Text)
            ' Colors go through ColorTranslator.ToHtml so that ReadFromRegistry can turn them back
            ' with FromHtml.
            SaveSetting("InvaderNet", "Settings", "Color1", ColorTranslator.ToHtml(btnColor1.BackColor))
            SaveSetting("InvaderNet", "Settings", "Color2", ColorTranslator.ToHtml(btnColor2.BackColor))
            SaveSetting("InvaderNet", "Settings", "Color3", ColorTranslator.ToHtml(btnColor3.BackColor))
            SaveSetting("InvaderNet", "Settings", "Color4", ColorTranslator.ToHtml(btnColor4.BackColor))
            ' Tag.ToString writes the key code as decimal digits, which ReadFromRegistry parses
            ' back with CInt.
            SaveSetting("InvaderNet", "Settings", "b1", btn1.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b2", btn2.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b3", btn3.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b4", btn4.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b5", btn5.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b6", btn6.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b7", btn7.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b8", btn8.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b9", btn9.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b10", btn10.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b11", btn11.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b12", btn12.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b13", btn13.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b14", btn14.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b15", btn15.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b16", btn16.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b17", btn17.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b18", btn18.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b19", btn19.Tag.ToString)
            SaveSetting("InvaderNet", "Settings", "b20", btn20.Tag.ToString)
        Catch ex As Exception
            ' If a write fails part way, the earlier keys hold the new values and the later keys
            ' keep those from the previous save. The error is caught here, so btnStart_Click still
            ' raises GoToMainMenu.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loading from the registry happens in the constructor, not in this handler.
    ''' </summary>
    Private Sub ucSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
