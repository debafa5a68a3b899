''' <summary>
''' Builds paint data from fixed hints and checks the layout the painting depends on: numerators
''' over bars over denominators, colours that follow the markers, and lines and hints stacked
''' downward. A played stage 6 problem also checks that the advice scroll bar turns on once the
''' hints overflow.
''' </summary>
Public Class FractionOnlyBuildPaintDataTests
    Inherits FormTestBase

    Private Structure PaintItem
        Dim Text, Kind, Color As String
        Dim X, Y As Single
    End Structure

    '"文字@種類@色@x@y" を "#" でつないだ項目を、PicAdvice_Paint と同じように分ける
    Private Function Items(Entry As String) As List(Of PaintItem)
        Return Entry.Split("#"c).Select(Function(s) s.Split("@"c)).
            Select(Function(c) New PaintItem With {.Text = c(0), .Kind = c(1), .Color = c(2), .X = CSng(c(3)), .Y = CSng(c(4))}).ToList()
    End Function

    <Fact>
    Public Sub FractionsStandNumeratorOverBarOverDenominator()
        ' This is one hint of two lines, and the second line holds three fractions: 2/3, 1/5 and
        ' [2×1]/[3×5].
        Dim Result As List(Of String) = New FractionOnlyBuildPaintData(New List(Of String) From {"①分子どうし、分母どうしかけます。" & vbCr & "2/3×1/5=[2×1]/[3×5]"}).Result()
        Assert.Single(Result)
        Dim All As List(Of PaintItem) = Items(Result(0))
        Assert.Equal("①分子どうし、分母どうしかけます。", All(0).Text)

        Dim Nume = All.Where(Function(i) i.Kind = "Nume").ToList()
        Dim Bar = All.Where(Function(i) i.Kind = "Line").ToList()
        Dim Deno = All.Where(Function(i) i.Kind = "Deno").ToList()
        ' Brackets are dropped from the drawn text, so the third numerator is "2×1".
        Assert.Equal({"2", "1", "2×1"}, Nume.Select(Function(i) i.Text))
        Assert.Equal({"3", "5", "3×5"}, Deno.Select(Function(i) i.Text))
        Assert.Equal(3, Bar.Count)

        Using Fnt As New Font("メイリオ", 10)
            For k As Integer = 0 To 2
                Assert.True(All(0).Y < Nume(k).Y AndAlso Nume(k).Y < Bar(k).Y AndAlso Bar(k).Y < Deno(k).Y)
                ' A full font height between numerator and denominator means the two never
                ' overlap.
                Assert.True(Nume(k).Y + Fnt.Height <= Deno(k).Y)
                '分子・分母は自分の横線の上下にあり、次の分数とは重ならない
                Assert.True(Nume(k).X >= Bar(k).X AndAlso Deno(k).X >= Bar(k).X)
                If k < 2 Then Assert.True(Nume(k).X < Bar(k + 1).X AndAlso Deno(k).X < Bar(k + 1).X)
            Next
        End Using
        '×・= は横線の高さ、最後の項目はいちばん下の段
        Assert.All(All.Where(Function(i) i.Text = "×" OrElse i.Text = "="), Sub(i) Assert.Equal(Bar(0).Y, i.Y))
        Assert.Equal(Deno(0).Y, All.Last().Y)
    End Sub

    <Fact>
    Public Sub MarkersColourWhatFollowsThem()
        Dim Result As List(Of String) = New FractionOnlyBuildPaintData(New List(Of String) From {
            "[ó2ð×3]/[5×ó4ð]=[1×3]/[5×2]", "ó1&2/3ð×1/2"}).Result()

        Dim Crimson = Items(Result(0)).Where(Function(i) i.Color = "ó").ToList()
        ' Only the 2 and the 4 that follow ó are in ó, because each ð ends that colour before the
        ' next character.
        Assert.Equal({"2", "4"}, Crimson.Select(Function(i) i.Text))
        Assert.Equal({"Nume", "Deno"}, Crimson.Select(Function(i) i.Kind))
        Assert.All(Items(Result(0)).Except(Crimson), Sub(i) Assert.Equal("ð", i.Color))
        ' Neither brackets nor marker characters reach the drawn text.
        Assert.DoesNotContain(Items(Result(0)), Function(i) i.Text.Contains("[") OrElse i.Text.Contains("ó"))

        '帯分数：整数部分・分子・横線・分母が同じ色で、"&" は描かない
        Dim Mixed = Items(Result(1))
        Assert.Equal({"1", "2", "3"}, Mixed.Where(Function(i) i.Color = "ó" AndAlso i.Kind <> "Line").Select(Function(i) i.Text).OrderBy(Function(t) t))
        ' The bar takes the colour of the "/", which follows ó here.
        Assert.Equal("ó", Mixed.First(Function(i) i.Kind = "Line").Color)
        Assert.DoesNotContain(Mixed, Function(i) i.Text.Contains("&"))
    End Sub

    <Fact>
    Public Sub LinesAndHintsStandOneUnderAnother()
        Dim Result As List(Of String) = New FractionOnlyBuildPaintData(New List(Of String) From {"①一行目" & vbCr & "二行目", "②三行目"}).Result()
        Dim First = Items(Result(0)), Second = Items(Result(1))
        Assert.Equal({"①一行目", "二行目"}, First.Select(Function(i) i.Text))
        Assert.Equal(0, First(0).Y)
        ' A line without fractions takes exactly 22, the row height.
        Assert.Equal(First(0).Y + 22, First(1).Y)
        ' The next hint starts below the last line of the hint before it.
        Assert.True(Second(0).Y > First(1).Y)
        Assert.All(First.Concat(Second), Sub(i) Assert.Equal(0, i.X))
    End Sub

    ''' <summary>FormStage で問題を解き進め、ヒントがアドバイス欄からはみ出るとスクロールバーが使えるようになる。</summary>
    <Fact>
    Public Sub OverflowingHintsTurnTheScrollBarOn()
        Dim Question As String = "1&1/2×2/3×3/4"
        Dim Fs As FormStage = StartStage(6, Question, "2/3×1/4×1/2")   '2問にして、終わりのダイアログを出さない
        Dim Steps As List(Of String) = Answers(Question)
        Dim Enabled As New List(Of Boolean)
        For Each Answer As String In Steps
            Fs.BtnNext.PerformClick()
            ' Enabled is read right after each Next, before that step is answered.
            Enabled.Add(Fs.VSBAdvice.Enabled)
            FillStep(Fs, Answer) : Fs.BtnJudge.PerformClick()
        Next
        ' The first hint fits, and by the last step the hints are too tall for the advice area.
        Assert.False(Enabled.First())
        Assert.True(Enabled.Last())
        ' Value at Maximum means the advice is scrolled to its end.
        Assert.Equal(Fs.VSBAdvice.Maximum, Fs.VSBAdvice.Value)
    End Sub
End Class
