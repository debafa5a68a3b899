<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormMain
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
        Me.BtnStage1 = New System.Windows.Forms.Button()
        Me.BtnStage2 = New System.Windows.Forms.Button()
        Me.BtnStage3 = New System.Windows.Forms.Button()
        Me.BtnStage4 = New System.Windows.Forms.Button()
        Me.BtnStage5 = New System.Windows.Forms.Button()
        Me.BtnStage6 = New System.Windows.Forms.Button()
        Me.LblTimes1 = New System.Windows.Forms.Label()
        Me.LblTimes2 = New System.Windows.Forms.Label()
        Me.LblTimes3 = New System.Windows.Forms.Label()
        Me.LblTimes4 = New System.Windows.Forms.Label()
        Me.LblTimes5 = New System.Windows.Forms.Label()
        Me.LblTimes6 = New System.Windows.Forms.Label()
        Me.ChkSound = New System.Windows.Forms.CheckBox()
        Me.ChkMarutsuke = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtnStage1
        '
        Me.BtnStage1.Location = New System.Drawing.Point(25, 25)
        Me.BtnStage1.Name = "BtnStage1"
        Me.BtnStage1.Size = New System.Drawing.Size(260, 36)
        Me.BtnStage1.TabIndex = 0
        Me.BtnStage1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStage1.UseVisualStyleBackColor = True
        '
        'LblTimes1
        '
        Me.LblTimes1.Location = New System.Drawing.Point(295, 25)
        Me.LblTimes1.Name = "LblTimes1"
        Me.LblTimes1.Size = New System.Drawing.Size(80, 36)
        Me.LblTimes1.TabIndex = 1
        Me.LblTimes1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnStage2
        '
        Me.BtnStage2.Location = New System.Drawing.Point(25, 70)
        Me.BtnStage2.Name = "BtnStage2"
        Me.BtnStage2.Size = New System.Drawing.Size(260, 36)
        Me.BtnStage2.TabIndex = 2
        Me.BtnStage2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStage2.UseVisualStyleBackColor = True
        '
        'LblTimes2
        '
        Me.LblTimes2.Location = New System.Drawing.Point(295, 70)
        Me.LblTimes2.Name = "LblTimes2"
        Me.LblTimes2.Size = New System.Drawing.Size(80, 36)
        Me.LblTimes2.TabIndex = 3
        Me.LblTimes2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnStage3
        '
        Me.BtnStage3.Location = New System.Drawing.Point(25, 115)
        Me.BtnStage3.Name = "BtnStage3"
        Me.BtnStage3.Size = New System.Drawing.Size(260, 36)
        Me.BtnStage3.TabIndex = 4
        Me.BtnStage3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStage3.UseVisualStyleBackColor = True
        '
        'LblTimes3
        '
        Me.LblTimes3.Location = New System.Drawing.Point(295, 115)
        Me.LblTimes3.Name = "LblTimes3"
        Me.LblTimes3.Size = New System.Drawing.Size(80, 36)
        Me.LblTimes3.TabIndex = 5
        Me.LblTimes3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnStage4
        '
        Me.BtnStage4.Location = New System.Drawing.Point(25, 160)
        Me.BtnStage4.Name = "BtnStage4"
        Me.BtnStage4.Size = New System.Drawing.Size(260, 36)
        Me.BtnStage4.TabIndex = 6
        Me.BtnStage4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStage4.UseVisualStyleBackColor = True
        '
        'LblTimes4
        '
        Me.LblTimes4.Location = New System.Drawing.Point(295, 160)
        Me.LblTimes4.Name = "LblTimes4"
        Me.LblTimes4.Size = New System.Drawing.Size(80, 36)
        Me.LblTimes4.TabIndex = 7
        Me.LblTimes4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnStage5
        '
        Me.BtnStage5.Location = New System.Drawing.Point(25, 205)
        Me.BtnStage5.Name = "BtnStage5"
        Me.BtnStage5.Size = New System.Drawing.Size(260, 36)
        Me.BtnStage5.TabIndex = 8
        Me.BtnStage5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStage5.UseVisualStyleBackColor = True
        '
        'LblTimes5
        '
        Me.LblTimes5.Location = New System.Drawing.Point(295, 205)
        Me.LblTimes5.Name = "LblTimes5"
        Me.LblTimes5.Size = New System.Drawing.Size(80, 36)
        Me.LblTimes5.TabIndex = 9
        Me.LblTimes5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnStage6
        '
        Me.BtnStage6.Location = New System.Drawing.Point(25, 250)
        Me.BtnStage6.Name = "BtnStage6"
        Me.BtnStage6.Size = New System.Drawing.Size(260, 36)
        Me.BtnStage6.TabIndex = 10
        Me.BtnStage6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStage6.UseVisualStyleBackColor = True
        '
        'LblTimes6
        '
        Me.LblTimes6.Location = New System.Drawing.Point(295, 250)
        Me.LblTimes6.Name = "LblTimes6"
        Me.LblTimes6.Size = New System.Drawing.Size(80, 36)
        Me.LblTimes6.TabIndex = 11
        Me.LblTimes6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ChkSound
        '
        Me.ChkSound.AutoSize = True
        Me.ChkSound.Checked = True
        Me.ChkSound.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSound.Location = New System.Drawing.Point(25, 300)
        Me.ChkSound.Name = "ChkSound"
        Me.ChkSound.TabIndex = 12
        Me.ChkSound.Text = "効果音"
        Me.ChkSound.UseVisualStyleBackColor = True
        '
        'ChkMarutsuke
        '
        Me.ChkMarutsuke.AutoSize = True
        Me.ChkMarutsuke.Checked = True
        Me.ChkMarutsuke.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkMarutsuke.Location = New System.Drawing.Point(145, 300)
        Me.ChkMarutsuke.Name = "ChkMarutsuke"
        Me.ChkMarutsuke.TabIndex = 13
        Me.ChkMarutsuke.Text = "まるつけ"
        Me.ChkMarutsuke.UseVisualStyleBackColor = True
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 340)
        Me.Controls.Add(Me.BtnStage1)
        Me.Controls.Add(Me.LblTimes1)
        Me.Controls.Add(Me.BtnStage2)
        Me.Controls.Add(Me.LblTimes2)
        Me.Controls.Add(Me.BtnStage3)
        Me.Controls.Add(Me.LblTimes3)
        Me.Controls.Add(Me.BtnStage4)
        Me.Controls.Add(Me.LblTimes4)
        Me.Controls.Add(Me.BtnStage5)
        Me.Controls.Add(Me.LblTimes5)
        Me.Controls.Add(Me.BtnStage6)
        Me.Controls.Add(Me.LblTimes6)
        Me.Controls.Add(Me.ChkSound)
        Me.Controls.Add(Me.ChkMarutsuke)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.Name = "FormMain"
        Me.Text = "小６分数のかけ算"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtnStage1 As System.Windows.Forms.Button
    Friend WithEvents BtnStage2 As System.Windows.Forms.Button
    Friend WithEvents BtnStage3 As System.Windows.Forms.Button
    Friend WithEvents BtnStage4 As System.Windows.Forms.Button
    Friend WithEvents BtnStage5 As System.Windows.Forms.Button
    Friend WithEvents BtnStage6 As System.Windows.Forms.Button
    Friend WithEvents LblTimes1 As System.Windows.Forms.Label
    Friend WithEvents LblTimes2 As System.Windows.Forms.Label
    Friend WithEvents LblTimes3 As System.Windows.Forms.Label
    Friend WithEvents LblTimes4 As System.Windows.Forms.Label
    Friend WithEvents LblTimes5 As System.Windows.Forms.Label
    Friend WithEvents LblTimes6 As System.Windows.Forms.Label
    Friend WithEvents ChkSound As System.Windows.Forms.CheckBox
    Friend WithEvents ChkMarutsuke As System.Windows.Forms.CheckBox
End Class
