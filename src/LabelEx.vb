''' <summary>
''' 解答欄に使うラベル。CustomBorderColor の色で枠を描く。
''' FormStage はこの枠（シアン）で入力欄であることを示す。
''' </summary>
Public Class LabelEx
    Inherits Label

    Public Property CustomBorderColor As Color = Color.Empty

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Color.Empty, the default, draws no border; any other colour adds a solid one-pixel frame
        ' over the normal label painting.
        If CustomBorderColor <> Color.Empty Then
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, CustomBorderColor, ButtonBorderStyle.Solid)
        End If
    End Sub
End Class
