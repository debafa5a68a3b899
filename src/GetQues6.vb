''' <summary>
''' Builds five questions, each a product of three fractions: two with every factor proper, two
''' whose third factor is improper, and one whose third factor is a mixed number. GetQues fills
''' three lists with nested loops, testing each candidate with GCD, and then draws from them with
''' one Random, removing each pick so that two draws from the same list differ. Each drawn question
''' is rebuilt in one of the six orders of its factors, so the improper or mixed factor can end up
''' in any place.
''' </summary>
Public Class GetQues6

    Private Question As List(Of String) = New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Me.Question
    End Function

    Private Sub GetQues()

        Dim ThreeProper As List(Of String) = New List(Of String) '3つの真分数のかけ算のリスト
        Dim LastImproper As List(Of String) = New List(Of String) '2つの真分数と最後の仮分数のかけ算のリスト
        Dim LastMixed As List(Of String) = New List(Of String) '2つの真分数と最後の帯分数のかけ算のリスト

        ' Caps at 12 the sum of the first numerator and the third denominator in the first set,
        ' and of the first numerator and the second denominator in the other two sets.
        Dim LengthOfFractions As Integer = 12

        For i As Integer = 2 To LengthOfFractions
            For j As Integer = 2 To 9
                For k As Integer = 2 To 9
                    For l As Integer = 2 To 9
                        For m As Integer = 2 To 9
                            ' n stops at 12-i, so an i of 11 or 12 runs no inner loop, while with
                            ' i=2 n may reach 10.
                            For n As Integer = 2 To LengthOfFractions - i

                                ' FL sets which factors are proper, FC1 and FC2 keep the
                                ' numerators and the denominators distinct, FC3 keeps each factor
                                ' reduced, and the last two flags keep the reduced product's terms
                                ' under 10. For 2/3×3/4×4/5 the product 24/60 has GCD 12 and
                                ' reduces to 2/5, so it passes.
                                Dim FL As Boolean = i < j AndAlso k < l AndAlso m < n
                                Dim FC1 As Boolean = i <> k AndAlso k <> m AndAlso m <> i
                                Dim FC2 As Boolean = j <> l AndAlso l <> n AndAlso n <> j
                                Dim FC3 As Boolean = GCD(i, j) = 1 AndAlso GCD(k, l) = 1 AndAlso GCD(m, n) = 1
                                Dim RESULT_NUME As Boolean = i * k * m \ GCD(i * k * m, j * l * n) < 10
                                Dim RESULT_DENO As Boolean = j * l * n \ GCD(i * k * m, j * l * n) < 10

                                If FL AndAlso FC1 AndAlso FC2 AndAlso FC3 AndAlso RESULT_NUME AndAlso RESULT_DENO Then
                                    ThreeProper.Add(i & "/" & j & "×" & k & "/" & l & "×" & m & "/" & n)
                                End If
                            Next
                        Next
                    Next
                Next
            Next
        Next

        ' Same tests as the first set, except that m>n makes the third factor improper, with n at
        ' most 5 and j at most 7; 2/3×3/4×5/2 reduces to 5/4 and qualifies.
        For i As Integer = 1 To LengthOfFractions
            For j As Integer = 2 To 7
                For k As Integer = 2 To 9
                    For l As Integer = 2 To LengthOfFractions - i
                        For m As Integer = 2 To 9
                            For n As Integer = 2 To 5

                                Dim FL As Boolean = i < j AndAlso k < l AndAlso m > n
                                Dim FC1 As Boolean = i <> k AndAlso k <> m AndAlso m <> i
                                Dim FC2 As Boolean = j <> l AndAlso l <> n AndAlso n <> j
                                Dim FC3 As Boolean = GCD(i, j) = 1 AndAlso GCD(k, l) = 1 AndAlso GCD(m, n) = 1
                                Dim RESULT_NUME As Boolean = i * k * m \ GCD(i * k * m, j * l * n) < 10
                                Dim RESULT_DENO As Boolean = j * l * n \ GCD(i * k * m, j * l * n) < 10

                                If FL AndAlso FC1 AndAlso FC2 AndAlso FC3 AndAlso RESULT_NUME AndAlso RESULT_DENO Then
                                    LastImproper.Add(i & "/" & j & "×" & k & "/" & l & "×" & m & "/" & n)
                                End If
                            Next
                        Next
                    Next
                Next
            Next
        Next

        ' Loops and tests are identical to those of the improper set, so each entry here matches
        ' an entry there with its third factor rewritten by ConvertToMixedFraction; 5/2 becomes
        ' 2&1/2.
        For i As Integer = 1 To LengthOfFractions
            For j As Integer = 2 To 7
                For k As Integer = 2 To 9
                    For l As Integer = 2 To LengthOfFractions - i
                        For m As Integer = 2 To 9
                            For n As Integer = 2 To 5

                                Dim FL As Boolean = i < j AndAlso k < l AndAlso m > n
                                Dim FC1 As Boolean = i <> k AndAlso k <> m AndAlso m <> i
                                Dim FC2 As Boolean = j <> l AndAlso l <> n AndAlso n <> j
                                Dim FC3 As Boolean = GCD(i, j) = 1 AndAlso GCD(k, l) = 1 AndAlso GCD(m, n) = 1
                                Dim RESULT_NUME As Boolean = i * k * m \ GCD(i * k * m, j * l * n) < 10
                                Dim RESULT_DENO As Boolean = j * l * n \ GCD(i * k * m, j * l * n) < 10

                                If FL AndAlso FC1 AndAlso FC2 AndAlso FC3 AndAlso RESULT_NUME AndAlso RESULT_DENO Then
                                    LastMixed.Add(i & "/" & j & "×" & k & "/" & l & "×" & ConvertToMixedFraction(m & "/" & n))
                                End If
                            Next
                        Next
                    Next
                Next
            Next
        Next

        Dim r As Random = New Random

        For i As Integer = 0 To 1
            Dim k As Integer = r.Next(0, ThreeProper.Count)
            Dim s As String = ThreeProper(k)
            ThreeProper.RemoveAt(k)

            ' Splitting a drawn entry at the multiplication sign gives exactly three factor
            ' strings, s1 to s3.
            Dim strary() As String = s.Split("×")
            Dim s1 As String = strary(0)
            Dim s2 As String = strary(1)
            Dim s3 As String = strary(2)

            ' n picks one of the 3! = 6 orderings; case 4, for example, puts the third factor
            ' first, followed by the first and then the second.
            Dim n As Integer = r.Next(0, 6)
            Select Case n
                Case 0
                    s = s1 + "×" + s2 + "×" + s3
                Case 1
                    s = s1 + "×" + s3 + "×" + s2
                Case 2
                    s = s2 + "×" + s1 + "×" + s3
                Case 3
                    s = s2 + "×" + s3 + "×" + s1
                Case 4
                    s = s3 + "×" + s1 + "×" + s2
                Case 5
                    s = s3 + "×" + s2 + "×" + s1
            End Select

            Me.Question.Add(s)
        Next

        ' Two more draws come from LastImproper with the same shuffle, so the improper factor need
        ' not stay last.
        For i As Integer = 0 To 1
            Dim k As Integer = r.Next(0, LastImproper.Count)
            Dim s As String = LastImproper(k)
            LastImproper.RemoveAt(k)

            Dim strary() As String = s.Split("×")
            Dim s1 As String = strary(0)
            Dim s2 As String = strary(1)
            Dim s3 As String = strary(2)

            Dim n As Integer = r.Next(0, 6)
            Select Case n
                Case 0
                    s = s1 + "×" + s2 + "×" + s3
                Case 1
                    s = s1 + "×" + s3 + "×" + s2
                Case 2
                    s = s2 + "×" + s1 + "×" + s3
                Case 3
                    s = s2 + "×" + s3 + "×" + s1
                Case 4
                    s = s3 + "×" + s1 + "×" + s2
                Case 5
                    s = s3 + "×" + s2 + "×" + s1
            End Select

            Me.Question.Add(s)
        Next

        ' A single-pass loop that makes one draw from LastMixed. The & inside the mixed factor is
        ' not a split point, so the three-way split still holds.
        For i As Integer = 0 To 0
            Dim k As Integer = r.Next(0, LastMixed.Count)
            Dim s As String = LastMixed(k)
            LastMixed.RemoveAt(k)

            Dim strary() As String = s.Split("×")
            Dim s1 As String = strary(0)
            Dim s2 As String = strary(1)
            Dim s3 As String = strary(2)

            Dim n As Integer = r.Next(0, 6)
            Select Case n
                Case 0
                    s = s1 + "×" + s2 + "×" + s3
                Case 1
                    s = s1 + "×" + s3 + "×" + s2
                Case 2
                    s = s2 + "×" + s1 + "×" + s3
                Case 3
                    s = s2 + "×" + s3 + "×" + s1
                Case 4
                    s = s3 + "×" + s1 + "×" + s2
                Case 5
                    s = s3 + "×" + s2 + "×" + s1
            End Select

            Me.Question.Add(s)
        Next

    End Sub

    ''' <summary>
    ''' A fraction p/q with p&lt;q is returned unchanged; otherwise the result is
    ''' whole&amp;remainder/q, so 9/4 becomes 2&amp;1/4. It is called only on m/n with m&gt;n and
    ''' GCD 1, so the remainder is never 0.
    ''' </summary>
    Private Function ConvertToMixedFraction(ByVal Fraction As String) As String
        Dim Parts As String() = Fraction.Split("/")
        Dim p As Integer = Parts(0)
        Dim q As Integer = Parts(1)

        If p < q Then
            Return Fraction
        Else
            Dim Mixed As Integer = p \ q
            p = p Mod q
            Fraction = Mixed & "&" & p & "/" & q
            Return Fraction
        End If
    End Function

    ''' <summary>
    ''' Keeps the largest i, up to the greater input, that divides both inputs, so GCD(24,60) ends
    ''' at 12; two zeros return 0.
    ''' </summary>
    Function GCD(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        N1 = Math.Abs(N1)
        N2 = Math.Abs(N2)
        Dim greator As Integer = Math.Max(N1, N2)

        Dim result As Integer
        For i As Integer = 1 To greator
            If (N1 Mod i = 0) AndAlso (N2 Mod i = 0) Then
                result = i
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Absolute product divided by the GCD; LCM(6,4) = 24\2 = 12.
    ''' </summary>
    Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Dim result As Integer = Math.Abs(N1 * N2 \ GCD(N1, N2))
        Return result
    End Function

End Class
