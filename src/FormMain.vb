''' <summary>
''' メイン画面。６つのステージとそれぞれの挑戦回数を表示し、選んだステージの問題を作って
''' FormStage を開く。FormStage と HowToCalc はこのフォームの既定のインスタンスを参照する。
''' </summary>
Public Class FormMain

    '選んだステージ（1～6）とその問題
    Public NowStage As Integer
    ''' <summary>
    ''' FormStage and HowToCalc read NowStage and Question through this form's default instance;
    ''' Question is replaced on every stage click.
    ''' </summary>
    Public Question As List(Of String)

    'ステージ名（FormStage のタイトル）。問題数の数字と重ならないよう、半角数字は使わない。
    Public StageTitle() As String = {"分数×分数（約分なし）", "分数×分数（約分あり）", "整数×分数",
                                     "分数×整数", "帯分数のかけ算", "３つの分数のかけ算"}

    '効果音・まるつけの設定
    Public Sound As Boolean
    Public Marutsuke As Boolean

    'ステージごとの挑戦回数（FormStage がステージの終わりに加算し、ChallengeTimes.txt に書く）
    Public ChallengeTimes(5) As Integer

    ''' <summary>
    ''' The buttons get their titles only here, and the file is read only here, so a change to
    ''' ChallengeTimes.txt after startup is not seen.
    ''' </summary>
    Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '挑戦回数の読み込み（"ステージ,回数" の行）
        Dim FilePath As String = Path.Combine(Application.StartupPath, "Parts", "ChallengeTimes.txt")
        ' With no file, every count stays 0.
        If File.Exists(FilePath) Then
            For Each Line As String In File.ReadAllLines(FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim Values As String() = Line.Split(",")
                ' Each line must be two integers, "stage,count", with stage 1 to 6; for example
                ' "6,11" sets ChallengeTimes(5) to 11.
                ChallengeTimes(CInt(Values(0)) - 1) = CInt(Values(1))
            Next
        End If

        ' Title i goes to button i, so StageTitle and StageButtons must list the stages in the
        ' same order.
        For i As Integer = 0 To StageTitle.Length - 1
            StageButtons()(i).Text = StageTitle(i)
        Next
        Sound = ChkSound.Checked : Marutsuke = ChkMarutsuke.Checked
        ShowChallengeTimes()
    End Sub

    'FormStage から戻ったときに挑戦回数を更新する
    Private Sub FormMain_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires on the first Show and on Hide, and only the shown case
        ' refreshes the labels.
        If Visible Then ShowChallengeTimes()
    End Sub

    Private Sub ShowChallengeTimes()
        Dim Lbls As Label() = {LblTimes1, LblTimes2, LblTimes3, LblTimes4, LblTimes5, LblTimes6}
        For i As Integer = 0 To Lbls.Length - 1
            Lbls(i).Text = ChallengeTimes(i) & " 回"
        Next
    End Sub

    Private Function StageButtons() As Button()
        Return {BtnStage1, BtnStage2, BtnStage3, BtnStage4, BtnStage5, BtnStage6}
    End Function

    'ステージの選択：問題を作り、FormStage を開く
    Private Sub BtnStage_Click(sender As Object, e As EventArgs) Handles BtnStage1.Click, BtnStage2.Click, BtnStage3.Click,
                                                                         BtnStage4.Click, BtnStage5.Click, BtnStage6.Click
        ' The clicked button's place in StageButtons gives the stage: BtnStage3 is at index 2, so
        ' NowStage becomes 3.
        NowStage = Array.IndexOf(StageButtons(), sender) + 1
        Select Case NowStage
            Case 1 : Question = New GetQues1().ResultQuestion()
            Case 2 : Question = New GetQues2().ResultQuestion()
            Case 3 : Question = New GetQues3().ResultQuestion()
            Case 4 : Question = New GetQues4().ResultQuestion()
            Case 5 : Question = New GetQues5().ResultQuestion()
            Case 6 : Question = New GetQues6().ResultQuestion()
        End Select
        ' The form is hidden, not closed, so NowStage, Question and the counts stay available to
        ' FormStage.
        Hide()
        FormStage.Show()
    End Sub

    Private Sub ChkSound_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSound.CheckedChanged
        Sound = ChkSound.Checked
    End Sub

    Private Sub ChkMarutsuke_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMarutsuke.CheckedChanged
        Marutsuke = ChkMarutsuke.Checked
    End Sub
End Class
