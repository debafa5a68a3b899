''' <summary>
''' Drives FormMain through its default instance. Clicking the stage 3 button must leave five
''' single-digit "n×a/b" questions, hide the main form and show FormStage, titled with the stage
''' name and question count. Closing FormStage must show FormMain again.
''' </summary>
Public Class FormMainTests
    Inherits FormTestBase

    <Fact>
    Public Sub ChoosingAStageFillsQuestionAndOpensFormStage()
        Dim Fm As FormMain = My.Forms.FormMain
        Fm.Show()
        Fm.BtnStage3.PerformClick()

        Assert.Equal(3, Fm.NowStage)
        Assert.Equal(5, Fm.Question.Count)
        Assert.All(Fm.Question, Sub(q) Assert.Matches("^\d×\d/\d$", q))
        Assert.False(Fm.Visible)
        Assert.True(My.Forms.FormStage.Visible)
        Assert.Equal("整数×分数［5 問］", My.Forms.FormStage.Text)

        'FormStage を閉じるとメイン画面に戻る
        My.Forms.FormStage.Close()
        Assert.True(Fm.Visible)
    End Sub

    <Fact>
    Public Sub ChallengeTimesAreReadFromTheFileAtLoad()
        ' The file is written before Show, because the Load handler reads it only once.
        File.WriteAllLines(Path.Combine(PartsDir, "ChallengeTimes.txt"), {"1,2", "2,0", "3,0", "4,0", "5,0", "6,11"},
                           System.Text.Encoding.GetEncoding("shift_jis"))
        Dim Fm As FormMain = My.Forms.FormMain
        Fm.Show()
        Assert.Equal({2, 0, 0, 0, 0, 11}, Fm.ChallengeTimes)
        Assert.Equal("11 回", Fm.LblTimes6.Text)
    End Sub
End Class
