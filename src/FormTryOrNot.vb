''' <summary>
''' ステージ終了時の確認ダイアログ。FormStage が LblMsg に得点を書き、はい／いいえの
''' DialogResult（Yes / No）で続けるかどうかを受け取る。
''' </summary>
Public Class FormTryOrNot

End Class
