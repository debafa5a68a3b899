''' <summary>
''' Builds five random multiplication questions, each two proper fractions with single-digit terms,
''' as text such as "1/2×3/5". The constructor runs GetQues at once, so the list is full before
''' ResultQuestion returns it. GetQues lists every qualifying pair using GCD and then draws five
''' distinct ones.
''' </summary>
Public Class GetQues1

    Private Question As List(Of String) = New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Me.Question
    End Function

    Private Sub GetQues()

        Dim r As Random = New Random

        Dim NoReduce As List(Of String) = New List(Of String)

        For i As Integer = 1 To 9
            For j As Integer = 2 To 9
                For k As Integer = 1 To 9
                    For l As Integer = 2 To 9
                        ' Both fractions are reduced and neither cross pair (i,l) nor (j,k) shares
                        ' a factor, so the product needs no cancelling; 2/3×3/4 fails because
                        ' GCD(3,3) is 3.
                        If i < j AndAlso GCD(i, j) = 1 AndAlso k < l AndAlso GCD(k, l) = 1 AndAlso GCD(i, l) = 1 AndAlso GCD(j, k) = 1 AndAlso j <> l Then
                            NoReduce.Add(i & "/" & j & "×" & k & "/" & l)
                        End If
                    Next
                Next
            Next
        Next

        Dim b As Integer
        For a As Integer = 1 To 5
            b = r.Next(0, NoReduce.Count)
            Question.Add(NoReduce(b))
            NoReduce.RemoveAt(b)
        Next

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
