''' <summary>
''' 約分したあとの数をメモするキーパッド。FormStage が枠付きの数（TargetLabel）を
''' クリックしたときに開く。ボタンの動きは FormSoftwareKey と同じで、書き込み先だけが違う。
''' </summary>
Public Class FormSK2

    Protected Overrides Sub SetNumber(Number As String)
        FormStage.TargetLabel.Text = Number
    End Sub
End Class
