''' <summary>
''' Stage 4 asks "a/b×n". The rules are those of stage 3, so its five questions are turned
''' around: "n×a/b" becomes "a/b×n".
''' </summary>
Public Class GetQues4

    Private Question As List(Of String) = New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Me.Question
    End Function

    Private Sub GetQues()
        For Each Q As String In New GetQues3().ResultQuestion()
            Dim Values As String() = Q.Split("×")
            Question.Add(Values(1) & "×" & Values(0))
        Next
    End Sub

End Class
