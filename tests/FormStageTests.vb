''' <summary>
''' Plays FormStage from the outside through the My.Forms default instances. Each test sets a stage
''' and its questions, then presses Next, fills the answer boxes and presses Judge, and checks which
''' buttons are enabled after each step. Keypads and the end-of-stage dialog open modally, so their
''' actions are hooked to Shown before the click that opens them.
''' </summary>
Public Class FormStageTests
    Inherits FormTestBase

    <Fact>
    Public Sub AFreshStageWaitsForTheQuestionButton()
        Dim Fm As FormMain = My.Forms.FormMain
        Fm.Show()
        Fm.BtnStage1.PerformClick()
        Dim Fs As FormStage = My.Forms.FormStage
        Assert.True(Fs.BtnQuestion.Enabled)
        Assert.False(Fs.BtnNext.Enabled) : Assert.False(Fs.BtnJudge.Enabled)
    End Sub

    <Fact>
    Public Sub Stage1ProblemIsPlayedStepByStep()
        ' There are two questions, so finishing the first one does not end the stage.
        Dim Fs As FormStage = StartStage(1, "2/3×5/7", "1/2×3/5")
        Fs.BtnNext.PerformClick()
        Assert.True(Fs.BtnJudge.Enabled)

        '間違い：同じ手順をやり直す
        FillStep(Fs, "[5×2]/[3×7]")
        ' The right factors in the other order count as wrong, and the same step stays open for
        ' another try.
        Fs.BtnJudge.PerformClick()
        Assert.True(Fs.BtnJudge.Enabled) : Assert.False(Fs.BtnNext.Enabled)

        FillStep(Fs, "[2×5]/[3×7]")
        Fs.BtnJudge.PerformClick()
        Assert.True(Fs.BtnNext.Enabled) : Assert.False(Fs.BtnQuestion.Enabled)

        Fs.BtnNext.PerformClick()
        FillStep(Fs, "10/21")
        Fs.BtnJudge.PerformClick()
        '問題が終わり、次の問題を出せる
        Assert.True(Fs.BtnQuestion.Enabled)
        ' After the last step, the answer boxes are removed from the question area.
        Assert.Empty(Fs.PicQuestionArea.Controls.OfType(Of LabelEx)())
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub EndOfStageWritesResultsAndAsksToGoOn(Yes As Boolean)
        Dim Fm As FormMain = My.Forms.FormMain
        Fm.Show()
        ' Both settings are on, and Maru later checks that an image is on the question area by the
        ' time the dialog opens.
        Fm.Sound = True : Fm.Marutsuke = True
        ' Stage 1 starts at 2 tries, so the file must then show 3.
        Fm.ChallengeTimes(0) = 2
        Dim Fs As FormStage = StartStage(1, "2/3×5/7")
        Dim Msg As String = "", Maru As Image = Nothing
        WhenShown(My.Forms.FormTryOrNot,
                  Sub()
                      Msg = My.Forms.FormTryOrNot.LblMsg.Text : Maru = Fs.PicQuestionArea.Image
                      If Yes Then My.Forms.FormTryOrNot.BtnYes.PerformClick() Else My.Forms.FormTryOrNot.BtnNo.PerformClick()
                  End Sub)

        Fs.BtnNext.PerformClick()
        Fs.BtnJudge.PerformClick()       '空欄は間違い
        FillStep(Fs, "[2×5]/[3×7]") : Fs.BtnJudge.PerformClick()
        Fs.BtnNext.PerformClick()
        FillStep(Fs, "10/21") : Fs.BtnJudge.PerformClick()

        ' There are three judgements and two are right, which is 66.7 of 100; the expected 66
        ' shows that the fraction is dropped.
        Assert.StartsWith("終わりだよ。 66 点です。", Msg)
        Assert.NotNull(Maru)
        Assert.Equal("1,2,3", File.ReadAllLines(Path.Combine(PartsDir, "result.txt")).Last())
        ' All six stages are written, not only the one that was played.
        Assert.Equal({"1,3", "2,0", "3,0", "4,0", "5,0", "6,0"}, File.ReadAllLines(Path.Combine(PartsDir, "ChallengeTimes.txt")))
        If Yes Then
            Assert.True(Fs.IsDisposed)
            Assert.True(Fm.Visible)
            Assert.Equal("3 回", Fm.LblTimes1.Text)
        Else
            ' Answering No disposes the main form as well.
            Assert.True(Fm.IsDisposed)
        End If
    End Sub

    <Fact>
    Public Sub KeypadDigitsFillTheBoxesAndTheStepIsJudgedRight()
        Dim Fs As FormStage = StartStage(1, "2/3×5/7", "1/2×3/5")
        Fs.BtnNext.PerformClick()
        For Each Entry In {("NumeA", "2"), ("NumeB", "5"), ("DenoA", "3"), ("DenoB", "7")}
            Dim Pad As FormSoftwareKey = My.Forms.FormSoftwareKey
            WhenShown(Pad, Sub()
                               ' Pressing 9 and then Clear checks that Clear empties the input
                               ' before the real digits are typed.
                               Pad.Btn9.PerformClick() : Pad.BtnClear.PerformClick()
                               Type(Pad, Entry.Item2)
                           End Sub)
            ' A left click on a box opens FormSoftwareKey, and the Shown hook types into it.
            MouseClick(Box(Fs, Entry.Item1), MouseButtons.Left)
            Assert.Equal(Entry.Item2, Box(Fs, Entry.Item1).Text)
        Next
        Fs.BtnJudge.PerformClick()
        Assert.True(Fs.BtnNext.Enabled)
    End Sub

    ''' <summary>4/9×3/8 の1段目 [4×3]/[9×8] は、4 と 8、3 と 9 が約分できる。</summary>
    Private Function StartSecondRowOfCancellingProblem() As FormStage
        Dim Fs As FormStage = StartStage(2, "4/9×3/8")
        Fs.BtnNext.PerformClick()
        FillStep(Fs, "[4×3]/[9×8]") : Fs.BtnJudge.PerformClick()
        Fs.BtnNext.PerformClick()
        Return Fs
    End Function

    <Fact>
    Public Sub RightClickBringsBackThePreviousRowsNumber()
        Dim Fs As FormStage = StartSecondRowOfCancellingProblem()
        ' A right click copies the same box's value from the row above: NumeB held 3 in
        ' [4×3]/[9×8], and the other boxes stay empty.
        MouseClick(Box(Fs, "NumeB"), MouseButtons.Right)
        Assert.Equal("3", Box(Fs, "NumeB").Text)
        Assert.Equal("", Box(Fs, "DenoA").Text)
    End Sub

    <Fact>
    Public Sub FormSK2WritesTheCancelledNumberIntoTheBorderedLabel()
        Dim Fs As FormStage = StartSecondRowOfCancellingProblem()
        Dim Bordered As List(Of Label) = Fs.PicQuestionArea.Controls.OfType(Of Label)().
            Where(Function(l) l.BorderStyle = BorderStyle.FixedSingle AndAlso "CanBeReduced".Equals(l.Tag)).ToList()
        ' Only numbers of the row above that can cancel are bordered and tagged CanBeReduced; here
        ' all four are, since 4 pairs with 8 and 3 with 9.
        Assert.Equal({"DenoA", "DenoB", "NumeA", "NumeB"}, Bordered.Select(Function(l) l.Name).OrderBy(Function(n) n))

        Dim Eight As Label = Bordered.Single(Function(l) l.Name = "DenoB")
        Dim Pad As FormSK2 = My.Forms.FormSK2
        WhenShown(Pad, Sub() Type(Pad, "2"))
        MouseClick(Eight, MouseButtons.Left)
        Assert.Equal("2", Eight.Text)
        ' The 8 becomes 2 (8 cancelled with 4), and the answer box that is also named DenoB is
        ' left unchanged.
        Assert.Equal("", Box(Fs, "DenoB").Text)
    End Sub
End Class
