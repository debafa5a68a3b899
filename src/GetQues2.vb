''' <summary>
''' Builds five fraction-multiplication questions, one of each of five kinds in a fixed order. The
''' kinds are cancelling between the first denominator and the second numerator, cancelling between
''' the first numerator and the second denominator, cancelling on both diagonals, a hundredths pair
''' with 25, 50 or 75, and a product that is a whole number. The constructor fills the list. GetQues
''' enumerates i/j×k/l into five local lists, testing each candidate with GCD, and then draws one
''' question from each list.
''' </summary>
Public Class GetQues2

    Private Question As List(Of String) = New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Me.Question
    End Function

    Private Sub GetQues()

        Dim r As Random = New Random

        Dim ReduceDenoANumeB As List(Of String) = New List(Of String)
        Dim ReduceNumeADenoB As List(Of String) = New List(Of String)
        Dim ReduceHundredths As List(Of String) = New List(Of String)
        Dim ReduceBoth As List(Of String) = New List(Of String)
        Dim WholeProduct As List(Of String) = New List(Of String)

        For i As Integer = 1 To 9
            For j As Integer = 2 To 18
                For k As Integer = 1 To 9
                    For l As Integer = 2 To 18
                        ' FB and FD are the product's numerator and denominator in lowest terms;
                        ' for 1/4×2/3 the product 2/12 has GCD 2, so FB is 1 and FD is 6.
                        Dim FB As Integer = i * k \ GCD(i * k, j * l)
                        Dim FD As Integer = j * l \ GCD(i * k, j * l)
                        ' Only j and k share a factor; 1/4×2/3 qualifies because GCD(4,2) is 2 and
                        ' its FD of 6 is under 30.
                        If i < j AndAlso GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) = 1 AndAlso GCD(j, k) <> 1 AndAlso j <> l AndAlso j < 10 AndAlso k < 10 AndAlso FD < 30 Then
                            ReduceDenoANumeB.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                        If i < j AndAlso GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) <> 1 AndAlso GCD(j, k) = 1 AndAlso j <> l AndAlso i < 10 AndAlso l < 10 AndAlso FD < 30 Then
                            ReduceNumeADenoB.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                        If i < j AndAlso GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) <> 1 AndAlso GCD(j, k) <> 1 AndAlso j <> l Then
                            ReduceBoth.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                        ' These tests read only i and l, so each pair is added once per j,k
                        ' combination and every pair repeats equally often. GCD(i,100)=1 together
                        ' with a factor shared by i and l leaves i as 3, 7 or 9; for i=3 and l=6
                        ' the question 3/100×25/6 cancels to 1/8.
                        If i < l AndAlso i < 10 AndAlso l < 15 AndAlso GCD(i, l) <> 1 AndAlso GCD(i, 100) = 1 AndAlso GCD(25, l) = 1 Then
                            ReduceHundredths.Add(i & "/100" & "×25/" & l)
                            ' Each pair is also stored with its factors swapped, so the hundredths
                            ' fraction can come first or second.
                            ReduceHundredths.Add("25/" & l & "×" & i & "/100")
                        End If
                        If i < l AndAlso i < 10 AndAlso l < 19 AndAlso GCD(i, l) <> 1 AndAlso GCD(i, 100) = 1 AndAlso GCD(50, l) = 1 Then
                            ReduceHundredths.Add(i & "/100" & "×50/" & l)
                            ReduceHundredths.Add("50/" & l & "×" & i & "/100")
                        End If
                        If i < l AndAlso i < 10 AndAlso l < 15 AndAlso GCD(i, l) <> 1 AndAlso GCD(i, 100) = 1 AndAlso GCD(75, l) = 1 Then
                            ReduceHundredths.Add(i & "/100" & "×75/" & l)
                            ReduceHundredths.Add("75/" & l & "×" & i & "/100")
                        End If
                        ' FD=1 means the product is a whole number and FB<>1 excludes a product of
                        ' 1; the first fraction may be improper, as in 9/2×2/3 = 3.
                        If GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) <> 1 AndAlso GCD(j, k) <> 1 AndAlso FD = 1 AndAlso FB <> 1 Then
                            WholeProduct.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                    Next
                Next
            Next
        Next

        Dim Q1 As Integer = r.Next(0, ReduceDenoANumeB.Count)
        Question.Add(ReduceDenoANumeB(Q1))
        ReduceDenoANumeB.RemoveAt(Q1)
        Dim Q2 As Integer = r.Next(0, ReduceNumeADenoB.Count)
        Question.Add(ReduceNumeADenoB(Q2))
        ReduceNumeADenoB.RemoveAt(Q2)
        Dim Q3 As Integer = r.Next(0, ReduceBoth.Count)
        Question.Add(ReduceBoth(Q3))
        ReduceBoth.RemoveAt(Q3)
        Dim Q4 As Integer = r.Next(0, ReduceHundredths.Count)
        Question.Add(ReduceHundredths(Q4))
        ReduceHundredths.RemoveAt(Q4)
        Dim Q5 As Integer = r.Next(0, WholeProduct.Count)
        Question.Add(WholeProduct(Q5))
        WholeProduct.RemoveAt(Q5)

    End Sub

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

    Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Dim result As Integer = Math.Abs(N1 * N2 \ GCD(N1, N2))
        Return result
    End Function

End Class
