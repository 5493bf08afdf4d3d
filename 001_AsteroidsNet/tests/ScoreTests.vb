''' <summary>
''' The high-score table as frmGame hands it a finished player's name and score.
''' </summary>
Public Class ScoreTests
    Implements IDisposable

    ''' <summary>
    ''' This is the same Score.dat that TopScore reads beside the assembly.
    ''' </summary>
    Private ReadOnly ScoreFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Invader.TopScore).Assembly.Location), "Score.dat")

    ''' <summary>
    ''' xUnit disposes each test's instance, so every test leaves without a score file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(ScoreFile)
    End Sub

    ''' <summary>Ten rows as the table writes them, the free ones empty.</summary>
    Private Sub Keep(ByVal ParamArray Scores() As Integer)
        ' For example, Keep(500) writes "1;P1;500" and then rows "2;;" through "10;;", each ending
        ' with a carriage return.
        IO.File.WriteAllText(ScoreFile, String.Concat(Enumerable.Range(1, 10).Select(Function(Row) Row & If(Row <= Scores.Length, ";P" & Row & ";" & Scores(Row - 1), ";;") & vbCr)))
    End Sub

    Private Function Rows() As String()
        ' Splitting on carriage returns and dropping empty entries gives one string per row.
        Return IO.File.ReadAllText(ScoreFile).Split(New Char() {CChar(vbCr)}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub APlacingScoreGoesInAtItsRankAboveATieAndIsShownAfterARestart()
        Keep(500, 300, 100)
        Using Table As New Invader.TopScore()
            Table.SetScore("Ada", 300)
        End Using
        ' A score of 300 ties with P2 and goes in above it, so P2 and P3 each move down one rank.
        Assert.Equal({"1;P1;500", "2;Ada;300", "3;P2;300", "4;P3;100"}, Rows().Take(4))
        Assert.Equal(10, Rows().Length)
        Using Form As New frmGame()
            Form.Show()
            DirectCast(Form.Controls.OfType(Of ucMainMenu)().Single().Controls("btnHighScore"), Button).PerformClick()
            ' A new window reads the file, and its table lists Ada.
            Assert.Contains(Form.Controls.OfType(Of Invader.TopScore)().Single().Controls.OfType(Of Label)(), Function(Row) Row.Text = "Ada")
        End Using
    End Sub

    <Fact>
    Public Sub AFullTableDropsItsTenthAndAScoreThatDoesNotPlaceLeavesTheFile()
        Keep(1000, 900, 800, 700, 600, 500, 400, 300, 200, 100)
        Using Table As New Invader.TopScore()
            Table.SetScore("Bo", 550)
        End Using
        ' A score of 550 takes rank 6, between 600 and 500, and the last score, 100, drops off, so
        ' rank 10 becomes P9 with 200.
        Assert.Equal("6;Bo;550", Rows()(5))
        Assert.Equal("10;P9;200", Rows()(9))
        Assert.Equal(10, Rows().Length)

        Dim Before As String = IO.File.ReadAllText(ScoreFile)
        Using Table As New Invader.TopScore()
            Table.SetScore("Cy", 150)
        End Using
        ' A score of 150 is below the lowest kept score of 200, so the file stays unchanged.
        Assert.Equal(Before, IO.File.ReadAllText(ScoreFile))
    End Sub
End Class
