''' <summary>
''' Builds a worked, step-by-step solution for multiplying fractions, whole numbers and mixed
''' numbers, plus a fraction divided by a whole number in CalcDiv. The constructor copies the stage
''' from FormMain.NowStage and hands the problem text to Calc. Calc parses the text in the shape
''' that stage expects, then converts mixed numbers, multiplies across, cancels shared factors
''' between cross pairs and turns a whole-number result into an integer. Each step appends an
''' explanation to Advice and the expected expression to RightAnswer, which are read back through
''' ResultAdvice and ResultRightAnswer. For three fractions, GetReductionResultPattern replays every
''' order of cancellation so the step lists every reachable reduced form.
''' </summary>
Public Class HowToCalc

    ''' <summary>
    ''' Explanation texts for the solution steps, in the order the steps are taken. Each Add in Calc
    ''' and CalcDiv is followed by an Add to RightAnswer, so entry i here describes RightAnswer(i).
    ''' </summary>
    Private Advice As List(Of String)
    ''' <summary>
    ''' Expected expression after each step, in the problem's own notation: a/b for a fraction,
    ''' square brackets around a numerator or denominator that is not yet multiplied out, and
    ''' alternatives joined by Or in the three-fraction cancellation step.
    ''' </summary>
    Private RightAnswer As List(Of String)

    ''' <summary>
    ''' Red, Blu and Blk are the only markers here that are concatenated into text, and only into
    ''' Advice strings. Red or Blu goes before a number in an example and Blk after it, marking the
    ''' figures that the example cancels or converts.
    ''' </summary>
    Const Blk As String = "ð"
    Const Gry As String = "ñ"
    Const Blu As String = "ò"
    Const Red As String = "ó"
    Const Grn As String = "ô"
    Const Yel As String = "õ"
    Const EqAlign As String = "$"
    Const EqSp As String = "?"

    ''' <summary>
    ''' Problem stage, copied once in the constructor. Calc uses it to choose which expression shape
    ''' to parse, and a stage outside 1 to 6 leaves both lists empty.
    ''' </summary>
    Private Stage As Integer

    ''' <summary>
    ''' All the work happens here. The lists must exist and Stage must be set before Calc runs,
    ''' because Calc adds to the lists and branches on Stage. The lists are never cleared, so each
    ''' problem needs a new instance.
    ''' </summary>
    Public Sub New(Formula As String)
        Advice = New List(Of String)
        RightAnswer = New List(Of String)

        With FormMain
            ' The stage is read at construction time, so a later change to FormMain.NowStage does
            ' not alter the results of an existing instance.
            Stage = .NowStage
        End With

        Call Calc(Formula)

    End Sub

    ''' <summary>
    ''' Returns the field itself rather than a copy, so changes the caller makes show up in this
    ''' instance's list.
    ''' </summary>
    Public Function ResultAdvice() As List(Of String)
        Return Advice
    End Function

    ''' <summary>
    ''' Same list object as the field. Its entries line up by index with ResultAdvice, and the last
    ''' entry is the final expression.
    ''' </summary>
    Public Function ResultRightAnswer() As List(Of String)
        Return RightAnswer
    End Function

    ''' <summary>
    ''' Parses Formula according to Stage and records each solution step. The input must be well
    ''' formed for its stage: a missing × or / leaves the split array too short and the indexing
    ''' throws IndexOutOfRangeException, and non-numeric text fails the implicit conversion to
    ''' Integer with InvalidCastException. Intermediate forms keep every factor inside square
    ''' brackets, so each cancellation appears as its own step before the products are taken.
    ''' </summary>
    Private Sub Calc(Formula As String)
        Dim F() As String

        Select Case Stage
                    ' Stages 1 and 2 expect two fractions, a/b×c/d. Only cross pairs are
                    ' cancelled: the first numerator with the second denominator, and the first
                    ' denominator with the second numerator. A numerator and the denominator of
                    ' its own fraction are never compared.
                    Case 1, 2
                        F = Formula.Split("×")
                        Dim SA As String = F(0)
                        Dim SB As String = F(1)
                        F = SA.Split("/")
                        Dim NumeA As Integer = F(0)
                        Dim DenoA As Integer = F(1)
                        F = SB.Split("/")
                        Dim NumeB As Integer = F(0)
                        Dim DenoB As Integer = F(1)
                        ' The first step writes the two products side by side without multiplying
                        ' them out; for example, 2/3×9/4 gives [2×9]/[3×4].
                        Advice.Add("分子どうし、分母どうしかけます。" & vbCr &
                                   "2/3×1/5=[2×1]/[3×5]")
                        Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                        RightAnswer.Add(Formula)

                        ' At most one branch runs, chosen by which cross pairs share a factor. For
                        ' 2/5×3/4 only GCD(2,4)=2 is above 1, so this first branch runs and gives
                        ' [1×3]/[5×2]. For 2/3×9/4, GCD(2,4)=2 and GCD(3,9)=3, so the third branch
                        ' runs instead.
                        If GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) = 1 Then  '分子の前と分母の後ろが約分できて、ほか２つは約分できない。
                            Advice.Add("分子の前の数と分母の後ろの数を約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×3]/[5×" & Red & "4" & Blk & "]=[1×3]/[5×2]")
                            ' The numerator and the denominator are divided by the same value, so
                            ' the fraction's value is unchanged. The integer division is exact
                            ' because CD divides both numbers.
                            Dim CD As Integer = GCD(NumeA, DenoB)
                            NumeA \= CD   '分子の前の数を約分
                            DenoB \= CD   '分母の後ろの数を約分

                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                            RightAnswer.Add(Formula)

                        ElseIf GCD(DenoA, NumeB) <> 1 AndAlso GCD(NumeA, DenoB) = 1 Then   '分子の後ろと分母の前が約分できて、ほか２つは約分できない。
                            ' Mirror of the previous branch for the other cross pair. For example,
                            ' 3/4×2/5 has GCD(3,5)=1 and GCD(4,2)=2, giving [3×1]/[2×5].
                            Advice.Add("分子の後ろの数と分母の前の数を約分します。" & vbCr &
                                       "[3×" & Red & "2" & Blk & "]/[" & Red & "4" & Blk & "×5]=[3×1]/[2×5]")
                            Dim CD As Integer = GCD(DenoA, NumeB)
                            DenoA \= CD   '分母の前の数を約分
                            NumeB \= CD   '分子の後ろの数を約分

                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                            RightAnswer.Add(Formula)

                        ElseIf GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) <> 1 Then
                            '分子の前と分母の後ろ、分子の後ろと分母の前が約分できて、残り２つはできない。
                            Advice.Add("分子の前の数と分母の後ろの数、分子の" & vbCr &
                                       "後ろの数と分母の前の数をそれぞれ約分" & vbCr &
                                       "します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×" & Blu & "3" & Blk & "]/[" & Blu & "9" & Blk & "×" & Red & "4]" & Blk & "=[1×1]/[3×2]")

                            ' Each pair is cancelled with its own GCD taken from the values as
                            ' parsed. The two pairs share no variable, so the order of these two
                            ' blocks does not matter. For example, 2/3×9/4 becomes [1×3]/[1×2].
                            Dim CD As Integer
                            CD = GCD(NumeA, DenoB)
                            NumeA \= CD   '分子の前の数を約分
                            DenoB \= CD   '分母の後ろの数を約分

                            CD = GCD(DenoA, NumeB)
                            DenoA \= CD   '分母の前の数を約分
                            NumeB \= CD   '分子の後ろの数を約分

                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                            RightAnswer.Add(Formula)

                        Else  '分子・分母が約分できない場合
                    End If

                        ' Runs after whichever branch was taken, or when none was, and multiplies
                        ' the factors, reduced or not. Continuing 2/3×9/4, 1×3 over 1×2 gives 3/2.
                        Advice.Add("分子、分母をそれぞれ計算します。" & vbCr &
                      "[2×3]/[1×5]=6/5")
                        Dim Numerator As Integer = NumeA * NumeB
                        Dim Denominator As Integer = DenoA * DenoB
                        Formula = Numerator & "/" & Denominator
                        RightAnswer.Add(Formula)

                        ' A whole-number step is added only when the product divides evenly. For
                        ' 4/3×3/2, both cross pairs cancel to [2×1]/[1×1], giving 2/1, and 2 Mod 1
                        ' = 0 adds the step 2. A denominator of 0 makes Mod throw
                        ' DivideByZeroException.
                        If Numerator Mod Denominator = 0 Then '分子が分母で割りきれる場合
                            Advice.Add("分子が分母の倍数になっているので、整数に" & vbCr &
                                       "なります。" & vbCr &
                                       "8/2=4")
                            ' The Integer quotient is converted implicitly to String before it is
                            ' stored.
                            Formula = (Numerator \ Denominator)
                            RightAnswer.Add(Formula)
                        End If
                    ' Stage 3 expects a whole number times a fraction, n×a/b. The whole number
                    ' acts as the first numerator and is compared only with the denominator; a and
                    ' b are not reduced against each other.
                    Case 3
                        F = Formula.Split("×")
                        Dim NumeA As Integer = F(0)
                        Dim SB As String = F(1)
                        Advice.Add("整数を分子にかけます。" & vbCr &
                           "2×3/5=[2×3]/[5]")
                        F = SB.Split("/")
                        Dim NumeB As Integer = F(0)
                        Dim DenoB As Integer = F(1)
                        Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoB & "]"
                        RightAnswer.Add(Formula)

                        ' For example, 4×5/6 has GCD(4,6)=2, so [4×5]/[6] becomes [2×5]/[3].
                        If GCD(NumeA, DenoB) <> 1 Then '分子の前と分母は約分できる
                            Advice.Add("分子の前の数と分母を約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×3]/[" & Red & "4" & Blk & "]=[1×3]/[2]")
                            Dim CD As Integer

                            CD = GCD(NumeA, DenoB)
                            NumeA \= CD  '分子の前の数を約分
                            DenoB \= CD  '分母を約分
                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoB & "]"
                            RightAnswer.Add(Formula)
                        End If
                        Advice.Add("分子を計算します。" & vbCr &
                                   "[1×3]/[2]=3/2")

                        ' NumeB is reused to hold the finished numerator. Continuing the example,
                        ' 2×5=10 and the final step is 10/3. No whole-number step follows in this
                        ' stage.
                        NumeB = NumeA * NumeB  '分子を計算

                        Formula = NumeB & "/" & DenoB
                        RightAnswer.Add(Formula)

                    ' Stage 4 is the reverse order, a/b×n. The whole number becomes the second
                    ' numerator and is compared only with the denominator b.
                    Case 4
                        F = Formula.Split("×")
                        Dim SA As String = F(0)
                        Dim NumeB As Integer = F(1)
                        Advice.Add("整数を分子にかけます。" & vbCr &
                        "3/5×2=[3×2]/[5]")
                        F = SA.Split("/")
                        Dim NumeA As Integer = F(0)
                        Dim DenoA As Integer = F(1)
                        Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "]"
                        RightAnswer.Add(Formula)

                        ' For example, 5/6×4 has GCD(6,4)=2, so [5×4]/[6] becomes [5×2]/[3] and
                        ' then 10/3.
                        If GCD(DenoA, NumeB) <> 1 Then '分母と分子の後ろは約分できる
                            Advice.Add("分母と分子の後ろ数を約分します。" & vbCr &
                                       "[5×" & Red & "2" & Blk & "]/[" & Red & "6" & Blk & "]=[5×1]/[3]")
                            Dim CD As Integer

                            CD = GCD(DenoA, NumeB)
                            DenoA \= CD  '分母を約分
                            NumeB \= CD  '分子の後ろを約分
                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "]"
                            RightAnswer.Add(Formula)
                        End If
                        Advice.Add("分子を計算します。" & vbCr &
                                   "[5×1]/[3]=5/3")
                        ' NumeA is reused to hold the product, as NumeB is in stage 3.
                        NumeA = NumeA * NumeB  '分子を計算
                        Formula = NumeA & "/" & DenoA
                        RightAnswer.Add(Formula)

                    ' Stage 5 expects two fractions with at least one mixed number written as
                    ' w&n/d. The three branches cover a mixed number on the left only, on the
                    ' right only, and on both sides. If neither side contains &, no branch runs
                    ' and both lists stay empty.
                    Case 5
                        F = Formula.Split("×")
                        Dim SA As String = F(0)
                        Dim SB As String = F(1)

                        ' For example, 1&1/2×2/3 converts to 3/2×2/3, giving [3×2]/[2×3]. Since
                        ' GCD(3,3)=3 and GCD(2,2)=2, the both-pairs branch yields [1×1]/[1×1],
                        ' then 1/1, and finally 1.
                        If SA.Contains("&") = True AndAlso SB.Contains("&") = False Then
                            Advice.Add("帯分数を仮分数に直します。" & vbCr &
                                       Red & "1&2/3" & Blk & "×1/2=" &
                                       Red & "5/3" & Blk & "×1/2")
                            ' SA is replaced by its improper form, so the parsing below only ever
                            ' sees a/b.
                            SA = ConvertToImproperFraction(SA)
                            Formula = SA & "×" & SB
                            RightAnswer.Add(Formula)

                            Advice.Add("分子どうし、分母どうしかけます。" & vbCr &
                                   "2/3×1/5=[2×1]/[3×5]")
                            F = SA.Split("/")
                            Dim NumeA As Integer = F(0)
                            Dim DenoA As Integer = F(1)
                            F = SB.Split("/")
                            Dim NumeB As Integer = F(0)
                            Dim DenoB As Integer = F(1)
                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                            RightAnswer.Add(Formula)

                            Dim CD As Integer
                            ' Same three-way choice as in stages 1 and 2, with the both-pairs case
                            ' tested first. The order of the tests does not matter, because the
                            ' three conditions exclude one another.
                            If GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) <> 1 Then '分子の前と分母の後ろ、分子の後ろと分母の前が約分できて、残り２つはできない。
                                Advice.Add("分子の前と分母の後ろ、分子の後ろと分母の" & vbCr &
                                           "前を、それぞれ約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×" & Blu & "9" & Blk & "]/[" & Blu & "3" & Blk & "×" & Red & "10" & Blk & "]=[1×3]/[1×5]")

                                CD = GCD(NumeA, DenoB)
                                NumeA \= CD   '分子の前の数を約分
                                DenoB \= CD   '分母の後ろの数を約分

                                CD = GCD(DenoA, NumeB)
                                NumeB \= CD   '分子の後ろの数を約分
                                DenoA \= CD   '分母の前の数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)

                            ElseIf GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) = 1 Then   '分子の前と分母の後ろが約分できて、ほか２つは約分できない場合
                                Advice.Add("分子の前と分母の後ろを約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×3]/[5×" & Red & "4" & Blk & "]=[1×3]/[5×2]")
                                CD = GCD(NumeA, DenoB)
                                NumeA \= CD   '分子の前の数を約分
                                DenoB \= CD   '分母の後ろの数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)

                            ElseIf GCD(NumeA, DenoB) = 1 AndAlso GCD(DenoA, NumeB) <> 1 Then '分子の後ろと分母の前が約分できて、ほか２つは約分できない場合
                                Advice.Add("分子の後ろと分母の前を約分します。" & vbCr &
                                       "[2×" & Red & "6" & Blk & "]/[" & Red & "3" & Blk & "×7]=[2×2]/[1×7]")
                                CD = GCD(DenoA, NumeB)
                                NumeB \= CD   '分子の後ろの数を約分
                                DenoA \= CD   '分母の前の数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)
                            End If

                            Advice.Add("分子、分母、それぞれ計算します。")
                            Dim Numerator As Integer = NumeA * NumeB
                            Dim Denominator As Integer = DenoA * DenoB

                            Formula = Numerator & "/" & Denominator
                            RightAnswer.Add(Formula)
                            ' The whole-number step here depends on the denominator being exactly
                            ' 1, whereas stages 1, 2 and 6 test divisibility with Mod. In the
                            ' 1&1/2×2/3 example, 1/1 becomes 1.
                            If Denominator = 1 Then
                                Advice.Add("分母が１なので整数になります。" & vbCr &
                                       "3/1=3")
                                Formula = Numerator
                                RightAnswer.Add(Formula)
                            End If

                        ElseIf SA.Contains("&") = False AndAlso SB.Contains("&") = True Then
                            ' Mirror of the first branch with the mixed number on the right; for
                            ' example, 1/2×1&2/3 converts to 1/2×5/3.
                            Advice.Add("帯分数を仮分数に直します。" & vbCr &
                                       "1/2×" & Red & "1&2/3" & Blk & "=1/2×" & Red & "5/3")
                            ' Only SB needs converting, and SA is parsed below as a plain
                            ' fraction.
                            SB = ConvertToImproperFraction(SB)
                            Formula = SA & "×" & SB
                            RightAnswer.Add(Formula)

                            Advice.Add("分子どうし、分母どうしかけます。" & vbCr &
                                   "2/3×1/5=[2×1]/[3×5]")
                            F = SA.Split("/")
                            Dim NumeA As Integer = F(0)
                            Dim DenoA As Integer = F(1)
                            F = SB.Split("/")
                            Dim NumeB As Integer = F(0)
                            Dim DenoB As Integer = F(1)

                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                            RightAnswer.Add(Formula)

                            Dim CD As Integer
                            ' For example, 3/4×1&1/3 converts to 3/4×4/3. Since GCD(3,3)=3 and
                            ' GCD(4,4)=4, both pairs cancel to [1×1]/[1×1].
                            If GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) <> 1 Then
                                '分子の前と分母の後ろ、分子の後ろと分母の前が約分できて、残り２つはできない。
                                Advice.Add("分子の前と分母の後ろ、分子の後ろと分母の" & vbCr &
                                           "前を、それぞれ約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×" & Blu & "9" & Blk & "]/[" & Blu & "3" & Blk & "×" & Red & "10" & Blk & "]=[1×3]/[1×5]")

                                CD = GCD(NumeA, DenoB)
                                NumeA \= CD   '分子の前の数を約分
                                DenoB \= CD   '分母の後ろの数を約分

                                CD = GCD(DenoA, NumeB)
                                NumeB \= CD   '分子の後ろの数を約分
                                DenoA \= CD   '分母の前の数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)

                            ElseIf GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) = 1 Then  '分子の前と分母の後ろが約分できて、ほか２つは約分できない場合
                                Advice.Add("分子の前と分母の後ろを約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×3]/[5×" & Red & "4" & Blk & "]=[1×3]/[5×2]")
                                CD = GCD(NumeA, DenoB)
                                NumeA \= CD   '分子の前の数を約分
                                DenoB \= CD   '分母の後ろの数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)

                            ElseIf GCD(NumeA, DenoB) = 1 AndAlso GCD(DenoA, NumeB) <> 1 Then  '分子の後ろと分母の前が約分できて、ほか２つは約分できない場合
                                Advice.Add("分子の後ろと分母の前を約分します。" & vbCr &
                                       "[2×" & Red & "6" & Blk & "]/[" & Red & "3" & Blk & "×7]=[2×2]/[1×7]")
                                CD = GCD(DenoA, NumeB)
                                NumeB \= CD   '分子の後ろの数を約分
                                DenoA \= CD   '分母の前の数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)
                            End If

                            Advice.Add("分子、分母、それぞれ計算します。")
                            Dim Numerator As Integer = NumeA * NumeB
                            Dim Denominator As Integer = DenoA * DenoB

                            Formula = Numerator & "/" & Denominator
                            RightAnswer.Add(Formula)

                            If Denominator = 1 Then
                                Advice.Add("分母が１なので整数になります。" & vbCr &
                                       "3/1=3")
                                Formula = Numerator
                                RightAnswer.Add(Formula)
                            End If
                        ElseIf SA.Contains("&") = True AndAlso SB.Contains("&") = True Then
                            ' Both sides are mixed numbers, so both are converted before the
                            ' shared multiply-and-cancel sequence. For example, 2&1/2×1&2/3
                            ' becomes 5/2×5/3. Because GCD(5,3)=1 and GCD(2,5)=1, no cancellation
                            ' branch runs, and the result is 25/6.
                            Advice.Add("帯分数を仮分数に直します。" & vbCr &
                                       Red & "2&1/2" & Blk & "×" & Blu & "1&2/3" & Blk & "=" &
                                       Red & "5/2" & Blk & "×" & Blu & "5/3")
                            SA = ConvertToImproperFraction(SA)
                            SB = ConvertToImproperFraction(SB)
                            Formula = SA & "×" & SB
                            RightAnswer.Add(Formula)

                            Advice.Add("分子どうし、分母どうしかけます。" & vbCr &
                                   "2/3×1/5=[2×1]/[3×5]")
                            F = SA.Split("/")
                            Dim NumeA As Integer = F(0)
                            Dim DenoA As Integer = F(1)
                            F = SB.Split("/")
                            Dim NumeB As Integer = F(0)
                            Dim DenoB As Integer = F(1)

                            Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                            RightAnswer.Add(Formula)

                            Dim CD As Integer
                            If GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) <> 1 Then '分子の前と分母の後ろ、分子の後ろと分母の前が約分できて、残り２つはできない。
                                Advice.Add("分子の前と分母の後ろ、分子の後ろと分母の" & vbCr &
                                           "前を、それぞれ約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×" & Blu & "9" & Blk & "]/[" & Blu & "3" & Blk & "×" & Red & "10" & Blk & "]=[1×3]/[1×5]")

                                CD = GCD(NumeA, DenoB)
                                NumeA \= CD   '分子の前の数を約分
                                DenoB \= CD   '分母の後ろの数を約分

                                CD = GCD(DenoA, NumeB)
                                NumeB \= CD   '分子の後ろの数を約分
                                DenoA \= CD   '分母の前の数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)

                            ElseIf GCD(NumeA, DenoB) <> 1 AndAlso GCD(DenoA, NumeB) = 1 Then  '分子の前と分母の後ろが約分できて、ほか２つは約分できない場合
                                Advice.Add("分子の前と分母の後ろを約分します。" & vbCr &
                                       "[" & Red & "2" & Blk & "×3]/[5×" & Red & "4" & Blk & "]=[1×3]/[5×2]")
                                CD = GCD(NumeA, DenoB)
                                NumeA \= CD   '分子の前の数を約分
                                DenoB \= CD   '分母の後ろの数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)

                            ElseIf GCD(NumeA, DenoB) = 1 AndAlso GCD(DenoA, NumeB) <> 1 Then  '分子の後ろと分母の前が約分できて、ほか２つは約分できない場合
                                Advice.Add("分子の後ろと分母の前を約分します。" & vbCr &
                                       "[2×" & Red & "6" & Blk & "]/[" & Red & "3" & Blk & "×7]=[2×2]/[1×7]")
                                CD = GCD(DenoA, NumeB)
                                NumeB \= CD   '分子の後ろの数を約分
                                DenoA \= CD   '分母の前の数を約分

                                Formula = "[" & NumeA & "×" & NumeB & "]/[" & DenoA & "×" & DenoB & "]"
                                RightAnswer.Add(Formula)
                            End If

                            Advice.Add("分子、分母、それぞれ計算します。")
                            Dim Numerator As Integer = NumeA * NumeB
                            Dim Denominator As Integer = DenoA * DenoB

                            Formula = Numerator & "/" & Denominator
                            RightAnswer.Add(Formula)

                            If Denominator = 1 Then
                                Advice.Add("分母が１なので整数になります。" & vbCr &
                                       "3/1=3")
                                Formula = Numerator
                                RightAnswer.Add(Formula)
                            End If
                        End If
                    ' Stage 6 expects three factors, each a fraction or a mixed number, and only
                    ' F(0) to F(2) are read.
                    Case 6
                        F = Formula.Split("×")
                        Dim SA As String = F(0)
                        Dim SB As String = F(1)
                        Dim SC As String = F(2)
                        ' A single conversion step covers however many of the three factors are
                        ' mixed, and it is added only when at least one of them is.
                        If SA.Contains("&") = True OrElse SB.Contains("&") = True OrElse SC.Contains("&") = True Then
                            Advice.Add("帯分数を仮分数に直します。" & vbCr &
                                       "2/3×1/2×" & Red & "1&3/4" & Blk & "=" &
                                       "2/3×1/2×" & Red & "7/4")
                            If SA.Contains("&") = True Then SA = ConvertToImproperFraction(SA)
                            If SB.Contains("&") = True Then SB = ConvertToImproperFraction(SB)
                            If SC.Contains("&") = True Then SC = ConvertToImproperFraction(SC)
                            Formula = SA & "×" & SB & "×" & SC
                            RightAnswer.Add(Formula)
                        End If
                        ' Formula is split again here because it now holds either the untouched
                        ' input or the rebuilt, converted expression, so the parsing below works
                        ' the same way in both cases.
                        F = Formula.Split("×")
                        SA = F(0)
                        SB = F(1)
                        SC = F(2)
                        F = SA.Split("/")
                        Dim NumeA As Integer = F(0)
                        Dim DenoA As Integer = F(1)
                        F = SB.Split("/")
                        Dim NumeB As Integer = F(0)
                        Dim DenoB As Integer = F(1)
                        F = SC.Split("/")
                        Dim NumeC As Integer = F(0)
                        Dim DenoC As Integer = F(1)

                        Advice.Add("分子どうし、分母どうしかけます。" & vbCr &
                                   "2/3×1/5×3/4=[2×1×3]/[3×5×4]")
                        ' All three fractions are written as one bracketed numerator over one
                        ' bracketed denominator.
                        Formula = "[" & NumeA & "×" & NumeB & "×" & NumeC & "]/[" & DenoA & "×" & DenoB & "×" & DenoC & "]"
                        RightAnswer.Add(Formula)

                        ' Every numerator is checked against the denominators of the other two
                        ' fractions, six pairs in all; a numerator is never compared with the
                        ' denominator of its own fraction. This block is entered only when at
                        ' least one pair shares a factor, so GetReductionResultPattern returns at
                        ' least one entry and Reductions(0) below exists.
                        If GCD(NumeA, DenoB) <> 1 OrElse
                           GCD(NumeA, DenoC) <> 1 OrElse
                           GCD(NumeB, DenoA) <> 1 OrElse
                           GCD(NumeB, DenoC) <> 1 OrElse
                           GCD(NumeC, DenoA) <> 1 OrElse
                           GCD(NumeC, DenoB) <> 1 Then
                            Advice.Add("分子、分母を約分します。" & vbCr &
                           "[" & Red & "2" & Blk & "×1×" & Blu & "3" & Blk & "]/[" & Blu & "3" & Blk & "×5×" & Red & "4" & Blk & "]=[1×1×1]/[1×5×2]")
                            Dim Reductions As List(Of String)
                            ' When several cross pairs share factors, the result depends on the
                            ' order in which the cancellations are applied, so Reductions holds
                            ' every distinct outcome. Example: 2/3×1/4×1/2 gives [1×1×1]/[3×2×2]
                            ' when 2 is cancelled with 4 first, or [1×1×1]/[3×4×1] when 2 is
                            ' cancelled with 2 first; both equal 1/12.
                            Reductions = GetReductionResultPattern(NumeA, NumeB, NumeC, DenoA, DenoB, DenoC)

                            ' Cleared so the loop builds the joined alternatives from scratch.
                            Formula = ""
                            ' The entries are joined with "Or" so that this one step accepts the
                            ' result of any ordering. IndexOf(s) = 0 picks out only the first
                            ' entry because Reductions has no duplicates.
                            For Each s In Reductions
                                If Reductions.IndexOf(s) = 0 Then
                                    Formula = s
                                Else
                                    Formula = Formula & "Or" & s
                                End If
                            Next s
                            ' For 2/3×1/4×1/2, the step stored here reads
                            ' [1×1×1]/[3×2×2]Or[1×1×1]/[3×4×1].
                            RightAnswer.Add(Formula)
                            ' The later steps always continue from Reductions(0), the outcome of the
                            ' first ordering, even when other alternatives were listed.
                            Formula = Reductions(0)
                            ' This parses Reductions(0) back into six integers. It depends on the
                            ' exact "[a×b×c]/[d×e×f]" layout built in GetReductionResultPattern.
                            Formula = Formula.Replace("[", "")
                            Formula = Formula.Replace("]", "")
                            ' Once the brackets are removed the text reads a×b×c/d×e×f. Splitting
                            ' on / gives the numerator and denominator groups, and splitting each
                            ' group on × gives the three factors.
                            F = Formula.Split("/")
                            Dim N As String = F(0)
                            Dim D As String = F(1)
                            F = N.Split("×")
                            NumeA = F(0)
                            NumeB = F(1)
                            NumeC = F(2)
                            F = D.Split("×")
                            DenoA = F(0)
                            DenoB = F(1)
                            DenoC = F(2)

                        End If

                        ' Runs whether or not anything was cancelled, using the reduced factors
                        ' when the block above ran.
                        Advice.Add("分子、分母をそれぞれ計算します。" & vbCr &
                                   "[1×1×1]/[2×3×1]=1/6")
                        ' Continuing 2/3×1/4×1/2 from Reductions(0), 1×1×1 over 3×2×2 gives 1/12.
                        Dim Numerator As Integer = NumeA * NumeB * NumeC
                        Dim Denominator As Integer = DenoA * DenoB * DenoC
                        Formula = Numerator & "/" & Denominator
                        RightAnswer.Add(Formula)

                        ' Same divisibility test as in stages 1 and 2. For example, 2/3×3/2×2/1
                        ' has Reductions(0) equal to [1×1×2]/[1×1×1], which gives 2/1 and then the
                        ' whole-number step 2.
                        If Numerator Mod Denominator = 0 Then '分子が分母で割りきれる場合
                            Advice.Add("分子が分母で割りきれるので整数になります。" & vbCr &
                                       "2/1=2")
                            Formula = (Numerator \ Denominator)
                            RightAnswer.Add(Formula)
                        End If
        End Select
    End Sub
    Private Sub CalcMult(Formula As String)

    End Sub

    ''' <summary>
    ''' Handles a fraction divided by a whole number, a/b÷n. The whole number is moved into the
    ''' denominator, and only the numerator and the whole number are cancelled against each other.
    ''' For example, 8/3÷6 gives [8]/[3×6]; GCD(8,6)=2 turns it into [4]/[3×3], and then 4/9.
    ''' </summary>
    Private Sub CalcDiv(Formula As String)
        Dim F() As String = Formula.Split("÷")
        Dim S As String = F(0)
        ' Same input rules as Calc: a missing ÷ or / throws on indexing, and non-numeric text
        ' fails the conversion to Integer.
        Dim NumeB As Integer = F(1)
        F = S.Split("/")
        Dim NumeA As Integer = F(0)
        Dim DenoA As Integer = F(1)
        Advice.Add("整数は分母にかけます" & vbCr &
                   "2/3÷5=[2]/[3×5]")
        Formula = "[" & NumeA & "]/[" & DenoA & "×" & NumeB & "]"
        RightAnswer.Add(Formula)

        If GCD(NumeA, NumeB) <> 1 Then   '約分できる場合
            Advice.Add("分子と整数を、それぞれの最大公約数でわり" & vbCr &
                       "ます。" & vbCr &
                       "[8]/[3×6]=[4]/[3×3]")
            Dim CD As Integer = GCD(NumeA, NumeB)
            NumeA \= CD
            NumeB \= CD
            Formula = "[" & NumeA & "]/[" & DenoA & "×" & NumeB & "]"
            RightAnswer.Add(Formula)
        End If
        Advice.Add("分母を計算します。" & vbCr &
                       "[2]/[3×5]=2/15")
        ' Multiplication binds tighter than &, so DenoA * NumeB is computed before the
        ' concatenation; numerator 4 with 3 and 3 gives 4/9.
        Formula = NumeA & "/" & DenoA * NumeB
        RightAnswer.Add(Formula)
    End Sub

    '3つの既約分数で約分できるときにインスタンスする分数を、数を持つリストにする。
    '戻り値は、その分母分子にそれぞれ対応している個々の分数を数を持つリストにする。
    Private Function GetReductionResultPattern(NumeA As Integer, NumeB As Integer, NumeC As Integer, DenoA As Integer, DenoB As Integer, DenoC As Integer) As List(Of String)
        ' Lists each cross pair that shares a factor as a token, builds every ordering of those
        ' tokens, replays each ordering on fresh copies of the six numbers, and returns the
        ' distinct bracketed results. The ordering matters because one cancellation can remove the
        ' factor that a later pair would have used.
        Dim ReductionResultPattern As New List(Of String)
        ' Tokens are added in a fixed order: numerator A's pairs first, then B's, then C's. That
        ' order decides which ordering comes first in the results, and so which form the caller
        ' continues from.
        If GCD(NumeA, DenoB) <> 1 Then  '分子Ａ、分母Ｂ　約分できる
            ReductionResultPattern.Add("numeA#denoB")
        End If
        If GCD(NumeA, DenoC) <> 1 Then  '分子Ａ、分母Ｃ　約分できる
            ReductionResultPattern.Add("numeA#denoC")
        End If
        If GCD(NumeB, DenoA) <> 1 Then  '分子Ｂ、分母Ａ　約分できる
            ReductionResultPattern.Add("numeB#denoA")
        End If
        If GCD(NumeB, DenoC) <> 1 Then  '分子Ｂ、分母Ｃ　約分できる
            ReductionResultPattern.Add("numeB#denoC")
        End If
        If GCD(NumeC, DenoA) <> 1 Then  '分子Ｃ、分母Ａ　約分できる
            ReductionResultPattern.Add("numeC#denoA")
        End If
        If GCD(NumeC, DenoB) <> 1 Then  '分子Ｃ、分母Ｂ　約分できる
            ReductionResultPattern.Add("numeC#denoB")
        End If
        ' RRP holds orderings as tokens joined by @. With k tokens it gets k! entries, for example
        ' 6 for three tokens and 720 for all six.
        Dim RRP As New List(Of String)

        ' A count of 0 matches no case and leaves both RRP and the result empty. The caller only
        ' calls this when some pair shares a factor, so that case does not arise there.
        Select Case ReductionResultPattern.Count
            Case 1
                RRP.Add(ReductionResultPattern(0))
            Case 2
                RRP.Add(ReductionResultPattern(0) & "@" & ReductionResultPattern(1))
                RRP.Add(ReductionResultPattern(1) & "@" & ReductionResultPattern(0))
            Case 3
                RRP.Add(ReductionResultPattern(0) & "@" & ReductionResultPattern(1) & "@" & ReductionResultPattern(2))
                RRP.Add(ReductionResultPattern(0) & "@" & ReductionResultPattern(2) & "@" & ReductionResultPattern(1))
                RRP.Add(ReductionResultPattern(1) & "@" & ReductionResultPattern(0) & "@" & ReductionResultPattern(2))
                RRP.Add(ReductionResultPattern(1) & "@" & ReductionResultPattern(2) & "@" & ReductionResultPattern(0))
                RRP.Add(ReductionResultPattern(2) & "@" & ReductionResultPattern(0) & "@" & ReductionResultPattern(1))
                RRP.Add(ReductionResultPattern(2) & "@" & ReductionResultPattern(1) & "@" & ReductionResultPattern(0))
            Case 4
                ' Nested loops over indices that must all differ produce every permutation of the
                ' four tokens, 24 in all, in index order. The first entry therefore keeps the
                ' tokens in their original order.
                Dim MaxIndex As Integer = ReductionResultPattern.Count - 1
                For i As Integer = 0 To MaxIndex
                    For j As Integer = 0 To MaxIndex
                        For K As Integer = 0 To MaxIndex
                            For l As Integer = 0 To MaxIndex
                                If i <> j AndAlso i <> K AndAlso i <> l _
                                    AndAlso j <> K AndAlso j <> l _
                                    AndAlso K <> l Then
                                    RRP.Add(ReductionResultPattern(i) & "@" & ReductionResultPattern(j) & "@" & ReductionResultPattern(K) & "@" & ReductionResultPattern(l))
                                End If
                            Next l
                        Next K
                    Next j
                Next i
            ' Same scheme for five tokens, giving 120 orderings.
            Case 5
                Dim MaxIndex As Integer = ReductionResultPattern.Count - 1
                For i As Integer = 0 To MaxIndex
                    For j As Integer = 0 To MaxIndex
                        For K As Integer = 0 To MaxIndex
                            For l As Integer = 0 To MaxIndex
                                For m As Integer = 0 To MaxIndex
                                    If i <> j AndAlso i <> K AndAlso i <> l AndAlso i <> m _
                                        AndAlso j <> K AndAlso j <> l AndAlso j <> m _
                                        AndAlso K <> l AndAlso K <> m _
                                        AndAlso l <> m Then
                                        RRP.Add(ReductionResultPattern(i) & "@" & ReductionResultPattern(j) & "@" & ReductionResultPattern(K) & "@" & ReductionResultPattern(l) & "@" & ReductionResultPattern(m))
                                    End If
                                Next m
                            Next l
                        Next K
                    Next j
                Next i
            ' Same scheme for six tokens. It gives 720 orderings from 46656 passes through the six
            ' nested loops.
            Case 6
                Dim MaxIndex As Integer = ReductionResultPattern.Count - 1
                For i As Integer = 0 To MaxIndex
                    For j As Integer = 0 To MaxIndex
                        For K As Integer = 0 To MaxIndex
                            For l As Integer = 0 To MaxIndex
                                For m As Integer = 0 To MaxIndex
                                    For n As Integer = 0 To MaxIndex
                                        If i <> j AndAlso i <> K AndAlso i <> l AndAlso i <> m AndAlso i <> n _
                                        AndAlso j <> K AndAlso j <> l AndAlso j <> m AndAlso j <> n _
                                        AndAlso K <> l AndAlso K <> m AndAlso K <> n _
                                        AndAlso l <> m AndAlso l <> n _
                                        AndAlso m <> n Then
                                            RRP.Add(ReductionResultPattern(i) & "@" & ReductionResultPattern(j) & "@" & ReductionResultPattern(K) & "@" & ReductionResultPattern(l) & "@" & ReductionResultPattern(m) & "@" & ReductionResultPattern(n))
                                        End If

                                    Next n
                                Next m
                            Next l
                        Next K
                    Next j
                Next i
        End Select
        Dim Results As New List(Of String)
        For Each Pattern As String In RRP
            ' Each ordering starts again from the unreduced values, so one ordering never affects
            ' another.
            Dim diffNumeA As Integer = NumeA
            Dim diffDenoA As Integer = DenoA
            Dim diffNumeB As Integer = NumeB
            Dim diffDenoB As Integer = DenoB
            Dim diffNumeC As Integer = NumeC
            Dim diffDenoC As Integer = DenoC
            Dim F() As String
            F = Pattern.Split("@")

            For Each S As String In F
                Select Case S
                    Case "numeA#denoB"
                        ' The GCD is recomputed on the current values. A pair whose shared factor
                        ' an earlier step already removed gets GCD 1, and dividing by 1 leaves
                        ' both numbers unchanged. With NumeA=2, DenoB=4 and DenoC=2, cancelling A
                        ' with B first gives 1 and 2, and the later A-with-C step divides by
                        ' GCD(1,2)=1.
                        Dim C As Integer = GCD(diffNumeA, diffDenoB)
                        diffNumeA \= C
                        diffDenoB \= C
                    Case "numeA#denoC"
                        Dim C As Integer = GCD(diffNumeA, diffDenoC)
                        diffNumeA \= C
                        diffDenoC \= C
                    Case "numeB#denoA"
                        Dim C As Integer = GCD(diffNumeB, diffDenoA)
                        diffNumeB \= C
                        diffDenoA \= C
                    Case "numeB#denoC"
                        Dim C As Integer = GCD(diffNumeB, diffDenoC)
                        diffNumeB \= C
                        diffDenoC \= C
                    Case "numeC#denoA"
                        Dim C As Integer = GCD(diffNumeC, diffDenoA)
                        diffNumeC \= C
                        diffDenoA \= C
                    Case "numeC#denoB"
                        Dim C As Integer = GCD(diffNumeC, diffDenoB)
                        diffNumeC \= C
                        diffDenoB \= C
                End Select
            Next

            ' The result text uses the [a×b×c]/[d×e×f] layout that Calc parses back.
            Results.Add("[" & diffNumeA & "×" & diffNumeB & "×" & diffNumeC & "]" & "/" &
                        "[" & diffDenoA & "×" & diffDenoB & "×" & diffDenoC & "]")
        Next Pattern
        ' Different orderings often end in the same numbers, so duplicates are removed before the
        ' list is returned.
        Return Results.Distinct.ToList

    End Function

    ' 最大公約数
    Public Function GCD(N1 As Integer, N2 As Integer) As Integer
        ' Absolute values are taken so that negative inputs give a positive divisor.
        N1 = Math.Abs(N1)
        N2 = Math.Abs(N2)
        Dim GD As Integer
        ' Tries every candidate from 1 up to the larger value and keeps the last one that divides
        ' both, which is the largest. For example, GCD(12,18) finds 1, 2, 3 and 6 and returns 6.
        ' The loop's running time grows with the larger number.
        For I As Integer = 1 To Math.Max(N1, N2)
            If N1 Mod I = 0 AndAlso N2 Mod I = 0 Then
                GD = I
            End If
        Next
        ' If one input is 0, the other's absolute value is returned, since every candidate divides
        ' 0. If both inputs are 0, the loop never runs and 0 is returned, and dividing by that
        ' result throws DivideByZeroException.
        Return GD
    End Function

    ' 最小公倍数
    Public Function LCM(N1 As Integer, N2 As Integer) As Integer
        ' Multiplication binds tighter than integer division, so N1 * N2 is formed first and then
        ' divided by the GCD. For example, LCM(4,6) is 24 \ 2 = 12.
        Dim LM As Integer = Math.Abs(N1 * N2 \ GCD(N1, N2))
        Return LM
    End Function

    '帯分数を仮分数に直す
    Private Function ConvertToImproperFraction(Fraction As String) As String

        '数値が帯分数化をチェックする
        If Fraction.Contains("&") = False Then

            ' Text without & is returned as it is.
            Return Fraction

        End If

        '帯分数を仮分数に直す
        Dim I As Integer = Fraction.IndexOf("&")
        ' Everything before & is the whole part, and everything after it is the fraction n/d. Both
        ' parts are converted to Integer implicitly, so a missing / or a non-numeric part throws.
        Dim C As Integer = Fraction.Substring(0, I)
        Dim D As String = Fraction.Substring(I + 1)
        I = D.IndexOf("/")
        Dim N As Integer = D.Substring(0, I)
        Dim Dn As Integer = D.Substring(I + 1)
        ' The improper numerator is whole × denominator + numerator, kept over the same
        ' denominator. For example, 2&3/4 gives 2×4+3 = 11, so the result is 11/4.
        Fraction = (C * Dn + N).ToString & "/" & Dn.ToString

        Return Fraction

    End Function
End Class
