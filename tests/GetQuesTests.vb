''' <summary>
''' Checks the random question makers by their output: shapes, number ranges, distinct questions
''' and, for stages 3 to 5, the rules on cancelling and size. Randomness is covered by repeating
''' stages 3 and 4 twenty times and by forcing sixty different clock strings for stage 5.
''' </summary>
Public Class GetQuesTests

    Private Function GCD(A As Integer, B As Integer) As Integer
        ' This is Euclid's algorithm: GCD(8, 12) goes (12, 8), (8, 4), (4, 0) and gives 4.
        Return If(B = 0, A, GCD(B, A Mod B))
    End Function

    ''' <summary>
    ''' 3・4 段階：n は 2～9、a/b は既約の真分数で b は 2～9、積は整数にならない。
    ''' 約分できる問題（n と b）とできない問題の両方がある。
    ''' </summary>
    <Theory>
    <InlineData(3, "^(?<n>\d)×(?<a>\d)/(?<b>\d)$")>
    <InlineData(4, "^(?<a>\d)/(?<b>\d)×(?<n>\d)$")>
    Public Sub IntegerTimesFractionRules(Stage As Integer, Shape As String)
        For Try1 As Integer = 1 To 20
            Dim Q As List(Of String) = If(Stage = 3, New GetQues3().ResultQuestion(), New GetQues4().ResultQuestion())
            ' All five questions must be different.
            Assert.Equal(5, Q.Distinct().Count())
            Dim Cancels As New List(Of Boolean)
            For Each S As String In Q
                Dim M As Match = Regex.Match(S, Shape)
                Assert.True(M.Success, S)
                ' The matched digit strings are converted to Integer implicitly.
                Dim N As Integer = M.Groups("n").Value, A As Integer = M.Groups("a").Value, B As Integer = M.Groups("b").Value
                Assert.InRange(N, 2, 9) : Assert.InRange(B, 2, 9)
                Assert.True(A >= 1 AndAlso A < B AndAlso GCD(A, B) = 1, S)
                ' n·a/b is never a whole number: 2×3/4 gives 6 mod 4 = 2.
                Assert.NotEqual(0, (N * A) Mod B)
                Cancels.Add(GCD(N, B) <> 1)
            Next
            ' Each set must mix questions where n and b cancel with questions where they do not.
            Assert.Contains(True, Cancels) : Assert.Contains(False, Cancels)
        Next
    End Sub

    ''' <summary>
    ''' 5 段階：積を約分した分子は 50 未満で、どの手順の答えも 2 けたまでの数（SetFraction が並べられる形）。
    ''' 乱数の種は時刻の文字列の数字すべてなので、秒だけが同じ 60 の時刻（分と午前・午後の記号つき）を調べ、問題の組が時刻で変わることも確かめる。
    ''' </summary>
    <Fact>
    Public Sub MixedNumberProductsKeepTwoDigitSteps()
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' HowToCalc reads the stage from FormMain's default instance, so the stage is set
            ' first and the instance is disposed at the end.
            My.Forms.FormMain.NowStage = 5
            Dim Sets As New HashSet(Of String)
            For Seed As Integer = 0 To 59
                Dim Clock As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture.Clone()
                ' A quoted pattern makes every long time in this culture read "NN:00" plus the
                ' AM/PM mark, with NN being Seed, whatever the real time is.
                Clock.DateTimeFormat.LongTimePattern = "'" & Seed.ToString("00") & ":00' tt"
                Threading.Thread.CurrentThread.CurrentCulture = Clock
                Dim Qs As List(Of String) = New GetQues5().ResultQuestion()
                Sets.Add(String.Join(",", Qs))
                For Each Q As String In Qs
                    Dim Nume As Integer = 1, Deno As Integer = 1
                    For Each M As Match In Regex.Matches(Q, "((?<w>\d)&)?(?<n>\d+)/(?<d>\d+)")
                        Dim D As Integer = M.Groups("d").Value
                        ' A mixed number w&n/d counts as (w·d+n)/d, and Val of an empty w gives 0,
                        ' so 1&1/2×2/3 gives 6/6.
                        Nume *= Val(M.Groups("w").Value) * D + M.Groups("n").Value : Deno *= D
                    Next
                    Assert.True(Nume \ GCD(Nume, Deno) < 50, Q)
                    Assert.All(New HowToCalc(Q).ResultRightAnswer(), Sub(a) Assert.DoesNotMatch("\d{3}", a))
                Next
            Next
            ' Different clock strings must give more than one question set.
            Assert.True(Sets.Count > 1)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
            My.Forms.FormMain.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub OtherStagesGiveFiveQuestionsOfTheirShape()
        For Each Entry In {(New GetQues1().ResultQuestion(), "^\d/\d×\d/\d$"),
                           (New GetQues2().ResultQuestion(), "^\d+/\d+×\d+/\d+$"),
                           (New GetQues5().ResultQuestion(), "^(\d&)?\d+/\d+×(\d&)?\d+/\d+$"),
                           (New GetQues6().ResultQuestion(), "^((\d&)?\d+/\d+×){2}(\d&)?\d+/\d+$")}
            Assert.Equal(5, Entry.Item1.Count)
            Assert.All(Entry.Item1, Sub(q) Assert.Matches(Entry.Item2, q))
        Next
    End Sub
End Class
