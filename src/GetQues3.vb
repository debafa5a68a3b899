Public Class GetQues3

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
        Dim Reduce As List(Of String) = New List(Of String)

        For n As Integer = 2 To 9
            For a As Integer = 1 To 9
                For b As Integer = 2 To 9
                    ' The fraction is proper and reduced, and b does not divide n, so the product
                    ' is never a whole number, e.g. 2 × 3/4 = 3/2.
                    If a < b AndAlso GCD(a, b) = 1 AndAlso n Mod b <> 0 Then
                        If GCD(n, b) = 1 Then
                            NoReduce.Add(n & "×" & a & "/" & b)
                        Else
                            Reduce.Add(n & "×" & a & "/" & b)
                        End If
                    End If
                Next
            Next
        Next

        ' Two questions where n and b do not cancel, then three where they do. Each pick is
        ' removed, so the five are distinct.
        Dim b1 As Integer
        For i As Integer = 1 To 5
            Dim L As List(Of String) = If(i <= 2, NoReduce, Reduce)
            b1 = r.Next(0, L.Count)
            Question.Add(L(b1))
            L.RemoveAt(b1)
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

End Class
