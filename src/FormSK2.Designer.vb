<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormSK2
    Inherits FormSoftwareKey

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'FormSK2
        '
        Me.Name = "FormSK2"
        Me.Text = "約分した数"
        Me.ResumeLayout(False)

    End Sub

End Class
