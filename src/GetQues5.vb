''' <summary>
''' Builds five multiplication questions in which mixed numbers appear, written as
''' whole&amp;numerator/denominator. GetQues enumerates i/j×k/l into nine lists: the improper
''' fraction sits first, last or in both places, and each placement is split into a plain set with
''' no cross cancelling, a Reduce set and a Whole set. After filling the lists it reseeds the
''' generator. It then takes one plain question for each placement, followed by one Reduce and one
''' Whole question from a pair of lists chosen by a. ConvertToMixedFraction turns each improper side
''' into mixed form just before the question is stored.
''' </summary>
Public Class GetQues5

    Private Question As List(Of String) = New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    ''' <summary>
    ''' Returns the stored list itself, not a copy. Questions 1 to 3 come from FirstMixed, LastMixed
    ''' and BothMixed in that order.
    ''' </summary>
    Public Function ResultQuestion() As List(Of String)
        Return Me.Question
    End Function

    Private Sub GetQues()

        Dim r As Random = New Random

        Dim FirstMixed As List(Of String) = New List(Of String)
        Dim FirstMixedReduce As List(Of String) = New List(Of String)
        Dim FirstMixedWhole As List(Of String) = New List(Of String)

        Dim LastMixed As List(Of String) = New List(Of String)
        Dim LastMixedReduce As List(Of String) = New List(Of String)
        Dim LastMixedWhole As List(Of String) = New List(Of String)

        Dim BothMixed As List(Of String) = New List(Of String)
        Dim BothMixedReduce As List(Of String) = New List(Of String)
        Dim BothMixedWhole As List(Of String) = New List(Of String)

        For i As Integer = 1 To 29
            For j As Integer = 2 To 10
                For k As Integer = 1 To 29
                    For l As Integer = 2 To 10
                        ' FB and FD are the product's numerator and denominator in lowest terms;
                        ' they limit the answer's size, and FD=1 marks a whole-number product.
                        Dim FB As Integer = i * k \ GCD(i * k, j * l)
                        Dim FD As Integer = j * l \ GCD(i * k, j * l)
                        ' The first fraction is improper with a whole part under 10 and the second
                        ' is proper. Both are reduced, the denominators differ, and no cross pair
                        ' shares a factor. The reduced numerator stays under 50 and the
                        ' denominator under 30.
                        If i > j AndAlso i \ j < 10 AndAlso GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) = 1 AndAlso GCD(j, k) = 1 AndAlso j <> l AndAlso FB < 50 AndAlso FD < 30 Then
                            FirstMixed.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                        ' Same bounds as the test above, but at least one cross pair shares a
                        ' factor, and FD then decides the list. For 5/2×4/5, GCD(5,5) is 5 and the
                        ' product 20/10 is 2, so FD is 1 and the question goes to FirstMixedWhole.
                        If i > j AndAlso i \ j < 10 AndAlso GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso (GCD(i, l) <> 1 OrElse GCD(j, k) <> 1) AndAlso j <> l AndAlso FB < 50 AndAlso FD < 30 Then
                            If FD <> 1 Then
                                FirstMixedReduce.Add(i & "/" & j & "×" & k & "/" & l)
                            Else
                                FirstMixedWhole.Add(i & "/" & j & "×" & k & "/" & l)
                            End If
                        End If

                        ' Mirror of the FirstMixed test: the first fraction is proper and the
                        ' second is improper with a whole part under 10.
                        If i < j AndAlso GCD(i, j) = 1 AndAlso k > l AndAlso k \ l < 10 AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) = 1 AndAlso GCD(j, k) = 1 AndAlso j <> l AndAlso FB < 50 AndAlso FD < 30 Then
                            LastMixed.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                        If i < j AndAlso GCD(i, j) = 1 AndAlso k > l AndAlso k \ l < 10 AndAlso GCD(k, l) = 1 AndAlso (GCD(i, l) <> 1 OrElse GCD(j, k) <> 1) AndAlso j <> l AndAlso FB < 50 AndAlso FD < 30 Then
                            If FD <> 1 Then
                                LastMixedReduce.Add(i & "/" & j & "×" & k & "/" & l)
                            Else
                                LastMixedWhole.Add(i & "/" & j & "×" & k & "/" & l)
                            End If
                        End If

                        ' Both fractions are improper, each with a whole part under 10, and no
                        ' cross pair cancels.
                        If i > j AndAlso i \ j < 10 AndAlso GCD(i, j) = 1 AndAlso k > l AndAlso k \ l < 10 AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) = 1 AndAlso GCD(j, k) = 1 AndAlso j <> l AndAlso FB < 50 AndAlso FD < 30 Then
                            BothMixed.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                        If i > j AndAlso i \ j < 10 AndAlso GCD(i, j) = 1 AndAlso k > l AndAlso k \ l < 10 AndAlso GCD(k, l) = 1 AndAlso (GCD(i, l) <> 1 OrElse GCD(j, k) <> 1) AndAlso j <> l AndAlso FB < 50 AndAlso FD < 30 Then
                            If FD <> 1 Then
                                BothMixedReduce.Add(i & "/" & j & "×" & k & "/" & l)
                            Else
                                BothMixedWhole.Add(i & "/" & j & "×" & k & "/" & l)
                            End If
                        End If

                    Next
                Next
            Next
        Next

        Dim s As String = Regex.Replace(DateTime.Now.ToLongTimeString(), "\D", "")
        ' All digits of the time string (hours, minutes and seconds, also where the format ends
        ' with AM or PM) feed the seed, so instances built within the same second draw the same set.
        r = New Random(CInt(s))
        ' a picks which of three pairings supplies questions 4 and 5; each pairing joins a Reduce
        ' list and a Whole list of different placements.
        Dim a As Integer = r.Next(0, 3)

        Dim b As Integer = r.Next(0, FirstMixed.Count)
        ' Splitting at the multiplication sign gives the two fraction strings, and each is
        ' converted on its own so a proper side stays unchanged; 7/3×2/5 becomes 2&1/3×2/5.
        Dim Q1 As String() = FirstMixed(b).Split("×")
        Q1(0) = ConvertToMixedFraction(Q1(0))
        Q1(1) = ConvertToMixedFraction(Q1(1))
        Me.Question.Add(Q1(0) + "×" + Q1(1))

        b = r.Next(0, LastMixed.Count)
        Dim Q2 As String() = LastMixed(b).Split("×")
        Q2(0) = ConvertToMixedFraction(Q2(0))
        Q2(1) = ConvertToMixedFraction(Q2(1))
        Me.Question.Add(Q2(0) + "×" + Q2(1))

        b = r.Next(0, BothMixed.Count)
        Dim Q3 As String() = BothMixed(b).Split("×")
        Q3(0) = ConvertToMixedFraction(Q3(0))
        Q3(1) = ConvertToMixedFraction(Q3(1))
        Me.Question.Add(Q3(0) + "×" + Q3(1))

        ' Case 0 gives first-mixed cancelling and both-mixed whole, case 1 gives last-mixed
        ' cancelling and first-mixed whole, and case 2 gives both-mixed cancelling and last-mixed
        ' whole.
        Select Case a
            Case 0
                b = r.Next(0, FirstMixedReduce.Count)
                Dim Q4 As String() = FirstMixedReduce(b).Split("×")
                Q4(0) = ConvertToMixedFraction(Q4(0))
                Q4(1) = ConvertToMixedFraction(Q4(1))
                Me.Question.Add(Q4(0) + "×" + Q4(1))

                b = r.Next(0, BothMixedWhole.Count)
                Dim Q5 As String() = BothMixedWhole(b).Split("×")
                Q5(0) = ConvertToMixedFraction(Q5(0))
                Q5(1) = ConvertToMixedFraction(Q5(1))
                Me.Question.Add(Q5(0) + "×" + Q5(1))
            Case 1
                b = r.Next(0, LastMixedReduce.Count)
                Dim Q4 As String() = LastMixedReduce(b).Split("×")
                Q4(0) = ConvertToMixedFraction(Q4(0))
                Q4(1) = ConvertToMixedFraction(Q4(1))
                Me.Question.Add(Q4(0) + "×" + Q4(1))

                b = r.Next(0, FirstMixedWhole.Count)
                Dim Q5 As String() = FirstMixedWhole(b).Split("×")
                Q5(0) = ConvertToMixedFraction(Q5(0))
                Q5(1) = ConvertToMixedFraction(Q5(1))
                Me.Question.Add(Q5(0) + "×" + Q5(1))
            Case 2
                b = r.Next(0, BothMixedReduce.Count)
                Dim Q4 As String() = BothMixedReduce(b).Split("×")
                Q4(0) = ConvertToMixedFraction(Q4(0))
                Q4(1) = ConvertToMixedFraction(Q4(1))
                Me.Question.Add(Q4(0) + "×" + Q4(1))

                b = r.Next(0, LastMixedWhole.Count)
                Dim Q5 As String() = LastMixedWhole(b).Split("×")
                Q5(0) = ConvertToMixedFraction(Q5(0))
                Q5(1) = ConvertToMixedFraction(Q5(1))
                Me.Question.Add(Q5(0) + "×" + Q5(1))
        End Select

    End Sub

    ''' <summary>
    ''' Expects p/q with integer parts. A proper fraction is returned unchanged; otherwise 7/3 gives
    ''' a whole part of 2 and a remainder of 1, producing 2&amp;1/3. Every improper fraction passed
    ''' in here is reduced with a denominator of at least 2, so the remainder is never 0.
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
    ''' Tries every number from 1 to the larger input and keeps the last common divisor, which is
    ''' the greatest; GCD(12,18) ends at 6. Two zero inputs skip the loop and return 0, and GCD(n,0)
    ''' returns n.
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

    Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        ' Divides the absolute product by the GCD; LCM(4,6) is 24\2 = 12.
        Dim result As Integer = Math.Abs(N1 * N2 \ GCD(N1, N2))
        Return result
    End Function

End Class
