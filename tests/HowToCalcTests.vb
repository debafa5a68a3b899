''' <summary>
''' For one problem of each stage, HowToCalc must give exactly the listed step answers, separated by
''' "|", with one hint per step. A step's answer may hold "Or" between alternatives.
''' </summary>
Public Class HowToCalcTests

    ''' <summary>各ステージの問題1つについて、手順ごとの答えとヒントの数。</summary>
    <Theory>
    <InlineData(1, "2/3×5/7", "[2×5]/[3×7]|10/21")>
    <InlineData(2, "4/9×3/8", "[4×3]/[9×8]|[1×1]/[3×2]|1/6")>
    <InlineData(2, "8/3×3/4", "[8×3]/[3×4]|[2×1]/[1×1]|2/1|2")>
    <InlineData(3, "2×3/4", "[2×3]/[4]|[1×3]/[2]|3/2")>
    <InlineData(4, "5/6×2", "[5×2]/[6]|[5×1]/[3]|5/3")>
    <InlineData(5, "1&1/2×2/3", "3/2×2/3|[3×2]/[2×3]|[1×1]/[1×1]|1/1|1")>
    <InlineData(6, "2/3×1/4×1/2", "[2×1×1]/[3×4×2]|[1×1×1]/[3×2×2]Or[1×1×1]/[3×4×1]|1/12")>
    <InlineData(6, "1&2/3×1&1/4×1/7", "5/3×5/4×1/7|[5×5×1]/[3×4×7]|25/84")>
    Public Sub StepsOfOneProblemPerStage(Stage As Integer, Question As String, Steps As String)
        Try
            ' The stage must be set before construction, because HowToCalc reads it from
            ' FormMain's default instance.
            My.Forms.FormMain.NowStage = Stage
            Dim Calc As New HowToCalc(Question)
            Assert.Equal(Steps.Split("|"c), Calc.ResultRightAnswer())
            Assert.Equal(Calc.ResultRightAnswer().Count, Calc.ResultAdvice().Count)
        Finally
            My.Forms.FormMain.Dispose()
        End Try
    End Sub
End Class
