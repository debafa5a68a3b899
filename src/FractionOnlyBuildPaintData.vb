''' <summary>
''' アドバイス欄のヒントを、FormStage.PicAdvice_Paint が描く形に組み立てる。
''' ヒント1つが Result の1項目になり、項目は "文字@種類@色@x@y" を "#" でつないだもの。
''' 座標は 10 ポイントのメイリオで測る（描くときは 12 ポイントで 1.2 倍される）。
''' 分数は教科書のように、分子を横線の上、分母を下に置き、ほかの文字は横線の高さに並べる。
''' </summary>
Public Class FractionOnlyBuildPaintData

    ''' <summary>
    ''' Markers holds the six colour characters. Each one is removed from the text and colours every
    ''' character after it, and Blk is the colour that each hint starts with.
    ''' </summary>
    Private Const Blk As String = "ð", Markers As String = "ðñòóôõ"
    ''' <summary>
    ''' A line with fractions takes two of these rows, and a plain line takes one.
    ''' </summary>
    Private Const LFU As Single = 22        '行送り（FormStage の LFU と同じ）
    Private Const HintSpace As Single = 6   'ヒントとヒントの間
    Private Const BarChar As Char = "─"c
    Private Const FracSpace As Single = 2   '分数の左右のすき間

    'a/b、[a×b]/[c×d] などの分数。帯分数 w&n/d は整数部分 w も含む。
    Private Shared ReadOnly FractionRegex As New Regex("(\d+&)?(\[[\d×]+\]|\d+)/(\[[\d×]+\]|\d+)")

    ''' <summary>
    ''' G, Fnt and Format are set only inside the Using block in New, so Measure works only during
    ''' construction.
    ''' </summary>
    Private PaintData As New List(Of String)
    Private G As Graphics
    Private Fnt As Font
    Private Format As StringFormat

    Public Sub New(Advice As List(Of String))
        Using Bmp As New Bitmap(1, 1), Gr As Graphics = Graphics.FromImage(Bmp), F As New Font("メイリオ", 10),
              Sf As New StringFormat(StringFormat.GenericTypographic)
            G = Gr : Fnt = F : Format = Sf
            ' Trailing spaces are measured, so a run that ends in a space still pushes the next
            ' run right by its full width.
            Format.FormatFlags = Format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Dim Y As Single = 0
            For Each Hint As String In Advice
                ' Y is carried across hints, so each hint starts below the one before it, with
                ' HintSpace added between them.
                PaintData.Add(BuildHint(Hint, Y))
                Y += HintSpace
            Next
        End Using
    End Sub

    Public Function Result() As List(Of String)
        Return PaintData
    End Function

    ''' <summary>
    ''' 色の記号を取り除き、残った文字ごとにその色を覚えてから、vbCr で区切った行を上から並べる。
    ''' 色は次の記号まで続き、ヒントの始めは黒。Y は次のヒントの始まりまで進む。
    ''' </summary>
    Private Function BuildHint(Hint As String, ByRef Y As Single) As String
        Dim Plain As New System.Text.StringBuilder
        Dim Colors As New List(Of String)
        Dim Color As String = Blk
        For Each C As Char In Hint
            If Markers.Contains(C) Then
                Color = C
            Else
                ' The vbCr separators are kept and given a colour, so Colors stays index-aligned
                ' with Plain.
                Plain.Append(C) : Colors.Add(Color)
            End If
        Next

        Dim Items As New List(Of String)
        Dim Start As Integer = 0
        For Each Line As String In Plain.ToString.Split(CChar(vbCr))
            Items.AddRange(BuildLine(Line, Colors.GetRange(Start, Line.Length), Y))
            ' The +1 skips the entry for vbCr: for "ab", vbCr, "c", the two lines use Colors 0–1
            ' and 3.
            Start += Line.Length + 1
        Next
        Return String.Join("#", Items)
    End Function

    ''' <summary>
    ''' 分数のない行は1行分（LFU）。分数のある行は分子・横線・分母の3段で、2行分をとる。
    ''' 項目は上の段から順に返すので、最後の項目はいちばん下の段にある。
    ''' </summary>
    Private Function BuildLine(Line As String, Colors As List(Of String), ByRef Y As Single) As List(Of String)
        Dim Matches As MatchCollection = FractionRegex.Matches(Line)
        Dim Top As New List(Of String), Middle As New List(Of String), Bottom As New List(Of String)
        ' With fractions, the middle row sits half a row down: for Y=0, numerators are at 0, bars
        ' and text at 11 and denominators at 22, and Y then grows by 44.
        Dim MiddleY As Single = If(Matches.Count = 0, Y, Y + LFU / 2)
        Dim X As Single = 0
        Dim P As Integer = 0

        For Each M As Match In Matches
            X = AddRuns(Middle, "Text", Line, Colors, P, M.Index, X, MiddleY)
            If M.Groups(1).Success Then
                '帯分数の整数部分（"&" は描かない）
                X = AddRuns(Middle, "Co", Line, Colors, M.Index, M.Groups(1).Index + M.Groups(1).Length - 1, X, MiddleY)
            End If
            Dim Nume As Group = M.Groups(2), Deno As Group = M.Groups(3)
            ' Brackets are removed before measuring, because AddRuns never draws them.
            Dim NumeW As Single = Measure(Line.Substring(Nume.Index, Nume.Length).Replace("[", "").Replace("]", ""))
            Dim DenoW As Single = Measure(Line.Substring(Deno.Index, Deno.Length).Replace("[", "").Replace("]", ""))
            '横線は分子・分母の広いほうの幅まで線の文字を並べる
            X += FracSpace
            ' The bar has at least one character; for example, widths 30 and 18 with a 10-wide bar
            ' character give three characters.
            Dim Bar As New String(BarChar, Math.Max(1, CInt(Math.Ceiling(Math.Max(NumeW, DenoW) / Measure(BarChar)))))
            Dim BarW As Single = Measure(Bar)
            ' The numerator and denominator are centred on the bar, and the x they return is
            ' ignored because X moves by BarW instead.
            AddRuns(Top, "Nume", Line, Colors, Nume.Index, Nume.Index + Nume.Length, X + (BarW - NumeW) / 2, Y)
            ' Deno.Index - 1 is the "/", so the bar takes the colour of the slash.
            Middle.Add(Item(Bar, "Line", Colors(Deno.Index - 1), X, MiddleY))
            AddRuns(Bottom, "Deno", Line, Colors, Deno.Index, Deno.Index + Deno.Length, X + (BarW - DenoW) / 2, Y + LFU)
            X += BarW + FracSpace
            P = M.Index + M.Length
        Next
        AddRuns(Middle, "Text", Line, Colors, P, Line.Length, X, MiddleY)

        Y += If(Matches.Count = 0, LFU, LFU * 2)
        Top.AddRange(Middle) : Top.AddRange(Bottom)
        Return Top
    End Function

    ''' <summary>
    ''' Line の From から To の手前までを、同じ色の続きごとに1項目にして Row に加える。
    ''' 角かっこは描かない。戻り値は最後の文字の右端の x。
    ''' </summary>
    Private Function AddRuns(Row As List(Of String), Kind As String, Line As String, Colors As List(Of String),
                             From As Integer, [To] As Integer, X As Single, Y As Single) As Single
        Dim Run As String = "", RunColor As String = Blk
        For i As Integer = From To [To] - 1
            If Line(i) = "["c OrElse Line(i) = "]"c Then Continue For
            ' Brackets are skipped without ending a run, while a colour change flushes the run and
            ' moves X by its width, so "[ó2ð×3]" gives "2" in ó and then "×3" in Blk.
            If Run <> "" AndAlso Colors(i) <> RunColor Then
                Row.Add(Item(Run, Kind, RunColor, X, Y)) : X += Measure(Run) : Run = ""
            End If
            If Run = "" Then RunColor = Colors(i)
            Run &= Line(i)
        Next
        If Run <> "" Then Row.Add(Item(Run, Kind, RunColor, X, Y)) : X += Measure(Run)
        Return X
    End Function

    Private Function Item(Text As String, Kind As String, Color As String, X As Single, Y As Single) As String
        ' Coordinates are rounded to whole numbers, and the text must not contain "@" or "#",
        ' because those are the separators.
        Return Text & "@" & Kind & "@" & Color & "@" & CInt(X) & "@" & CInt(Y)
    End Function

    Private Function Measure(Text As String) As Single
        ' Only the width is returned, measured with GenericTypographic, which leaves out the usual
        ' padding around the text.
        Return G.MeasureString(Text, Fnt, PointF.Empty, Format).Width
    End Function
End Class
