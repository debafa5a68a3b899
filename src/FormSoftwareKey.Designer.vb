<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormSoftwareKey
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LblInput = New System.Windows.Forms.Label()
        Me.Btn0 = New System.Windows.Forms.Button()
        Me.Btn1 = New System.Windows.Forms.Button()
        Me.Btn2 = New System.Windows.Forms.Button()
        Me.Btn3 = New System.Windows.Forms.Button()
        Me.Btn4 = New System.Windows.Forms.Button()
        Me.Btn5 = New System.Windows.Forms.Button()
        Me.Btn6 = New System.Windows.Forms.Button()
        Me.Btn7 = New System.Windows.Forms.Button()
        Me.Btn8 = New System.Windows.Forms.Button()
        Me.Btn9 = New System.Windows.Forms.Button()
        Me.BtnClear = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblInput
        '
        Me.LblInput.BackColor = System.Drawing.SystemColors.Window
        Me.LblInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblInput.Font = New System.Drawing.Font("メイリオ", 15.0!)
        Me.LblInput.Location = New System.Drawing.Point(8, 8)
        Me.LblInput.Name = "LblInput"
        Me.LblInput.Size = New System.Drawing.Size(148, 40)
        Me.LblInput.TabIndex = 0
        Me.LblInput.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Btn7
        '
        Me.Btn7.Location = New System.Drawing.Point(8, 56)
        Me.Btn7.Name = "Btn7"
        Me.Btn7.Size = New System.Drawing.Size(48, 40)
        Me.Btn7.TabIndex = 1
        Me.Btn7.Text = "7"
        Me.Btn7.UseVisualStyleBackColor = True
        '
        'Btn8
        '
        Me.Btn8.Location = New System.Drawing.Point(58, 56)
        Me.Btn8.Name = "Btn8"
        Me.Btn8.Size = New System.Drawing.Size(48, 40)
        Me.Btn8.TabIndex = 2
        Me.Btn8.Text = "8"
        Me.Btn8.UseVisualStyleBackColor = True
        '
        'Btn9
        '
        Me.Btn9.Location = New System.Drawing.Point(108, 56)
        Me.Btn9.Name = "Btn9"
        Me.Btn9.Size = New System.Drawing.Size(48, 40)
        Me.Btn9.TabIndex = 3
        Me.Btn9.Text = "9"
        Me.Btn9.UseVisualStyleBackColor = True
        '
        'Btn4
        '
        Me.Btn4.Location = New System.Drawing.Point(8, 98)
        Me.Btn4.Name = "Btn4"
        Me.Btn4.Size = New System.Drawing.Size(48, 40)
        Me.Btn4.TabIndex = 4
        Me.Btn4.Text = "4"
        Me.Btn4.UseVisualStyleBackColor = True
        '
        'Btn5
        '
        Me.Btn5.Location = New System.Drawing.Point(58, 98)
        Me.Btn5.Name = "Btn5"
        Me.Btn5.Size = New System.Drawing.Size(48, 40)
        Me.Btn5.TabIndex = 5
        Me.Btn5.Text = "5"
        Me.Btn5.UseVisualStyleBackColor = True
        '
        'Btn6
        '
        Me.Btn6.Location = New System.Drawing.Point(108, 98)
        Me.Btn6.Name = "Btn6"
        Me.Btn6.Size = New System.Drawing.Size(48, 40)
        Me.Btn6.TabIndex = 6
        Me.Btn6.Text = "6"
        Me.Btn6.UseVisualStyleBackColor = True
        '
        'Btn1
        '
        Me.Btn1.Location = New System.Drawing.Point(8, 140)
        Me.Btn1.Name = "Btn1"
        Me.Btn1.Size = New System.Drawing.Size(48, 40)
        Me.Btn1.TabIndex = 7
        Me.Btn1.Text = "1"
        Me.Btn1.UseVisualStyleBackColor = True
        '
        'Btn2
        '
        Me.Btn2.Location = New System.Drawing.Point(58, 140)
        Me.Btn2.Name = "Btn2"
        Me.Btn2.Size = New System.Drawing.Size(48, 40)
        Me.Btn2.TabIndex = 8
        Me.Btn2.Text = "2"
        Me.Btn2.UseVisualStyleBackColor = True
        '
        'Btn3
        '
        Me.Btn3.Location = New System.Drawing.Point(108, 140)
        Me.Btn3.Name = "Btn3"
        Me.Btn3.Size = New System.Drawing.Size(48, 40)
        Me.Btn3.TabIndex = 9
        Me.Btn3.Text = "3"
        Me.Btn3.UseVisualStyleBackColor = True
        '
        'Btn0
        '
        Me.Btn0.Location = New System.Drawing.Point(8, 182)
        Me.Btn0.Name = "Btn0"
        Me.Btn0.Size = New System.Drawing.Size(48, 40)
        Me.Btn0.TabIndex = 10
        Me.Btn0.Text = "0"
        Me.Btn0.UseVisualStyleBackColor = True
        '
        'BtnClear
        '
        Me.BtnClear.Location = New System.Drawing.Point(58, 182)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(48, 40)
        Me.BtnClear.TabIndex = 11
        Me.BtnClear.Text = "クリア"
        Me.BtnClear.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(108, 182)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(48, 40)
        Me.BtnOK.TabIndex = 12
        Me.BtnOK.Text = "決定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'FormSoftwareKey
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(164, 232)
        Me.Controls.Add(Me.LblInput)
        Me.Controls.Add(Me.Btn7)
        Me.Controls.Add(Me.Btn8)
        Me.Controls.Add(Me.Btn9)
        Me.Controls.Add(Me.Btn4)
        Me.Controls.Add(Me.Btn5)
        Me.Controls.Add(Me.Btn6)
        Me.Controls.Add(Me.Btn1)
        Me.Controls.Add(Me.Btn2)
        Me.Controls.Add(Me.Btn3)
        Me.Controls.Add(Me.Btn0)
        Me.Controls.Add(Me.BtnClear)
        Me.Controls.Add(Me.BtnOK)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "FormSoftwareKey"
        Me.ShowInTaskbar = False
        Me.Text = "数を入れる"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblInput As System.Windows.Forms.Label
    Friend WithEvents Btn0 As System.Windows.Forms.Button
    Friend WithEvents Btn1 As System.Windows.Forms.Button
    Friend WithEvents Btn2 As System.Windows.Forms.Button
    Friend WithEvents Btn3 As System.Windows.Forms.Button
    Friend WithEvents Btn4 As System.Windows.Forms.Button
    Friend WithEvents Btn5 As System.Windows.Forms.Button
    Friend WithEvents Btn6 As System.Windows.Forms.Button
    Friend WithEvents Btn7 As System.Windows.Forms.Button
    Friend WithEvents Btn8 As System.Windows.Forms.Button
    Friend WithEvents Btn9 As System.Windows.Forms.Button
    Friend WithEvents BtnClear As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
End Class
