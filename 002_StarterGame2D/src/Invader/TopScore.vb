Option Strict Off
Option Explicit On
Namespace Invader
Partial Public Class TopScore

    Private Shared MyResult(10, 2) As String
    Public Event GoToMainMenu()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The table is shown inside the game's window, where a menu bar is not shown and would
        ' block the caption's close button, which then stands for Back.
        Me.TopLevel = False
        Me.Menu = Nothing
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing hides the table and hands back to the game's main menu, so it can be shown again.
    ''' </summary>
    Private Sub TopScore_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
        RaiseEvent GoToMainMenu()
    End Sub

    ''' <summary>
    ''' A finished player's score: if it places, it is saved under the player's name.
    ''' </summary>
    Public Sub SetScore(ByVal Name As String, ByVal Score As Integer)
        NewScore.Text = Score
        NewPos.Text = ""
        Valida_Score()
        If NewPos.Text <> "" Then
            TextBox1.Text = Name
            Button1_Click(Me, EventArgs.Empty)
        End If
        NewScore.Text = ""
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Inicializa as Labels
        Nome_1.Text = "" : Nome_2.Text = "" : Nome_3.Text = "" : Nome_4.Text = "" : Nome_5.Text = ""
        ' Rows with no data stay blank instead of showing the designer's placeholder text.
        Nome_6.Text = "" : Nome_7.Text = "" : Nome_8.Text = "" : Nome_9.Text = "" : Nome_10.Text = ""
        Score_1.Text = "" : Score_2.Text = "" : Score_3.Text = "" : Score_4.Text = "" : Score_5.Text = ""
        Score_6.Text = "" : Score_7.Text = "" : Score_8.Text = "" : Score_9.Text = "" : Score_10.Text = ""
        Valida_Score()

    End Sub

    Private Sub Valida_Score()

        Dim NewScorePlaced As Boolean = False
        Dim MyLine As String
        Dim MyWho As String
        Dim MyRank As Short
        Dim MyScore As Long
        Dim MyNum As Long = 0
        If System.IO.File.Exists(MyPath() & "Score.dat") = True Then

            'Verifica se a nova pontuação está no intervalo
            Dim Leitor As System.IO.StreamReader
            Leitor = System.IO.File.OpenText(MyPath() & "Score.dat")
            ' Lines are taken in file order and are expected to be sorted best first. Row 0 of
            ' MyResult is never used, so ranks 1 to 10 index it directly.
            While Leitor.Peek >= 0
                MyLine = Leitor.ReadLine()
                MyNum = MyNum + 1
                MyRank = retorna_substring(MyLine, ";", 1)
                MyWho = retorna_substring(MyLine, ";", 2)
                MyScore = Val(retorna_substring(MyLine, ";", 3))
                If NewScore.Text <> "" And Val(NewScore.Text) >= MyScore And NewScorePlaced = False Then
                    NewScorePlaced = True
                    ' Ties go above: the new score takes the first row whose stored score it
                    ' equals or beats. MyNum then steps past that row, so every later file entry
                    ' moves down one place.
                    MyResult(MyNum, 0) = MyNum
                    MyResult(MyNum, 1) = ""
                    MyResult(MyNum, 2) = NewScore.Text
                    ' The hidden NewPos box holds the row Button1_Click fills with the typed name.
                    NewPos.Text = MyNum
                    MyNum = MyNum + 1
                End If
                ' Once ten rows are filled the rest of the file is ignored. If the new score took
                ' a place, the old tenth entry drops out here.
                If MyNum > 10 Then Exit While
                MyResult(MyNum, 0) = MyNum
                MyResult(MyNum, 1) = MyWho
                ' The score is kept as written, so a blank row stays blank.
                MyResult(MyNum, 2) = retorna_substring(MyLine, ";", 3)
            End While
            Leitor.Close()
        End If
        ' The table is not full and the score beat no one, so it goes in the next free row. With
        ' no file, MyNum is 0 and the score becomes rank 1. With no new score the table is only
        ' shown.
        If NewScore.Text <> "" And MyNum < 10 And NewScorePlaced = False Then
            MyNum = MyNum + 1
            MyResult(MyNum, 0) = MyNum
            MyResult(MyNum, 1) = ""
            MyResult(MyNum, 2) = NewScore.Text
            NewPos.Text = MyNum
            NewScorePlaced = True
        End If
        Nome_1.Text = MyResult(1, 1) : Score_1.Text = MyResult(1, 2)
        Nome_2.Text = MyResult(2, 1) : Score_2.Text = MyResult(2, 2)
        Nome_3.Text = MyResult(3, 1) : Score_3.Text = MyResult(3, 2)
        Nome_4.Text = MyResult(4, 1) : Score_4.Text = MyResult(4, 2)
        Nome_5.Text = MyResult(5, 1) : Score_5.Text = MyResult(5, 2)
        Nome_6.Text = MyResult(6, 1) : Score_6.Text = MyResult(6, 2)
        Nome_7.Text = MyResult(7, 1) : Score_7.Text = MyResult(7, 2)
        Nome_8.Text = MyResult(8, 1) : Score_8.Text = MyResult(8, 2)
        Nome_9.Text = MyResult(9, 1) : Score_9.Text = MyResult(9, 2)
        Nome_10.Text = MyResult(10, 1) : Score_10.Text = MyResult(10, 2)

        'Verifica se há alguém interessado em introduzir os seus dados
        If NewScorePlaced = True Then
            ' This shows the name entry and the on-screen keyboard only when the score earned a
            ' row.
            Panel1.Visible = True
            InputPanel1.Enabled = True
        End If

    End Sub

    Private Sub Grava_Score()
        'Grava o ficheiro de Ranking
        If System.IO.File.Exists(MyPath() & "Score.dat") = True Then
            System.IO.File.Delete(MyPath() & "Score.dat")
        End If
        Dim fs1 As System.IO.FileStream
        Dim texto As String
        fs1 = System.IO.File.Create(MyPath() & "Score.dat")
        texto = "1;" & Nome_1.Text & ";" & Score_1.Text : AddText(fs1, texto)
        texto = "2;" & Nome_2.Text & ";" & Score_2.Text : AddText(fs1, texto)
        texto = "3;" & Nome_3.Text & ";" & Score_3.Text : AddText(fs1, texto)
        texto = "4;" & Nome_4.Text & ";" & Score_4.Text : AddText(fs1, texto)
        texto = "5;" & Nome_5.Text & ";" & Score_5.Text : AddText(fs1, texto)
        texto = "6;" & Nome_6.Text & ";" & Score_6.Text : AddText(fs1, texto)
        texto = "7;" & Nome_7.Text & ";" & Score_7.Text : AddText(fs1, texto)
        texto = "8;" & Nome_8.Text & ";" & Score_8.Text : AddText(fs1, texto)
        texto = "9;" & Nome_9.Text & ";" & Score_9.Text : AddText(fs1, texto)
        texto = "10;" & Nome_10.Text & ";" & Score_10.Text : AddText(fs1, texto)
        fs1.Close()

    End Sub

    Private Shared Function MyPath() As String
        Dim MyStr As String
        ' The folder of this assembly, so Score.dat sits beside the executable.
        MyStr = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        MyPath = MyStr & System.IO.Path.DirectorySeparatorChar
        Return MyPath
    End Function

    Private Shared Sub AddText(ByVal fs As System.IO.FileStream, ByVal value As String)
        ' Each record is "rank;name;score" ending in a bare CR, which ReadLine accepts as a line
        ' end. GetBytes adds no byte-order mark.
        Dim info As Byte() = New System.Text.UTF8Encoding(True).GetBytes(value & vbCr)
        fs.Write(info, 0, info.Length)
    End Sub

    Private Shared Function retorna_substring(ByVal MyLinha As String, ByVal mycaracter As String, ByVal MyPos As Long) As String
        'Conta o número de "mycaracter" na linha
        Dim MyLen As Long = Len(MyLinha)
        Dim i As Integer
        Dim MyNum As Integer
        Dim s As String
        For i = 1 To MyLen
            s = Mid(MyLinha, i, 1)
            If s = mycaracter Then MyNum = MyNum + 1
        Next
        'Adiciona 1 devido à posição seguinte ao último mycaracter
        MyNum = MyNum + 1
        Dim MyReturn As String
        ' With no separator in the line, the whole line is returned whatever MyPos asks for. A
        ' MyPos past the last field returns "".
        If MyNum = 1 Then
            MyReturn = MyLinha
        Else
            If MyPos > MyNum Then
                MyReturn = ""
            Else
                If MyPos = 1 Then
                    Dim p As Integer
                    p = InStr(1, MyLinha, mycaracter) 'exige base 1;
                    MyReturn = Mid(MyLinha, 1, p - 1)
                    Return MyReturn
                End If
                'Extrai a substring
                Dim k As Integer
                Dim h As Integer
                Dim P2 As Integer
                Dim init As Integer = 0
                ' Example: "2;Ana;300" with MyPos 3. Pass one finds the text between the 1st and
                ' 2nd ';' ("Ana"). Pass two finds the text after the 2nd ';' ("300").
                For k = 1 To MyPos - 1
                    P2 = InStr(init + 1, MyLinha, mycaracter) 'exige base 1
                    h = InStr(P2 + 1, MyLinha, mycaracter) 'exige base 1;
                    ' InStr returns 0 when no separator follows, so the field runs to the end of
                    ' the line.
                    If h < P2 Then
                        MyReturn = Mid(MyLinha, P2 + 1, Len(MyLinha) - P2)
                    Else
                        MyReturn = Mid(MyLinha, P2 + 1, h - 1 - P2)
                    End If
                    init = P2
                Next
            End If
        End If
        Return MyReturn
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'Actualiza o score para a forma
        ' A ";" would split the saved line, so it is written as ",".
        MyResult(NewPos.Text, 1) = Replace(TextBox1.Text, ";", ",")
        Nome_1.Text = MyResult(1, 1) : Score_1.Text = MyResult(1, 2)
        Nome_2.Text = MyResult(2, 1) : Score_2.Text = MyResult(2, 2)
        Nome_3.Text = MyResult(3, 1) : Score_3.Text = MyResult(3, 2)
        Nome_4.Text = MyResult(4, 1) : Score_4.Text = MyResult(4, 2)
        Nome_5.Text = MyResult(5, 1) : Score_5.Text = MyResult(5, 2)
        Nome_6.Text = MyResult(6, 1) : Score_6.Text = MyResult(6, 2)
        Nome_7.Text = MyResult(7, 1) : Score_7.Text = MyResult(7, 2)
        Nome_8.Text = MyResult(8, 1) : Score_8.Text = MyResult(8, 2)
        Nome_9.Text = MyResult(9, 1) : Score_9.Text = MyResult(9, 2)
        Nome_10.Text = MyResult(10, 1) : Score_10.Text = MyResult(10, 2)

        'Actualiza o score para o ficheiro
        Grava_Score()

        'Não mostra no panel1
        Panel1.Visible = False
        InputPanel1.Enabled = False


    End Sub
End Class
End Namespace
