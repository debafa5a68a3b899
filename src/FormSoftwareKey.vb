''' <summary>
''' 解答欄（LabelEx）に数を入れるキーパッド。FormStage が TargetLabelEx を決めてから
''' モーダルで開く。打った数は LblInput に表示され、「決定」で解答欄に書き込んで閉じる。
''' </summary>
Public Class FormSoftwareKey

    Private Sub BtnNumber_Click(sender As Object, e As EventArgs) Handles Btn0.Click, Btn1.Click, Btn2.Click, Btn3.Click, Btn4.Click,
                                                                          Btn5.Click, Btn6.Click, Btn7.Click, Btn8.Click, Btn9.Click
        ' Digits are appended on the right, so pressing 1 and then 2 gives "12"; the length has no
        ' limit.
        LblInput.Text &= DirectCast(sender, Button).Text
    End Sub

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        LblInput.Text = ""
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' An empty input writes an empty string.
        SetNumber(LblInput.Text)
        Close()
    End Sub

    '打った数の書き込み先。FormSK2 は約分のメモ用のラベルに書き込む。
    Protected Overridable Sub SetNumber(Number As String)
        ' FormStage must set TargetLabelEx before it opens the keypad.
        FormStage.TargetLabelEx.Text = Number
    End Sub
End Class
