' Runs one stage of a fraction multiplication drill. It sizes the window for the stage, draws each
' question from FormMain's list as boxed numbers inside PicQuestionArea, and leads the learner
' through the solution one step (phase) per row. SetQuestion asks HowToCalc for each step's advice
' and expected answer. BtnNext_Click then lays out empty LabelEx input boxes shaped like that
' answer and adds the step's advice, and Judge rebuilds the learner's entries as a string in the
' same notation and compares them. A correct step freezes the row with DiscardLabelEx, marks
' cancellable pairs with PutReductionMarks and moves down a row; the final step of the final
' question records the score. NextXL and YL form a shared drawing cursor that every Set* layout
' routine reads and advances, so the routines must run one after another.
Imports System.Drawing.Drawing2D

Public Class FormStage

    '問題と答えのリスト
    Private NowStage As Integer = FormMain.NowStage
    ''' <summary>
    ''' Question strings for this stage, taken from FormMain in SelectStage. SetQuestion reads them
    ''' in order through QNmbr, and the layout routines split them on "×", "/" and "&amp;".
    ''' </summary>
    Private Question As List(Of String)
    Private Answer As New List(Of String)

    '問題のカウント
    Private QNmbr As Integer
    ''' <summary>
    ''' Question.Count as read in SelectStage. Once QNmbr reaches it and that question's last step
    ''' is judged correct, the score is written and the stage ends.
    ''' </summary>
    Private LastQuestionNmbr As Integer

    '問題１問中のフェーズ
    Private Phase As Integer
    ''' <summary>
    ''' Number of solution steps in the current question, equal to RightAnswer.Count. When Phase
    ''' equals this, the step being judged is the final one.
    ''' </summary>
    Private LastPhase As Integer

    '正答数・誤答数
    Private AnsCount As Integer
    ''' <summary>
    ''' AnsCount above counts every Judge press, right or wrong, and this field counts only the
    ''' wrong ones. Neither is reset between questions, so the final score covers the whole stage.
    ''' </summary>
    Private IncorrectAnsCount As Integer

    '問題の履歴
    Private History As New List(Of String)

    '問題を保存する際に使用する変数
    Private HistoryPaintData As New List(Of String)

    'アドバイス欄の保存形式
    Private AdvicePaintData As New List(Of String)

    ''' <summary>
    ''' Advice text for each step of the current question, one entry per phase, read as Advice(Phase
    ''' - 1).
    ''' </summary>
    Private Advice As New List(Of String)
    ''' <summary>
    ''' Advice lines shown so far for this question. BtnNext_Click appends one per step, and the
    ''' whole list is rendered again into AdvicePaintData each time.
    ''' </summary>
    Private ThisAdvice As New List(Of String)
    ''' <summary>
    ''' Expected answer for each step, indexed by Phase - 1. An entry may hold alternatives joined
    ''' by "Or"; the part before the first "Or" decides which box layout is drawn.
    ''' </summary>
    Private RightAnswer As New List(Of String)

    '大きさ等を決定するための変数
    Private Const Blk As String = "ð", Gry As String = "ñ", Blu As String = "ò", Red As String = "ó", Grn As String = "ô", Yel As String = "õ"
    ''' <summary>
    ''' X position for the next box or sign. Each layout routine advances it by the width it used,
    ''' so the next routine starts where the last one ended.
    ''' </summary>
    Private NextXL As Integer
    ''' <summary>
    ''' Baseline y of the current row. Whole numbers and signs sit at YL, numerators at YL - HS \ 2
    ''' and denominators at YL + HS \ 2, which is 20 px above and below with HS = 40.
    ''' </summary>
    Private YL As Integer
    ''' <summary>
    ''' Box widths for numbers of one, two and three digits. Every layout routine picks one by text
    ''' length, so a longer number gets no size from those Select Case blocks.
    ''' </summary>
    Public WS As Integer = 28, WW As Integer = 42, WT As Integer = 52
    ''' <summary>
    ''' HS is the height of every number box. WA and HA are the width and height of an operator or
    ''' "=" label.
    ''' </summary>
    Private HS As Integer = 40, WA As Integer = 24, HA As Integer = 40
    ''' <summary>
    ''' NFnt is used for numbers, both in input boxes and in the plain labels DiscardLabelEx
    ''' creates. SFnt is used for the "×", "÷" and "=" signs.
    ''' </summary>
    Dim NFnt As New Font("メイリオ", 15), SFnt As New Font("メイリオ", 16)

    'アドバイス表示用の変数
    Private Const LFU As Single = 22, LFH As Single = 11    'LFU → アドバイスの行送り、LFH → 問題選択の行送り
    ''' <summary>
    ''' OY is the vertical offset used when painting advice, either zero or negative. MaxOY is the
    ''' offset that shows the bottom of the content; it is negative only when the content is taller
    ''' than PicAdvice.
    ''' </summary>
    Private MaxOY As Single, OY As Single
    ''' <summary>
    ''' Working copy of the scroll bar value while one wheel step is clamped.
    ''' </summary>
    Private MouseValue As Integer

    '選択するキーを用いた変数
    Private EqXL As Integer
    ''' <summary>
    ''' Input box that was last left-clicked. It is set just before FormSoftwareKey is shown
    ''' modally, and it is public so code outside this form can reach the box being edited.
    ''' </summary>
    Public TargetLabelEx As LabelEx
    ''' <summary>
    ''' Bordered label that was last clicked. It is set just before FormSK2 is shown modally and is
    ''' public for the same reason.
    ''' </summary>
    Public TargetLabel As Label

    ''' <summary>
    ''' Vertical distance between solution rows. Judge moves YL down by this after each correct step
    ''' that is not the last, and FormSet sizes PicQuestionArea in multiples of it.
    ''' </summary>
    Private RowMovementAmount As Integer = 82
    ''' <summary>
    ''' Top margin of the first row. FormSet also counts it twice in the height of PicQuestionArea.
    ''' </summary>
    Private UpperMargin As Integer = 30

    ''' <summary>
    ''' Texts of the boxes in the row just finished, keyed by control Name such as "NumeA". A
    ''' right-click on a new box copies back the value of the box with the same name from that row.
    ''' </summary>
    Private PreviousLabelExText As New Dictionary(Of String, String)

    'フォームサイズ等の設定
    Private Sub FormStage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clearing first leaves LblBlink as the only label in the question area, before FormSet
        ' sizes and centres it.
        ResetControls()

        ' StageTitle is indexed from zero while stages are numbered from one, so stage 3 reads
        ' StageTitle(2).
        Me.Text = FormMain.StageTitle(NowStage - 1)
        FormSet()
        SelectStage()
        ' With BtnJudge as AcceptButton, pressing Enter submits the current step.
        Me.AcceptButton = BtnJudge    'エンターキーを答え合わせボタンと連動
    End Sub

    Private Sub FormStage_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Every resize snaps this form back to FormMain's top-left corner, so the two windows stay
        ' stacked.
        Me.Left = FormMain.Left
        Me.Top = FormMain.Top
    End Sub

    'ボタンなどのコントロールのリセット
    Private Sub ResetControls()
        ' Sets the idle state between questions, where only the question button can be used.
        BtnQuestion.Enabled = True
        BtnQuestion.Select()
        BtnNext.Enabled = False
        BtnJudge.Enabled = False
        ' Clears the circle picture that Judge may have shown after the previous question.
        If PicQuestionArea.Image IsNot Nothing Then PicQuestionArea.Image = Nothing

        '問題欄のコントロールを削除
        Dim Lbl As New List(Of Label)
        ' Labels are collected first and removed afterwards, because removing from Controls while
        ' enumerating it would change the collection mid-loop. LblBlink is kept.
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is Label AndAlso c IsNot LblBlink Then Lbl.Add(c)
        Next
        For Each l As Label In Lbl
            PicQuestionArea.Controls.Remove(l)
        Next

        'アドバイス欄のリセット
        Advice = New List(Of String)
        ThisAdvice = New List(Of String)
        AdvicePaintData = New List(Of String)
        OY = 0
        ' A positive MaxOY marks the advice as fitting the panel. The scroll handlers have nothing
        ' to scroll until SetVSBAdvice makes it negative.
        MaxOY = PicAdvice.Height
        PicAdvice.Invalidate()
        VSBAdvice.Value = 0 : VSBAdvice.Enabled = False
    End Sub


    'フォームの設定
    Private Sub FormSet()
        ' The layout is fixed in code: three 90×33 buttons in a row, 20 px apart and 25 px from
        ' the top-left corner.
        BtnQuestion.Size = New Size(90, 33) : BtnNext.Size = New Size(90, 33) : BtnJudge.Size = New Size(90, 33)
        Dim LtMarginSize As Integer = 25
        Dim UpMarginSize As Integer = 25

        'ボタンの設定
        BtnQuestion.Location = New Point(LtMarginSize, UpMarginSize)
        BtnNext.Location = New Point(BtnQuestion.Location.X + BtnQuestion.Width + 20, BtnQuestion.Location.Y)
        BtnJudge.Location = New Point(BtnNext.Location.X + BtnNext.Width + 20, BtnNext.Location.Y)

        'PicQuestionAreaのサイズ決定
        Dim WidthSize As Integer
        ' Stage 6 shows three fractions per row, so its width is 13 one-digit widths (13 × 28 =
        ' 364 px) instead of 11 (308 px).
        Select Case NowStage
            Case 6
                WidthSize = WS * 13
            Case Else
                WidthSize = WS * 11
        End Select
        Dim HeightSize As Integer
        ' Height is two top margins plus one RowMovementAmount per row the stage needs. Stages 2
        ' and 6 get 60 + 4 × 82 = 388 px, stage 5 gets 470 px, and the others 306 px.
        Select Case NowStage
            Case 2, 6
                HeightSize = UpperMargin * 2 + RowMovementAmount * 4
            Case 5
                HeightSize = UpperMargin * 2 + RowMovementAmount * 5
            Case Else
                HeightSize = UpperMargin * 2 + RowMovementAmount * 3
        End Select

        'PicQuestionAreaの設定
        PicQuestionArea.BackColor = SystemColors.Window
        PicQuestionArea.Size = New Size(WidthSize, HeightSize)
        PicQuestionArea.Location = New Point(BtnQuestion.Location.X, BtnQuestion.Location.Y + BtnQuestion.Height + 24)
        PicQuestionArea.BorderStyle = BorderStyle.FixedSingle

        '問題数の設定
        LblProgress.AutoSize = False
        LblProgress.Size = New Size(40, 16)
        ' Right-aligned with the question area and placed directly above it.
        LblProgress.Location = New Point(PicQuestionArea.Location.X + PicQuestionArea.Width - LblProgress.Width, PicQuestionArea.Location.Y - LblProgress.Height)
        LblProgress.BringToFront() : LblProgress.Text = ""

        LblAdvice.Location = New Point(PicQuestionArea.Location.X + PicQuestionArea.Width + 10, PicQuestionArea.Location.Y - LblAdvice.Height)

        ' PicAdvice のサイズ・位置を設定
        PicAdvice.Location = New Point(LblAdvice.Location.X, LblAdvice.Location.Y + LblAdvice.Height)
        ' The advice panel has the same height as the question area and sits 10 px to its right,
        ' under LblAdvice.
        PicAdvice.Size = New Size(400, PicQuestionArea.Height)
        PicAdvice.BackColor = SystemColors.Window
        PicAdvice.BorderStyle = BorderStyle.FixedSingle
        ' The scroll bar sits inside PicAdvice's right edge with a 1 px inset. It stays disabled
        ' until SetVSBAdvice finds the advice taller than the panel.
        VSBAdvice.Location = New Point(PicAdvice.Location.X + PicAdvice.Width - VSBAdvice.Width - 1, PicAdvice.Location.Y + 1)
        VSBAdvice.Size = New Size(VSBAdvice.Width, PicAdvice.Height - 2)
        VSBAdvice.Enabled = False

        '最後に、フォーム全体のサイズと境界線を設定
        Me.ClientSize = New Size(PicAdvice.Location.X + PicAdvice.Width + LtMarginSize, PicAdvice.Location.Y + PicAdvice.Height + UpMarginSize)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle

        'LblBlinkの設定
        LblBlink.Font = New Font("メイリオ", 12)
        LblBlink.Text = "「問題」ボタンを" & vbCrLf & "クリックしてください。"
        LblBlink.BackColor = SystemColors.Window : LblBlink.ForeColor = Color.Blue
        ' Centring uses LblBlink's current size, so its font and text are set first.
        LblBlink.Location = New Point((PicQuestionArea.Width - LblBlink.Width) \ 2, (PicQuestionArea.Height - LblBlink.Height) \ 2)

        'タイマーの設定
        Timer.Interval = 1000
        ' The handler is attached here rather than with Handles, so calling FormSet a second time
        ' would attach it again and toggle the label twice per tick.
        AddHandler Timer.Tick, AddressOf Timer_Tick
        ' With a 1000 ms interval the hint toggles once a second until SetQuestion stops the
        ' timer.
        Timer.Start()
    End Sub

    'FormMainの問題リストを取得し、問題数をタイトルに表示する。
    Public Sub SelectStage()
        Question = FormMain.Question
        ' The question count limits how many times SetQuestion can run before the stage ends.
        LastQuestionNmbr = Question.Count

        ' The count is added only if its digits do not already appear anywhere in the title. With
        ' 10 questions, "［10 問］" is added once, and a later call finds "10" and skips.
        If Text.IndexOf(LastQuestionNmbr.ToString) = -1 Then
            Text = Text + "［" + LastQuestionNmbr.ToString + " 問］"
        End If
    End Sub


    ''' <summary>
    ''' Switching between an empty text and the prompt makes LblBlink blink. SetQuestion stops the
    ''' timer and hides the label.
    ''' </summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        '「問題」ボタンを点滅させる。
        If LblBlink.Text <> "" Then
            LblBlink.Text = ""
        Else
            LblBlink.Text = "「問題」ボタンを" & vbCrLf & "クリックしてください。"
        End If
    End Sub

    ''' <summary>
    ''' A left-click opens FormSoftwareKey as a modal dialog beside the clicked box, with
    ''' TargetLabelEx pointing at it. A right-click restores the text from the same-named box of the
    ''' previous row, and does nothing if that name was never saved.
    ''' </summary>
    Private Sub LblExMouseClick(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim Lbl As LabelEx = DirectCast(sender, LabelEx)
            TargetLabelEx = Lbl

            ' Lbl.Location is relative to PicQuestionArea. Converting it with the form's
            ' PointToScreen and adding PicQuestionArea's own location gives the box's screen
            ' position, and adding Lbl.Width places the dialog just to its right.
            Dim s As Point = Me.PointToScreen(Lbl.Location)
            With FormSoftwareKey
                .StartPosition = FormStartPosition.Manual
                .Left = PicQuestionArea.Location.X + s.X + Lbl.Width
                .Top = PicQuestionArea.Location.Y + s.Y + 1
                .ShowDialog()
                ' ShowDialog blocks until the dialog closes and the form is disposed right after,
                ' so the next click uses a new default instance.
                .Dispose()
            End With
        End If
        If e.Button = MouseButtons.Right Then
            Dim Lbl As LabelEx = DirectCast(sender, LabelEx)
            ' If the previous row's NumeA box held "3", right-clicking the new NumeA box sets its
            ' text to "3".
            If PreviousLabelExText.ContainsKey(Lbl.Name) Then
                Lbl.Text = PreviousLabelExText(Lbl.Name)
            Else
                Exit Sub
            End If
        End If
    End Sub

    '約分の際に使用するイベント部分
    Private Sub LblMouseClick(sender As Object, e As MouseEventArgs)
        ' Only labels that BtnNext_Click gave a single border open FormSK2; these are the ones
        ' PutReductionMarks tagged as cancellable. Other labels ignore the click.
        Dim Lbl As Label = DirectCast(sender, Label)
        If Lbl.BorderStyle = BorderStyle.FixedSingle Then
            TargetLabel = Lbl

            ' Same screen position calculation as for input boxes.
            Dim s As Point = Me.PointToScreen(Lbl.Location)
            With FormSK2
                .StartPosition = FormStartPosition.Manual
                .Left = PicQuestionArea.Location.X + s.X + Lbl.Width
                .Top = PicQuestionArea.Location.Y + s.Y + 1
                .ShowDialog()
                .Dispose()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Starts the next question. QNmbr is increased, so the first click reads Question(0), and
    ''' Phase is reset to 0 so that BtnNext_Click's first increment selects step 1. The previous
    ''' question's controls and advice are cleared.
    ''' </summary>
    Private Sub SetQuestion(sender As Object, e As EventArgs) Handles BtnQuestion.Click
        QNmbr += 1 : Phase = 0
        If LblBlink.Text <> "" Then LblBlink.Text = "" : LblBlink.Visible = False

        ' The blinking prompt is needed only before the first question, so the timer is stopped
        ' here and is not started again.
        Timer.Stop()
        ResetControls()
        ' Until this question's last step is judged correct, only BtnNext is usable; Judge enables
        ' BtnQuestion again at that point.
        BtnQuestion.Enabled = False
        BtnNext.Enabled = True : BtnNext.Select()

        '問題リストから問題を抽出する
        Dim CodeFormula As String = Question(QNmbr - 1)

        '答えのあるアドバイスと具体的な答えを抽出し、問題を設定する部分。
        Dim Calc As New HowToCalc(CodeFormula)       'HowToCalcクラスのインスタンスを作成
        ' HowToCalc supplies one advice text and one expected answer per step. LastPhase is the
        ' number of answers, so a question with three answers takes three BtnNext and Judge
        ' rounds.
        Advice = Calc.ResultAdvice()                 'アドバイスを問題に合わせて設定
        RightAnswer = Calc.ResultRightAnswer()       '答え合わせの際に使用する
        LastPhase = RightAnswer.Count                '解法の手順を確認する

        '問題の設定
        NextXL = 10 : YL = UpperMargin
        ' Each question's first row starts 10 px in and UpperMargin down. LblProgress shows the
        ' question number, counting from one.
        LblProgress.Text = QNmbr.ToString + "問目"

        'Select Caseを使用して、問題を設定する。
        Select Case NowStage
            ' Stages 1, 2 and 5 share the fraction × fraction layout. A stage outside 1 to 6 draws
            ' nothing.
            Case 1, 2
                SetFractionMultFraction(CodeFormula, YL)
            Case 3
                SetIntegerMultFraction(CodeFormula, YL)
            Case 4
                SetFractionMultInteger(CodeFormula, YL)
            Case 5
                SetFractionMultFraction(CodeFormula, YL)
            Case 6
                SetMultThreeFraction(CodeFormula, YL)
        End Select

        '問題を設定した後に、既存のLabelExを全てLabelに変換する。
        Dim ControlList As New List(Of LabelEx)
        ' The problem row is drawn with LabelEx boxes by the same routines that draw answer rows,
        ' so its texts can be saved before the boxes become plain labels.
        For Each ctrl As Control In PicQuestionArea.Controls
            If TypeOf ctrl Is LabelEx Then
                Dim lbl As LabelEx = DirectCast(ctrl, LabelEx)
                ControlList.Add(lbl)
            End If
        Next

        ' 前回の値をクリアしてから、保存
        PreviousLabelExText.Clear()
        ' Saving by Name lets a right-click in the first answer row copy a number from the
        ' problem. Only the first box with each name is kept.
        For Each lbl As LabelEx In ControlList
            If Not PreviousLabelExText.ContainsKey(lbl.Name) Then PreviousLabelExText.Add(lbl.Name, lbl.Text)
        Next

        ' Freezes the problem row: each LabelEx becomes a plain Label with the same name, text and
        ' tag.
        DiscardLabelEx()
    End Sub


    ''' <summary>
    ''' Opens the answer row for the next step. It draws "=", lays out empty input boxes shaped like
    ''' the expected answer, attaches the click handlers and adds the step's advice. It must follow
    ''' SetQuestion or a correct Judge, because it reads RightAnswer(Phase - 1) after increasing
    ''' Phase.
    ''' </summary>
    Private Sub BtnNext_Click(sender As Object, e As EventArgs) Handles BtnNext.Click
        '他のLabelのタグの処理
        For Each c As Control In PicQuestionArea.Controls
            ' Labels copied from boxes that PutReductionMarks tagged "CanBeReduced" get a border
            ' here, which makes them the visible targets of LblMouseClick.
            If TypeOf c Is Label Then
                Dim lbl As Label = DirectCast(c, Label)
                If lbl.Tag Is "CanBeReduced" Then
                    lbl.BorderStyle = BorderStyle.FixedSingle
                End If
            End If
        Next

        Phase += 1

        ' BtnNext enables only BtnJudge, and a correct Judge enables only BtnNext, so neither can
        ' run twice in a row.
        BtnNext.Enabled = False
        BtnJudge.Enabled = True : BtnJudge.Select()
        Dim Br As New Label

        '=の設定
        PicQuestionArea.Controls.Add(Br)
        ' EqXL records where "=" starts. After a correct step Judge resets NextXL to it, so the
        ' next row lines up under this equals sign.
        EqXL = NextXL
        With Br
            .AutoSize = False
            .Size = New Size(WA, HA)
            .Location = New Point(NextXL + 1, YL)
            .SendToBack()
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "=" : .Tag = "Equal"
        End With

        'Next後
        NextXL += (WA + 2)

        'すべきことの取得
        Dim NecessaryThings As String = RightAnswer(Phase - 1)
        ' Only the first alternative decides the layout, so "6/8Or3/4" is drawn as "6/8". Judge
        ' accepts any alternative, but one with a different shape can never match the boxes drawn
        ' here.
        Dim OrIndex As Integer
        If NecessaryThings.Contains("Or") Then
            OrIndex = NecessaryThings.IndexOf("Or")
            NecessaryThings = NecessaryThings.Substring(0, OrIndex)
        End If

        'Select Case Trueパターン
        Dim regex1 As New Regex("^\[\d+×\d+\]/\[\d+×\d+\]$")
        Dim regex2 As New Regex("^\d+/\d+$")
        Dim regex3 As New Regex("^\[\d+×\d+\]/\[\d+\]$")
        Dim regex4 As New Regex("^\d+/\d+×\d+/\d+$")
        Dim regex5 As New Regex("^\d*&*\d+/\d+×\d*&*\d+/\d+×\d*&*\d+/\d+$")
        Dim regex6 As New Regex("^\[\d+×\d+×\d+\]/\[\d+×\d+×\d+\]$")
        Dim regex7 As New Regex("^\d+$")
        ' The patterns cover [a×b]/[c×d], a/b, [a×b]/[c], a/b×c/d, three fractions with optional
        ' whole parts joined by "&", [a×b×c]/[d×e×f] and a bare integer. The first one that
        ' matches picks the layout routine, and if none matches no boxes are drawn.
        Select Case True
            Case regex1.IsMatch(NecessaryThings)
                SetMultNumeOverMultDeno(NecessaryThings, YL)
            Case regex2.IsMatch(NecessaryThings)
                SetFraction(NecessaryThings, YL, "")
            Case regex3.IsMatch(NecessaryThings)
                SetMultNumeOverDeno(NecessaryThings, YL)
            Case regex4.IsMatch(NecessaryThings)
                SetFractionMultFraction(NecessaryThings, YL)
            Case regex5.IsMatch(NecessaryThings)
                SetMultThreeFraction(NecessaryThings, YL)
            Case regex6.IsMatch(NecessaryThings)
                SetThreeMultNumeOverThreeMultDeno(NecessaryThings, YL)
            ' A bare integer goes through SetFraction, which draws it as a single whole-number box
            ' named "Co".
            Case regex7.IsMatch(NecessaryThings)
                SetFraction(NecessaryThings, YL, "")
        End Select

        ' The layout routines fill each box with the expected value so the box width fits it. The
        ' texts are cleared further down so the learner can type the answer.
        Dim LblExList As New List(Of LabelEx)
        '配置されたすべてのLabelExをリストに追加する
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is LabelEx Then
                Dim lbl As LabelEx = DirectCast(c, LabelEx)
                LblExList.Add(lbl)
            End If
        Next

        '全てのLabelExにイベントハンドラを追加する
        For Each lbl As LabelEx In LblExList
            ' Only this row's boxes exist at this point, because DiscardLabelEx disposed the
            ' earlier ones, so no box gets the handler twice.
            AddHandler lbl.MouseClick, AddressOf LblExMouseClick
        Next

        '約分時のマークの設置部分
        Dim LblList As New List(Of Label)
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is Label Then
                Dim lbl As Label = DirectCast(c, Label)
                LblList.Add(lbl)
            End If
        Next
        For Each l As Label In LblList
            ' Only labels still tagged "CanBeReduced" get the handler. DiscardLabelEx retags every
            ' plain label except lines and signs as "Useless" at the next correct step, so the
            ' marks last for one row.
            If l.Tag Is "CanBeReduced" Then
                AddHandler l.MouseClick, AddressOf LblMouseClick
            End If
        Next

        '先ほどのリストのLabelExの内容を空にする。
        For Each lbl As LabelEx In LblExList
            lbl.Text = ""
        Next

        '解法の手順を設定
        Dim Letter As String = ChrW(9312 + Phase - 1)
        ' Letter is the character at code point 9312 plus the zero-based phase, so consecutive
        ' steps get consecutive characters in front of their advice text.
        ThisAdvice.Add(Letter & Advice(Phase - 1))
        Dim Fobp As New FractionOnlyBuildPaintData(ThisAdvice)
        ' The result becomes AdvicePaintData, the records that PicAdvice_Paint splits by "#" and
        ' "@".
        AdvicePaintData = Fobp.Result()
        ' SetVSBAdvice scrolls to the newest line once the advice no longer fits the panel.
        PicAdvice.Invalidate() : SetVSBAdvice()
    End Sub

    ''' <summary>
    ''' Checks the current step. AnsCount counts every press, so wrong tries lower the final score.
    ''' The learner's boxes are read by Name, joined in the same notation as RightAnswer and
    ''' compared as plain strings.
    ''' </summary>
    Private Sub Judge(sender As Object, e As EventArgs) Handles BtnJudge.Click
        AnsCount += 1
        ' BtnQuestion stays disabled here; only a correct final step enables it again.
        BtnJudge.Enabled = False : BtnQuestion.Enabled = False

        '正誤判定用の変数
        Dim GoodSound As New System.Media.SoundPlayer(Application.StartupPath & "\Parts\good.wav")
        Dim BadSound As New System.Media.SoundPlayer(Application.StartupPath & "\Parts\bad.wav")
        Dim MaruSound As New Media.SoundPlayer(Application.StartupPath & "\Parts\maru.wav")
        Dim Input As String = ""

        ' Collected once and used twice: now to build Input, and after a correct step to save the
        ' texts for the right-click restore.
        Dim LblExList As New List(Of LabelEx)
        '配置されたすべてのLabelExをリストに追加する
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is LabelEx Then
                Dim lbl As LabelEx = DirectCast(c, LabelEx)
                LblExList.Add(lbl)
            End If
        Next

        'Select Case Trueパターン
        Dim regex1 As New Regex("^\[\d+×\d+\]/\[\d+×\d+\]$")
        Dim regex2 As New Regex("^\d+/\d+$")
        Dim regex3 As New Regex("^\[\d+×\d+\]/\[\d+\]$")
        Dim regex4 As New Regex("^\d+/\d+×\d+/\d+$")
        Dim regex5 As New Regex("^\d*&*\d+/\d+×\d*&*\d+/\d+×\d*&*\d+/\d+$")
        Dim regex6 As New Regex("^\[\d+×\d+×\d+\]/\[\d+×\d+×\d+\]$")
        Dim regex7 As New Regex("^\d+$")

        'すべきことの取得
        Dim NecessaryThings As String = RightAnswer(Phase - 1)
        If NecessaryThings.Contains("Or") Then
            Dim OrIndex As Integer = NecessaryThings.IndexOf("Or")
            NecessaryThings = NecessaryThings.Substring(0, OrIndex)
        End If
        Select Case True
            ' The pattern is chosen from the expected answer rather than from the input, so Input
            ' is rebuilt in the shape the boxes were drawn in.
            Case regex1.IsMatch(NecessaryThings)
                Dim NumeA As String = ""
                Dim DenoA As String = ""
                Dim NumeB As String = ""
                Dim DenoB As String = ""
                For Each Lbl As LabelEx In LblExList
                    If Lbl.Name = "NumeA" Then
                        NumeA = Lbl.Text
                    ElseIf Lbl.Name = "DenoA" Then
                        DenoA = Lbl.Text
                    ElseIf Lbl.Name = "NumeB" Then
                        NumeB = Lbl.Text
                    ElseIf Lbl.Name = "DenoB" Then
                        DenoB = Lbl.Text
                    End If
                Next
                ' Boxes NumeA = 2, NumeB = 9, DenoA = 3, DenoB = 4 give "[2×9]/[3×4]". Empty boxes
                ' still add their separators, which gives "[×9]/[3×4]".
                Input = "[" & NumeA & "×" & NumeB & "]/" & "[" & DenoA & "×" & DenoB & "]"
            Case regex2.IsMatch(NecessaryThings)
                Dim Nume As String = ""
                Dim Deno As String = ""
                For Each Lbl As LabelEx In LblExList
                    If Lbl.Name = "Nume" Then
                        Nume = Lbl.Text
                    ElseIf Lbl.Name = "Deno" Then
                        Deno = Lbl.Text
                    End If
                Next
                ' BtnNext_Click drew this shape through SetFraction with an empty suffix, so its
                ' boxes are named just "Nume" and "Deno".
                Input = Nume & "/" & Deno
            Case regex3.IsMatch(NecessaryThings)
                Dim NumeA As String = ""
                Dim NumeB As String = ""
                Dim Deno As String = ""
                For Each Lbl As LabelEx In LblExList
                    If Lbl.Name = "NumeA" Then
                        NumeA = Lbl.Text
                    End If
                    If Lbl.Name = "NumeB" Then
                        NumeB = Lbl.Text
                    End If
                    If Lbl.Name = "Deno" Then
                        Deno = Lbl.Text
                    End If
                Next
                ' Uses the names that SetMultNumeOverDeno gives, so boxes 4, 3 and 6 produce
                ' "[4×3]/[6]".
                Input = "[" & NumeA & "×" & NumeB & "]/" & "[" & Deno & "]"
            Case regex4.IsMatch(NecessaryThings)
                Dim NumeA As String = ""
                Dim NumeB As String = ""
                Dim DenoA As String = ""
                Dim DenoB As String = ""
                For Each Lbl As LabelEx In LblExList
                    If Lbl.Name = "NumeA" Then
                        NumeA = Lbl.Text
                    ElseIf Lbl.Name = "NumeB" Then
                        NumeB = Lbl.Text
                    ElseIf Lbl.Name = "DenoA" Then
                        DenoA = Lbl.Text
                    ElseIf Lbl.Name = "DenoB" Then
                        DenoB = Lbl.Text
                    End If
                Next
                ' The boxes come from SetFraction with suffixes A and B. Whole-number boxes such
                ' as "CoA" are not read.
                Input = NumeA & "/" & DenoA & "×" & NumeB & "/" & DenoB
            Case regex5.IsMatch(NecessaryThings)
                Dim NumeA As String = ""
                Dim DenoA As String = ""
                Dim NumeB As String = ""
                Dim DenoB As String = ""
                Dim NumeC As String = ""
                Dim DenoC As String = ""
                For Each Lbl As LabelEx In LblExList
                    Select Case Lbl.Name
                        Case "NumeA"
                            NumeA = Lbl.Text
                        Case "DenoA"
                            DenoA = Lbl.Text
                        Case "NumeB"
                            NumeB = Lbl.Text
                        Case "DenoB"
                            DenoB = Lbl.Text
                        Case "NumeC"
                            NumeC = Lbl.Text
                        Case "DenoC"
                            DenoC = Lbl.Text
                    End Select
                Next
                ' Only numerators and denominators are read. Whole-number boxes such as "CoA" take
                ' no part in the input.
                Input = NumeA & "/" & DenoA & "×" & NumeB & "/" & DenoB & "×" & NumeC & "/" & DenoC
            Case regex6.IsMatch(NecessaryThings)
                Dim NumeA As String = ""
                Dim DenoA As String = ""
                Dim NumeB As String = ""
                Dim DenoB As String = ""
                Dim NumeC As String = ""
                Dim DenoC As String = ""
                For Each Lbl As LabelEx In LblExList
                    Select Case Lbl.Name
                        Case "NumeA"
                            NumeA = Lbl.Text
                        Case "DenoA"
                            DenoA = Lbl.Text
                        Case "NumeB"
                            NumeB = Lbl.Text
                        Case "DenoB"
                            DenoB = Lbl.Text
                        Case "NumeC"
                            NumeC = Lbl.Text
                        Case "DenoC"
                            DenoC = Lbl.Text
                    End Select
                Next
                ' The numerator factors come first and then the denominator factors, matching the
                ' names given by SetThreeMultNumeOverThreeMultDeno.
                Input = "[" & NumeA & "×" & NumeB & "×" & NumeC & "]/[" & DenoA & "×" & DenoB & "×" & DenoC & "]"
            Case regex7.IsMatch(NecessaryThings)
                ' A bare integer has only one box, which is the first LabelEx in the area.
                Input = LblExList(0).Text
        End Select

        Dim CorrectAnswer As String = RightAnswer(Phase - 1)
        Dim IsCorrectAnswer As Boolean = False

        ' Alternatives are separated by replacing "Or" with "#" and splitting, so "6/8Or3/4"
        ' accepts "6/8" or "3/4". The comparison is exact, so "06/8" or added spaces fail.
        If CorrectAnswer.Contains("Or") Then
            CorrectAnswer = CorrectAnswer.Replace("Or", "#")
            Dim Result As String() = CorrectAnswer.Split("#")
            For Each ans In Result
                If Input = ans Then
                    IsCorrectAnswer = True
                    Exit For
                End If
            Next
        Else
            If Input = CorrectAnswer Then IsCorrectAnswer = True
        End If

        ' A correct final step ends the question, and a correct earlier step freezes this row and
        ' prepares the next. A wrong answer leaves the boxes editable for another try.
        If IsCorrectAnswer Then
            If FormMain.Sound Then GoodSound.Play() : GoodSound.Dispose()
            If Phase = LastPhase Then

                ' Freezing first turns every number into a plain Label, so the loop below clears
                ' the background of the whole worked solution.
                DiscardLabelEx()
                BtnQuestion.Enabled = True : BtnQuestion.Select()
                For Each c As Control In PicQuestionArea.Controls
                    If TypeOf c Is Label Then
                        Dim lb As Label = DirectCast(c, Label)
                        lb.BackColor = Color.Transparent
                    End If
                Next

                If FormMain.Marutsuke Then
                    ' Sleep blocks the UI thread for 800 ms before the circle image replaces the
                    ' picture in the question area.
                    Threading.Thread.Sleep(800)
                    PicQuestionArea.SizeMode = PictureBoxSizeMode.Zoom
                    PicQuestionArea.Image = Image.FromFile(Path.Combine(Application.StartupPath, "Parts", "maru.jpg"))
                    MaruSound.Play() : MaruSound.Dispose()
                End If

                'もし最後なら学習結果を記入する
                If QNmbr = LastQuestionNmbr AndAlso Phase = LastPhase Then

                    '結果txtファイルへの記入
                    Dim Result As Integer = 100 * (AnsCount - IncorrectAnsCount) \ AnsCount
                    ' The score is 100 × correct presses ÷ all presses with integer division, so
                    ' 10 presses with 2 wrong give 100 × 8 \ 10 = 80. AnsCount is at least 1 here
                    ' because this press was counted.
                    Dim CorAns As Integer = AnsCount - IncorrectAnsCount
                    ' Appends "stage,correct,total" to result.txt in Shift_JIS, for example
                    ' "3,8,10".
                    Dim sw As New StreamWriter(Application.StartupPath & "\Parts\result.txt", True, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(NowStage.ToString & "," & CorAns.ToString & "," & AnsCount.ToString) : sw.Close()

                    With FormTryOrNot
                        ' Only a score of exactly 100 gets the praise message.
                        If Result = 100 Then
                            .LblMsg.Text = "終わりだよ。 " & Result & " 点です。" & vbCrLf & "頑張ったね。" & vbCrLf & "もう一度 やりますか？"
                        Else
                            .LblMsg.Text = "終わりだよ。 " & Result & " 点です。" & vbCrLf & "もう少し 頑張ろうね。" & vbCrLf & "もう一度 やりますか？"
                        End If
                        .StartPosition = FormStartPosition.Manual : .ControlBox = False
                        ' The later CenterParent replaces the Manual start position, and
                        ' ShowDialog(Me) makes this form the owner the dialog is centred on.
                        .Size = New Size(315, 200) : .StartPosition = FormStartPosition.CenterParent
                        .ShowDialog(Me)
                    End With

                    ' The try count for this stage is increased and the whole array is written
                    ' again, one "stage,count" line per stage numbered from one, replacing the
                    ' previous file.
                    FormMain.ChallengeTimes(NowStage - 1) += 1
                    sw = New StreamWriter(Application.StartupPath & "\Parts\ChallengeTimes.txt", False, System.Text.Encoding.GetEncoding("shift_jis"))
                    For i As Integer = 0 To FormMain.ChallengeTimes.Length - 1
                        sw.WriteLine((i + 1).ToString & "," & FormMain.ChallengeTimes(i).ToString)
                    Next : sw.Close()

                    ' Yes closes this stage and shows FormMain again; any other result closes
                    ' FormMain.
                    If FormTryOrNot.DialogResult = DialogResult.Yes Then
                        Me.Close()
                        FormMain.Show()
                    Else
                        FormMain.Close()
                    End If
                Else
                End If
            Else     '他の問題が残っていたら次のアドバイスへ
                '解法の手順を設定
                PutReductionMarks(Input)
                ' 前回値をクリアしてから、保存
                PreviousLabelExText.Clear()
                ' This row's answers are saved by Name before they are frozen, so a right-click in
                ' the next row can restore them.
                For Each lbl As LabelEx In LblExList
                    If Not PreviousLabelExText.ContainsKey(lbl.Name) Then PreviousLabelExText.Add(lbl.Name, lbl.Text)
                Next
                ' PutReductionMarks, called just before with the correct input, tags boxes.
                ' DiscardLabelEx copies those tags to the plain labels so BtnNext_Click can add
                ' their borders.
                DiscardLabelEx()
                BtnJudge.Enabled = False : BtnNext.Enabled = True : BtnNext.Select()
                ' The next row starts at the "=" position, one row lower; YL goes from 30 to 112
                ' to 194.
                NextXL = EqXL
                YL += RowMovementAmount
            End If
        Else
            If FormMain.Sound Then BadSound.Play() : BadSound.Dispose()
            ' A wrong try only increases IncorrectAnsCount and enables judging again; Phase stays
            ' the same.
            IncorrectAnsCount += 1
            BtnJudge.Enabled = True
        End If
    End Sub

    'アドバイスの設置
    Private Sub PicAdvice_Paint(sender As Object, e As PaintEventArgs) Handles PicAdvice.Paint
        ' With no advice, the panel is only cleared.
        If AdvicePaintData.Count = 0 Then
            e.Graphics.Clear(SystemColors.Window) : Exit Sub
        End If
        ' Scrolling works by shifting the drawing up by OY. OY is never positive, so an offset of
        ' zero draws from the top.
        If OY < 0 Then e.Graphics.TranslateTransform(0, OY)

        Dim StSize As Single = 10
        e.Graphics.Clear(SystemColors.Window)

        '文字の設定
        Dim FntSize As Single = 12
        Dim FntRatio As Single = FntSize / 10
        Dim Fnt As New Font("メイリオ", FntSize)

        ' Each record line holds items separated by "#", and each item holds fields separated by
        ' "@". Field 0 is the text, field 2 a colour marker matching one of the constants, and
        ' fields 3 and 4 the x and y. An unknown marker leaves the text black.
        For Each Line In AdvicePaintData
            Dim Items As String() = Line.Split("#")
            For Each Item In Items
                Dim Cmds As String() = Item.Split("@")
                Dim Str As String = Cmds(0)
                Dim Fr As Brush = Brushes.Black
                Select Case Cmds(2)
                    Case Blk
                        Fr = Brushes.Black
                    Case Gry
                        Fr = Brushes.Gray
                    Case Blu
                        Fr = Brushes.Blue
                    Case Red
                        Fr = Brushes.Crimson
                    Case Grn
                        Fr = Brushes.Green
                    Case Yel
                        Fr = Brushes.Yellow
                End Select
                ' Coordinates are scaled by FntRatio (12 / 10 = 1.2), and x gets a 10 px left
                ' margin; x = 50, y = 30 is painted at (70, 36).
                Dim px As Single = StSize + CSng(Cmds(3)) * FntRatio
                Dim py As Single = CSng(Cmds(4)) * FntRatio
                e.Graphics.SmoothingMode = SmoothingMode.HighQuality
                e.Graphics.DrawString(Str, Fnt, Fr, px, py)
            Next
        Next
        Fnt.Dispose()
    End Sub

    '履歴の１ページの縦幅を戻す
    Private Function GetWorldHeight(ByVal Data As List(Of String)) As Single
        ' Height of the advice content: the y field of the last item on the last line, plus both
        ' line pitches and 10 px, all multiplied by 1.3. For y = 100 this is (100 + 11 + 22 + 10)
        ' × 1.3 = 185.9.
        Dim Sp As String() = Data.Last.Split("#")
        Dim Cmd As String() = Sp.Last.Split("@")
        Dim Ans As Single = CSng(Cmd(4)) + LFH + LFU + 10
        Ans *= 1.3F
        Return Ans
    End Function

    'スクロールバーの設定
    Private Sub SetVSBAdvice()
        ' MaxOY is how far the content must move up to show its end; a 388 px panel and 500 px of
        ' content give MaxOY = -112. If the content fits (MaxOY ≥ 0) nothing changes. Otherwise
        ' the view jumps to the bottom and the scroll bar to its maximum.
        MaxOY = PicAdvice.Height - GetWorldHeight(AdvicePaintData)
        If MaxOY >= 0 Then Exit Sub
        OY = MaxOY
        VSBAdvice.Enabled = True : VSBAdvice.Value = VSBAdvice.Maximum
        PicAdvice.Invalidate()
    End Sub

    Private Sub PicAdvice_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicAdvice.MouseWheel
        ' Each wheel notch moves the scroll value 5 units toward the top (Delta > 0) or toward the
        ' bottom, clamped to the bar's range.
        If VSBAdvice.Enabled = False Then Exit Sub
        MouseValue = VSBAdvice.Value
        If e.Delta > 0 Then
            MouseValue -= 5
        Else
            MouseValue += 5
        End If
        If MouseValue >= VSBAdvice.Maximum Then MouseValue = VSBAdvice.Maximum
        If MouseValue <= VSBAdvice.Minimum Then MouseValue = VSBAdvice.Minimum

        VSBAdvice.Value = MouseValue
        ' The scroll value maps linearly onto 0..MaxOY, so value 0 shows the top and Maximum the
        ' bottom. With Maximum 100, value 50 and MaxOY -112, OY becomes -56.
        OY = VSBAdvice.Value * MaxOY / VSBAdvice.Maximum
        PicAdvice.Invalidate()
    End Sub

    Private Sub VSBAdvice_Scroll(sender As Object, e As ScrollEventArgs) Handles VSBAdvice.Scroll
        ' Dragging the bar uses the same linear mapping as the wheel.
        OY = VSBAdvice.Value * MaxOY / VSBAdvice.Maximum
        PicAdvice.Invalidate()
    End Sub

    Private Sub FormStage_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closing this stage brings FormMain back into view.
        With FormMain
            .Show()
        End With
    End Sub

    'ラベルExをラベルに変換する。演算子・答欄はここに含めない
    Private Sub DiscardLabelEx()
        ' First pass: each plain Label except fraction lines and signs loses its border and is
        ' tagged "Useless". This ends the "CanBeReduced" marks of the previous step and also
        ' retags "=" labels. The TryCast test keeps LabelEx boxes out of this pass.
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is Label AndAlso TryCast(c, LabelEx) Is Nothing Then
                Dim l As Label = DirectCast(c, Label)
                If l.Tag IsNot "Line" AndAlso l.Tag IsNot "Sign" Then
                    l.BorderStyle = BorderStyle.None : l.Tag = "Useless"
                End If
            End If
        Next

        ' Second pass: each LabelEx is replaced by a borderless Label with the same place, size,
        ' Name, Text and Tag, since Judge and the right-click restore find numbers by these names.
        ' The boxes are listed first because adding and disposing controls during enumeration
        ' would change Controls.
        Dim LblExs As New List(Of LabelEx)
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is LabelEx Then
                Dim Lex As LabelEx = DirectCast(c, LabelEx)
                LblExs.Add(Lex)
            End If
        Next
        For Each Lex As LabelEx In LblExs
            Dim Nl As New Label
            PicQuestionArea.Controls.Add(Nl)
            With Nl
                ' With AutoSize off, the label keeps the box's exact size, so the frozen row stays
                ' where it was typed.
                .Name = Lex.Name : .AutoSize = False : .BorderStyle = BorderStyle.None
                .Location = Lex.Location : .Size = Lex.Size : .TextAlign = ContentAlignment.MiddleCenter
                .Font = NFnt : .Text = Lex.Text : .Tag = Lex.Tag
            End With
        Next
        ' Disposing a control removes it from PicQuestionArea, so only plain labels remain
        ' afterwards.
        For Each Lex As LabelEx In LblExs
            Lex.Dispose()
        Next
    End Sub

    '約分時のマークを配置する。
    Private Sub PutReductionMarks(Formula As String)
        ' Tags pairs of input boxes whose numbers share a factor greater than 1 with
        ' "CanBeReduced". The numbers come from Formula, the learner's correct input, and the
        ' boxes are found by Name. Only the three bracketed product shapes are handled; any other
        ' formula tags nothing.
        Dim LblExs As New List(Of LabelEx)
        For Each c As Control In PicQuestionArea.Controls
            If TypeOf c Is LabelEx Then
                Dim Lex As LabelEx = DirectCast(c, LabelEx)
                LblExs.Add(Lex)
            End If
        Next

        Dim RegexLine1 As New Regex("^\[\d+×\d+\]/\[\d+\]$")
        Dim RegexLine2 As New Regex("^\[\d+×\d+\]/\[\d+×\d+\]$")
        Dim RegexLine3 As New Regex("^\[\d+×\d+×\d+\]/\[\d+×\d+×\d+\]$")

        '[a×b]/cの場合の約分
        If RegexLine1.IsMatch(Formula) Then
            Dim Values As String() = Formula.Split("/")
            ' Splitting "[4×3]/[6]" on "/" gives "[4×3]" and "[6]"; dropping the first and last
            ' character removes the brackets.
            Values(0) = Values(0).Substring(1, Values(0).Length - 2)
            Values(1) = Values(1).Substring(1, Values(1).Length - 2)

            Dim Deno As Integer = Values(1)

            Values = Values(0).Split("×")
            Dim NumeA As Integer = Values(0)
            Dim NumeB As Integer = Values(1)

            ' Only one pair is marked: the first numerator factor if it shares a factor with the
            ' denominator, otherwise the second. For [4×3]/[6], GCD(4, 6) = 2 tags NumeA and Deno,
            ' and NumeB is not checked.
            If GCD(NumeA, Deno) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeA" Then LblEx.Tag = "CanBeReduced"
                    If LblEx.Name = "Deno" Then LblEx.Tag = "CanBeReduced"
                Next
            ElseIf GCD(NumeB, Deno) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeB" Then LblEx.Tag = "CanBeReduced"
                    If LblEx.Name = "Deno" Then LblEx.Tag = "CanBeReduced"
                Next
            End If

            '[a×b]/[c×d]の場合の約分
        ElseIf RegexLine2.IsMatch(Formula) Then
            Dim Values As String() = Formula.Split("/")
            Dim Nume As String = Values(0).Substring(1, Values(0).Length - 2)
            Dim Deno As String = Values(1).Substring(1, Values(1).Length - 2)

            Values = Nume.Split("×") : Dim N1 As Integer = Values(0) : Dim N2 As Integer = Values(1)
            Values = Deno.Split("×") : Dim D1 As Integer = Values(0) : Dim D2 As Integer = Values(1)

            ' The two cross pairs are checked separately. For [2×9]/[3×4], GCD(2, 4) = 2 tags
            ' NumeA and DenoB, and GCD(9, 3) = 3 tags NumeB and DenoA. Pairs in the same position,
            ' such as NumeA and DenoA, are not checked.
            If GCD(N1, D2) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeA" OrElse LblEx.Name = "DenoB" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
            If GCD(N2, D1) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeB" OrElse LblEx.Name = "DenoA" Then LblEx.Tag = "CanBeReduced"
                Next
            End If

            '[a×b×c]/[d×e×f]の場合の約分
        ElseIf RegexLine3.IsMatch(Formula) Then
            Dim Values As String() = Formula.Split("/")
            Dim Nume As String = Values(0).Substring(1, Values(0).Length - 2)
            Dim Deno As String = Values(1).Substring(1, Values(1).Length - 2)

            Values = Nume.Split("×") : Dim N1 As Integer = Values(0) : Dim N2 As Integer = Values(1) : Dim N3 As Integer = Values(2)
            Values = Deno.Split("×") : Dim D1 As Integer = Values(0) : Dim D2 As Integer = Values(1) : Dim D3 As Integer = Values(2)

            ' Six pairs are checked, each numerator factor against the denominator factors in the
            ' other positions. Same-position pairs (N1 with D1, N2 with D2, N3 with D3) are
            ' skipped, and a box that belongs to several pairs is just tagged again.
            If GCD(N1, D2) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeA" OrElse LblEx.Name = "DenoB" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
            If GCD(N1, D3) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeA" OrElse LblEx.Name = "DenoC" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
            If GCD(N2, D1) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeB" OrElse LblEx.Name = "DenoA" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
            If GCD(N2, D3) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeB" OrElse LblEx.Name = "DenoC" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
            If GCD(N3, D1) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeC" OrElse LblEx.Name = "DenoA" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
            If GCD(N3, D2) <> 1 Then
                For Each LblEx In LblExs
                    If LblEx.Name = "NumeC" OrElse LblEx.Name = "DenoB" Then LblEx.Tag = "CanBeReduced"
                Next
            End If
        End If
    End Sub

    '分数への変換
    Private Sub SetFractionMultFraction(Formula As String, YL As Integer)
        ' Draws "fraction × fraction". It splits on "×", draws the first fraction with suffix A,
        ' places a sign 4 px after it and draws the second with suffix B; "2/3×3/4" gives boxes
        ' NumeA, DenoA, NumeB and DenoB.
        Dim Values() As String = Formula.Split("×")
        Dim FracA As String = Values(0)
        Dim FracB As String = Values(1)
        SetFraction(FracA, YL, "A")
        Dim Sign As New Label
        PicQuestionArea.Controls.Add(Sign)
        NextXL += 4
        With Sign
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA
        SetFraction(FracB, YL, "B")
    End Sub

    ''' <summary>
    ''' Like fraction × fraction, except the right operand is a single integer box named "Integer"
    ''' and the gap before the sign is 10 px. The box width follows the digit count, from one to
    ''' three digits.
    ''' </summary>
    Private Sub SetFractionMultInteger(Formula As String, YL As Integer)
        Dim Values() As String = Formula.Split("×")
        Dim Fraction As String = Values(0) : Dim Number As Integer = Values(1)

        '分数の設定
        SetFraction(Fraction, YL, "A")

        Dim Sign As New Label : Dim IntegerBox As New LabelEx
        PicQuestionArea.Controls.Add(Sign) : NextXL += 10
        With Sign
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '整数の設定
        PicQuestionArea.Controls.Add(IntegerBox)
        With IntegerBox
            .AutoSize = False : .Location = New Point(NextXL, YL)
            Select Case Number.ToString.Length
                Case 1 : .Size = New Size(WS, HS)
                Case 2 : .Size = New Size(WW, HS)
                Case 3 : .Size = New Size(WT, HS)
            End Select
            .CustomBorderColor = Color.Cyan
            .Font = NFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = Number : .Name = "Integer" : .Tag = "Integer"
        End With
        Select Case Number.ToString.Length
            Case 1 : NextXL += WS
            Case 2 : NextXL += WW
            Case 3 : NextXL += WT
        End Select
    End Sub

    ''' <summary>
    ''' Mirror of SetFractionMultInteger: the integer box comes first, then "×", then the fraction
    ''' with suffix A.
    ''' </summary>
    Private Sub SetIntegerMultFraction(Formula As String, YL As Integer)
        '文章を抽象化して、代入文にする。
        Dim Values() As String = Formula.Split("×")
        Dim Number As Integer = Values(0) : Dim Fraction = Values(1)

        Dim IntegerBox As New LabelEx
        PicQuestionArea.Controls.Add(IntegerBox)
        With IntegerBox
            .AutoSize = False : .Location = New Point(NextXL, YL)
            Select Case Number.ToString.Length
                Case 1 : .Size = New Size(WS, HS)
                Case 2 : .Size = New Size(WW, HS)
                Case 3 : .Size = New Size(WT, HS)
            End Select
            .CustomBorderColor = Color.Cyan
            .Font = NFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = Number : .Name = "Integer" : .Tag = "Integer"
        End With
        Select Case Number.ToString.Length
            Case 1 : NextXL += WS
            Case 2 : NextXL += WW
            Case 3 : NextXL += WT
        End Select
        Dim Sign As New Label
        PicQuestionArea.Controls.Add(Sign)
        With Sign
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA
        SetFraction(Fraction, YL, "A")
    End Sub

    '文章中にある[a×b]/cの形の分数を作る。
    Private Sub SetMultNumeOverDeno(Formula As String, YL As Integer)
        ' Draws "[a×b]/[c]". The numerator row a × b sits HS/2 above YL, the denominator is
        ' centred under it, and a line goes between. The boxes are named NumeA, NumeB and Deno so
        ' that Judge and PutReductionMarks can find them.
        Dim Terms As String() = Formula.Split("/")
        Dim FNume As String = Terms(0)
        FNume = FNume.Replace("[", "") : FNume = FNume.Replace("]", "")
        Dim FDeno As String = Terms(1)
        FDeno = FDeno.Replace("[", "") : FDeno = FDeno.Replace("]", "")

        '分子の掛け算が入っている際はまず、分子を構成する。
        Dim MultTerms As String() = FNume.Split("×")
        Dim MultTerm1, MultTerm2 As String
        MultTerm1 = MultTerms(0) : MultTerm2 = MultTerms(1)
        Dim Denos(2) As LabelEx : Dim NumeWidth, LeftX, DenoWidth As Integer
        Dim Sign As Label

        For i As Integer = 0 To Denos.Length - 1
            Denos(i) = New LabelEx : PicQuestionArea.Controls.Add(Denos(i))
        Next
        For Each Deno As LabelEx In Denos
            With Deno
                .AutoSize = False : .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter : .Font = NFnt : .Text = ""
            End With
        Next

        '分子の掛け算
        Denos(0).Location = New Point(NextXL, YL - HS \ 2)
        Select Case MultTerm1.Length
            Case 1
                Denos(0).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(0).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(0).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(0).Text = MultTerm1 : Denos(0).Name = "NumeA"
        Denos(0).Tag = "NumeA"

        '点の設置
        Sign = New Label : PicQuestionArea.Controls.Add(Sign)
        With Sign
            .Location = New Point(NextXL, YL - HS \ 2 - 1)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分子の掛け算
        Denos(1).Location = New Point(NextXL, YL - HS \ 2)
        Select Case MultTerm2.Length
            Case 1
                Denos(1).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(1).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(1).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(1).Text = MultTerm2 : Denos(1).Name = "NumeB"
        Denos(1).Tag = "NumeB"

        '分母のサイズの決定
        Select Case FDeno.Length
            Case 1
                Denos(2).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(2).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(2).Size = New Size(WT, HS) : NextXL += WT
        End Select
        ' For a = 12, b = 3, c = 6 and NextXL = X, NumeA spans X to X+42, the sign reaches X+66
        ' and NumeB ends at X+94, so NumeWidth = 94. Deno is 28 px wide and starts at X + (94 -
        ' 28) \ 2 = X + 33.
        NumeWidth = Denos(1).Location.X + Denos(1).Width - Denos(0).Location.X                    '左端の数字の始まりから右端の数字の終わりまで
        DenoWidth = Denos(2).Width                                                                '分母の大きさ
        LeftX = Denos(0).Location.X + (NumeWidth - DenoWidth) \ 2                                 '分子全体の大きさから分母の大きさを引いて2で割る
        Denos(2).Location = New Point(LeftX, YL + HS \ 2)
        Denos(2).Text = FDeno : Denos(2).Name = "Deno"
        Denos(2).Tag = "Tag"

        Dim Line As New Label : PicQuestionArea.Controls.Add(Line)
        With Line
            .AutoSize = False : .Width = NumeWidth : .Height = 2
            .BorderStyle = BorderStyle.FixedSingle : .BackColor = Color.Black
            ' The line lies along the bottom edge of the numerator, at (YL - 20) + 40 - 1 = YL +
            ' 19, one pixel above the denominator at YL + 20.
            .Location = New Point(Denos(0).Location.X, Denos(0).Location.Y + HS - 1)
            .BringToFront() : .Tag = "Line"
        End With
    End Sub

    '約分した際に、掛け算で成り立っている約分に対応したもの。
    Private Sub SetIntegersMult(Formula As String, YL As Integer)
        ' Draws "a×b" as two integer boxes, IntegerA and IntegerB, with a sign between them. A
        ' one-digit value gets width WS and a longer one WW.
        Dim Terms As String() = Formula.Split("×")
        Dim Nume, Deno As String : Nume = Terms(0) : Deno = Terms(1)

        'Labelの設置
        Dim Ints(2) As LabelEx : Dim Sign As Label
        For i As Integer = 0 To 1
            Ints(i) = New LabelEx : PicQuestionArea.Controls.Add(Ints(i))
            With Ints(i)
                .AutoSize = False : .Font = NFnt : .TextAlign = ContentAlignment.MiddleCenter
                .CustomBorderColor = Color.Cyan
            End With
        Next

        Ints(0).Location = New Point(NextXL, YL)
        If Nume.Length = 1 Then
            Ints(0).Size = New Size(WS, HS) : NextXL += WS
        Else
            Ints(0).Size = New Size(WW, HS) : NextXL += WW
        End If
        Ints(0).Text = Nume : Ints(0).Name = "IntegerA"
        Ints(0).Tag = "IntegerA"

        Sign = New Label : PicQuestionArea.Controls.Add(Sign)
        With Sign
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        Ints(1).Location = New Point(NextXL, YL)
        If Deno.Length = 1 Then
            Ints(1).Size = New Size(WS, HS) : NextXL += WS
        Else
            Ints(1).Size = New Size(WW, HS) : NextXL += WS
        End If

        Ints(1).Text = Deno : Ints(1).Name = "IntegerB"
        Ints(1).Tag = "IntegerB"
    End Sub

    '３つの掛け算の分数を作る
    Private Sub SetMultThreeFraction(Formula As String, YL As Integer)
        ' Draws three fractions with suffixes A, B and C, each followed by a 4 px gap and a "×"
        ' sign except the last. If the first operand is a mixed number (contains "&"), the row
        ' starts 8 px further right.
        Dim Fraction As String() = Formula.Split("×")
        If Fraction(0).Contains("&") Then
            NextXL += 8
        End If

        '1つ目
        SetFraction(Fraction(0), YL, "A")

        Dim Sign1 As New Label : PicQuestionArea.Controls.Add(Sign1)
        Dim SignS As Integer = 4
        NextXL += SignS
        With Sign1
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '2つ目
        SetFraction(Fraction(1), YL, "B")

        '２個目と３個目の間に「×」を設ける
        Dim Sign2 As New Label : PicQuestionArea.Controls.Add(Sign2)
        NextXL += SignS
        With Sign2
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '3つ目
        SetFraction(Fraction(2), YL, "C")
    End Sub

    '[a×b×c]/[d×e×f]の分数を作る
    Private Sub SetThreeMultNumeOverThreeMultDeno(Formula As String, YL As Integer)
        ' Draws "[a×b×c]/[d×e×f]" as two rows of three factors, the numerator above YL and the
        ' denominator below, with a line as wide as the longer row. Both rows are measured first
        ' so the shorter one can be centred.
        Dim Terms As String() = Formula.Split("/")
        Dim FNume As String = Terms(0)
        FNume = FNume.Replace("[", "") : FNume = FNume.Replace("]", "")

        Dim FDeno As String = Terms(1)
        FDeno = FDeno.Replace("[", "") : FDeno = FDeno.Replace("]", "")

        '分子の掛け算が入っている際はまず、分子を構成する。
        Dim MultTerms As String() = FNume.Split("×")
        Dim MultTerm1, MultTerm2, MultTerm3 As String

        MultTerm1 = MultTerms(0) : MultTerm2 = MultTerms(1) : MultTerm3 = MultTerms(2)

        Dim MultTerms2 As String() = FDeno.Split("×")
        Dim MultTermA, MultTermB, MultTermC As String
        MultTermA = MultTerms2(0) : MultTermB = MultTerms2(1) : MultTermC = MultTerms2(2)

        ' A row's width is its three factor widths plus two sign widths.
        Dim LNumeNextXEnd As Integer
        Select Case MultTerm1.Length
            Case 1
                LNumeNextXEnd += WS
            Case 2
                LNumeNextXEnd += WW
            Case 3
                LNumeNextXEnd += WT
        End Select
        LNumeNextXEnd += WA

        Select Case MultTerm2.Length
            Case 1
                LNumeNextXEnd += WS
            Case 2
                LNumeNextXEnd += WW
            Case 3
                LNumeNextXEnd += WT
        End Select
        LNumeNextXEnd += WA

        Select Case MultTerm3.Length
            Case 1
                LNumeNextXEnd += WS
            Case 2
                LNumeNextXEnd += WW
            Case 3
                LNumeNextXEnd += WT
        End Select

        Dim LDenoNextXEnd As Integer
        Select Case MultTermA.Length
            Case 1
                LDenoNextXEnd += WS
            Case 2
                LDenoNextXEnd += WW
            Case 3
                LDenoNextXEnd += WT
        End Select
        LDenoNextXEnd += WA

        Select Case MultTermB.Length
            Case 1
                LDenoNextXEnd += WS
            Case 2
                LDenoNextXEnd += WW
            Case 3
                LDenoNextXEnd += WT
        End Select
        LDenoNextXEnd += WA

        Select Case MultTermC.Length
            Case 1
                LDenoNextXEnd += WS
            Case 2
                LDenoNextXEnd += WW
            Case 3
                LDenoNextXEnd += WT
        End Select

        Dim VL, VD As Integer
        ' Numerator 2, 3, 4 measures 28+24+28+24+28 = 132 and denominator 10, 3, 4 measures
        ' 42+24+28+24+28 = 146. So VD = 0 and VL = (146 - 132) \ 2 = 7, which moves the numerator
        ' row 7 px right.
        If LNumeNextXEnd > LDenoNextXEnd Then
            VL = 0 : VD = (LNumeNextXEnd - LDenoNextXEnd) \ 2
        Else
            VD = 0 : VL = (LDenoNextXEnd - LNumeNextXEnd) \ 2
        End If

        Dim Denos(5) As LabelEx
        Dim Sign1, Sign2, Sign3, Sign4 As Label

        For i As Integer = 0 To Denos.Length - 1
            Denos(i) = New LabelEx : PicQuestionArea.Controls.Add(Denos(i))
        Next
        For Each Deno As LabelEx In Denos
            With Deno
                .AutoSize = False : .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter : .Font = NFnt : .Text = ""
            End With
        Next

        ' LNNX holds the row start, so the denominator row and the line both begin at the same x.
        Dim LNNX As Integer = NextXL
        '分子の掛け算
        Denos(0).Location = New Point(NextXL + VL, YL - HS \ 2)
        Select Case MultTerm1.Length
            Case 1
                Denos(0).Size = New Size(WS, HS) : NextXL += VL + WS
            Case 2
                Denos(0).Size = New Size(WW, HS) : NextXL += VL + WW
            Case 3
                Denos(0).Size = New Size(WT, HS) : NextXL += VL + WT
        End Select
        Denos(0).Text = MultTerm1 : Denos(0).Name = "NumeA"
        Denos(0).Tag = "NumeA"
        'a×b
        Sign1 = New Label : PicQuestionArea.Controls.Add(Sign1)
        With Sign1
            .Location = New Point(NextXL, YL - HS \ 2 - 1)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分子の掛け算
        Denos(1).Location = New Point(NextXL, YL - HS \ 2)
        Select Case MultTerm2.Length
            Case 1
                Denos(1).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(1).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(1).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(1).Text = MultTerm2 : Denos(1).Name = "NumeB"
        Denos(1).Tag = "NumeB"
        'a×b
        Sign2 = New Label : PicQuestionArea.Controls.Add(Sign2)

        With Sign2
            .Location = New Point(NextXL, YL - HS \ 2 - 1)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分子の掛け算
        Denos(2).Location = New Point(NextXL, YL - HS \ 2)
        Select Case MultTerm3.Length
            Case 1
                Denos(2).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(2).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(2).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(2).Text = MultTerm3 : Denos(2).Name = "NumeC"
        Denos(2).Tag = "NumeC"

        ' NextXL goes back to the row start for the denominator and afterwards ends at the right
        ' end of the denominator row, including VD.
        NextXL = LNNX
        'c×d×e
        '分母の掛け算
        Denos(3).Location = New Point(NextXL + VD, YL + HS \ 2)
        Select Case MultTermA.Length
            Case 1
                Denos(3).Size = New Size(WS, HS) : NextXL += VD + WS
            Case 2
                Denos(3).Size = New Size(WW, HS) : NextXL += VD + WW
            Case 3
                Denos(3).Size = New Size(WT, HS) : NextXL += VD + WT
        End Select
        Denos(3).Text = MultTermA : Denos(3).Name = "DenoA"
        Denos(3).Tag = "DenoA"

        Sign3 = New Label : PicQuestionArea.Controls.Add(Sign3)
        With Sign3
            .Location = New Point(NextXL, YL + HS \ 2)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分母の掛け算
        Denos(4).Location = New Point(NextXL, YL + HS \ 2)
        Select Case MultTermB.Length
            Case 1
                Denos(4).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(4).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(4).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(4).Text = MultTermB : Denos(4).Name = "DenoB"
        Denos(4).Tag = "DenoB"
        '×の（空白なし)の設定
        Sign4 = New Label : PicQuestionArea.Controls.Add(Sign4)
        With Sign4
            .Location = New Point(NextXL, YL + HS \ 2)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分母の掛け算
        Denos(5).Location = New Point(NextXL, YL + HS \ 2)
        Select Case MultTermC.Length
            Case 1
                Denos(5).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(5).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(5).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(5).Text = MultTermC : Denos(5).Name = "DenoC"
        Denos(5).Tag = "DenoC"

        Dim Line As New Label : PicQuestionArea.Controls.Add(Line)
        With Line
            ' The line covers the longer row, starting at LNNX along the numerator's bottom edge
            ' (YL + 19).
            .AutoSize = False : .Width = Math.Max(LNumeNextXEnd, LDenoNextXEnd) : .Height = 2
            .BorderStyle = BorderStyle.FixedSingle : .BackColor = Color.Black
            .Location = New Point(LNNX, Denos(0).Location.Y + HS - 1)
            .BringToFront() : .Tag = "Line"
        End With
    End Sub

    ''' <summary>
    ''' Draws "fraction ÷ integer". It splits on "÷" and then uses the same layout as
    ''' SetFractionMultInteger, with a ÷ sign and a 4 px gap.
    ''' </summary>
    Private Sub SetFractionDivInteger(Formula As String, YL As Integer)
        Dim Values() As String = Formula.Split("÷")
        Dim FracA As String = Values(0)
        Dim Number As Integer = Values(1)

        '分数の設定
        SetFraction(FracA, YL, "A")

        Dim Sign As New Label : Dim IntegerBox As New LabelEx
        PicQuestionArea.Controls.Add(Sign) : NextXL += 4
        With Sign
            .AutoSize = False : .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA) : .Font = SFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = "÷" : .Tag = "Sign"
        End With
        NextXL += WA

        '整数の設定
        PicQuestionArea.Controls.Add(IntegerBox)
        With IntegerBox
            .AutoSize = False : .Location = New Point(NextXL, YL)
            Select Case Number.ToString.Length
                Case 1 : .Size = New Size(WS, HS)
                Case 2 : .Size = New Size(WW, HS)
                Case 3 : .Size = New Size(WT, HS)
            End Select
            .CustomBorderColor = Color.Cyan
            .Font = NFnt : .TextAlign = ContentAlignment.MiddleCenter
            .Text = Number : .Name = "Integer" : .Tag = "Integer"
        End With
        Select Case Number.ToString.Length
            Case 1 : NextXL += WS
            Case 2 : NextXL += WW
            Case 3 : NextXL += WT
        End Select
    End Sub

    'a/[b×c]の分数を作る
    Private Sub SetNumeOverMultDeno(Formula As String, YL As Integer)
        ' Draws "[a]/[b×c]": the denominator row DenoA × DenoB below YL, the numerator Nume
        ' centred above it, and a line along the top of the denominator. Both halves need
        ' brackets, because their first and last characters are cut off.
        Dim Values As String() = Formula.Split("/")
        Dim FracNume As String = Values(0) : Dim FracDeno As String = Values(1)
        FracNume = FracNume.Substring(1, FracNume.Length - 2)
        FracDeno = FracDeno.Substring(1, FracDeno.Length - 2)

        '分母の掛け算が入っている際はまず、分母を構成する。
        Values = FracDeno.Split("×")
        Dim FracDn1 As String = Values(0) : Dim FracDn2 As String = Values(1)

        'Deno3つ分の正方形を配置する
        Dim Denos(2) As LabelEx : Dim DenoWidth, LeftX As Integer
        Dim Sign As Label

        For i As Integer = 0 To 2
            Denos(i) = New LabelEx : PicQuestionArea.Controls.Add(Denos(i))
        Next
        For Each Deno As LabelEx In Denos
            With Deno
                .AutoSize = False : .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter : .Font = NFnt : .Text = ""
            End With
        Next

        '分母の掛け算
        Denos(1).Location = New Point(NextXL, YL + HS \ 2)
        Select Case FracDn1.Length
            Case 1
                Denos(1).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(1).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(1).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(1).Text = FracDn1 : Denos(1).Name = "DenoA"
        Denos(1).Tag = "DenoA"
        '点の設置
        Sign = New Label : PicQuestionArea.Controls.Add(Sign)

        With Sign
            .Location = New Point(NextXL, YL + HS \ 2 - 1)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        Denos(2).Location = New Point(NextXL, YL + HS \ 2)
        Select Case FracDn2.Length
            Case 1
                Denos(2).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(2).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(2).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(2).Text = FracDn2 : Denos(2).Name = "DenoB"
        Denos(2).Tag = "DenoB"

        Select Case FracNume.Length
            Case 1
                Denos(0).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(0).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(0).Size = New Size(WT, HS) : NextXL += WT
        End Select

        '分子の位置の決定
        DenoWidth = Denos(2).Location.X + Denos(2).Width - Denos(1).Location.X            '左端の数字の始まりから右端の数字の終わりまで
        ' With b = 12 and c = 5 the row spans 42 + 24 + 28 = 94 px, so a one-digit numerator
        ' starts (94 - 28) \ 2 = 33 px in.
        LeftX = Denos(1).Location.X + (DenoWidth - Denos(0).Width) \ 2                   '分母全体の大きさから分子の大きさを引いて2で割る
        Denos(0).Location = New Point(LeftX, YL - HS \ 2)
        Denos(0).Text = FracNume : Denos(0).Name = "Nume"
        Denos(0).Tag = "Nume"

        Dim Line As New Label : PicQuestionArea.Controls.Add(Line)
        With Line
            .AutoSize = False : .Width = DenoWidth : .Height = 2
            .BorderStyle = BorderStyle.FixedSingle : .BackColor = Color.Black
            ' The line lies one pixel above the denominator row, at YL + 19.
            .Location = New Point(Denos(1).Location.X, Denos(1).Location.Y - 1)
            .BringToFront() : .Tag = "Line"
        End With
    End Sub

    '[a×b]/[c×d]の分数を作る
    Private Sub SetMultNumeOverMultDeno(ByVal Formula As String, YL As Integer)
        ' Draws "[a×b]/[c×d]" the same way as the three-factor version with two factors per row.
        ' It measures both rows, centres the shorter one with VL or VD, draws the numerator above
        ' YL, returns to LNNX, draws the denominator below and runs a line across the longer row.
        Dim Terms As String() = Formula.Split("/")
        Dim FNume As String = Terms(0)
        FNume = FNume.Replace("[", "") : FNume = FNume.Replace("]", "")
        Dim FDeno As String = Terms(1)
        FDeno = FDeno.Replace("[", "") : FDeno = FDeno.Replace("]", "")

        '分子・分母の掛け算を分ける。
        Dim MultTerms As String() = FNume.Split("×")
        Dim MultTerm1 As String = MultTerms(0) : Dim MultTerm2 As String = MultTerms(1)
        Dim MultTerms2 As String() = FDeno.Split("×")
        Dim MultTermA As String = MultTerms2(0) : Dim MultTermB As String = MultTerms2(1)

        Dim LNumeNextXEnd As Integer
        Select Case MultTerm1.Length
            Case 1
                LNumeNextXEnd += WS
            Case 2
                LNumeNextXEnd += WW
            Case 3
                LNumeNextXEnd += WT
        End Select
        LNumeNextXEnd += WA

        Select Case MultTerm2.Length
            Case 1
                LNumeNextXEnd += WS
            Case 2
                LNumeNextXEnd += WW
            Case 3
                LNumeNextXEnd += WT
        End Select

        Dim LDenoNextXEnd As Integer
        Select Case MultTermA.Length
            Case 1
                LDenoNextXEnd += WS
            Case 2
                LDenoNextXEnd += WW
            Case 3
                LDenoNextXEnd += WT
        End Select
        LDenoNextXEnd += WA

        Select Case MultTermB.Length
            Case 1
                LDenoNextXEnd += WS
            Case 2
                LDenoNextXEnd += WW
            Case 3
                LDenoNextXEnd += WT
        End Select

        Dim VL, VD As Integer
        ' For [12×3]/[4×5] the numerator measures 42 + 24 + 28 = 94 and the denominator 28 + 24 +
        ' 28 = 80, so VL = 0 and VD = (94 - 80) \ 2 = 7.
        If LNumeNextXEnd > LDenoNextXEnd Then
            VL = 0 : VD = (LNumeNextXEnd - LDenoNextXEnd) \ 2
        Else
            VD = 0 : VL = (LDenoNextXEnd - LNumeNextXEnd) \ 2
        End If

        Dim Denos(3) As LabelEx          '宣言する分子・分母
        Dim Sign1 As Label  '×を入れるための式
        Dim Sign2 As Label
        For i As Integer = 0 To Denos.Length - 1         '4つのLabelExを宣言する
            Denos(i) = New LabelEx : PicQuestionArea.Controls.Add(Denos(i))
        Next
        For Each Deno As LabelEx In Denos
            With Deno
                .AutoSize = False : .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = NFnt : .Text = ""
            End With
        Next
        Dim LNNX As Integer = NextXL

        '分子の掛け算
        Denos(0).Location = New Point(NextXL + VL, YL - HS \ 2)
        Select Case MultTerm1.Length
            Case 1
                Denos(0).Size = New Size(WS, HS) : NextXL += VL + WS
            Case 2
                Denos(0).Size = New Size(WW, HS) : NextXL += VL + WW
            Case 3
                Denos(0).Size = New Size(WT, HS) : NextXL += VL + WT
        End Select
        Denos(0).Text = MultTerm1 : Denos(0).Name = "NumeA"
        Denos(0).Tag = "NumeA"

        '点の設置
        Sign1 = New Label : PicQuestionArea.Controls.Add(Sign1)
        With Sign1
            .Location = New Point(NextXL, YL - HS \ 2 - 1)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分子の掛け算
        Denos(1).Location = New Point(NextXL, YL - HS \ 2)
        Select Case MultTerm2.Length
            Case 1
                Denos(1).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(1).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(1).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(1).Text = MultTerm2 : Denos(1).Name = "NumeB"
        Denos(1).Tag = "NumeB"

        '分母の始まりに戻す
        NextXL = LNNX
        '分母の掛け算
        Denos(2).Location = New Point(NextXL + VD, YL + HS \ 2)
        Select Case MultTermA.Length
            Case 1
                Denos(2).Size = New Size(WS, HS) : NextXL += VD + WS
            Case 2
                Denos(2).Size = New Size(WW, HS) : NextXL += VD + WW
            Case 3
                Denos(2).Size = New Size(WT, HS) : NextXL += VD + WT
        End Select
        Denos(2).Text = MultTermA : Denos(2).Name = "DenoA"
        Denos(2).Tag = "DenoA"

        Sign2 = New Label : PicQuestionArea.Controls.Add(Sign2)
        With Sign2
            .Location = New Point(NextXL, YL + HS \ 2)
            .Size = New Size(WA, HS) : .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt : .Text = "×" : .Tag = "Sign"
        End With
        NextXL += WA

        '分母の掛け算
        Denos(3).Location = New Point(NextXL, YL + HS \ 2)
        Select Case MultTermB.Length
            Case 1
                Denos(3).Size = New Size(WS, HS) : NextXL += WS
            Case 2
                Denos(3).Size = New Size(WW, HS) : NextXL += WW
            Case 3
                Denos(3).Size = New Size(WT, HS) : NextXL += WT
        End Select
        Denos(3).Text = MultTermB : Denos(3).Name = "DenoB"
        Denos(3).Tag = "DenoB"

        Dim Line As New Label : PicQuestionArea.Controls.Add(Line)
        With Line
            .AutoSize = False : .Width = Math.Max(LNumeNextXEnd, LDenoNextXEnd) : .Height = 2
            .BorderStyle = BorderStyle.FixedSingle : .BackColor = Color.Black
            .Location = New Point(LNNX, Denos(0).Location.Y + HS - 1)
            .BringToFront() : .Tag = "Line"
        End With
    End Sub

    ''' <summary>
    ''' Draws one number written as a/b, w&amp;a/b or a plain integer as up to three boxes. They are
    ''' the whole part "Co"+Suffix at YL, the numerator "Nume"+Suffix 20 px above and the
    ''' denominator "Deno"+Suffix 20 px below, followed by a fraction line. The Suffix (A, B, C or
    ''' empty) keeps names unique within a row so Judge can read them.
    ''' </summary>
    Private Sub SetFraction(Fraction As String, YL As Integer, Suffix As String)
        Dim WholePart As String = "", NumePart As String = "", DenoPart As String = ""
        ' All three boxes are created first; any that still has empty text at the end is disposed.
        Dim Denos(2) As LabelEx
        For i As Integer = 0 To Denos.Length - 1
            Denos(i) = New LabelEx
            ' Adding each box to PicQuestionArea after the form moves it there, since a control
            ' has only one parent.
            Controls.Add(Denos(i)) : PicQuestionArea.Controls.Add(Denos(i))
        Next
        For Each Deno As LabelEx In Denos
            With Deno
                .AutoSize = False : .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter : .Font = NFnt : .Text = ""
            End With
        Next

        ' For "2&1/3", WholePart = "2" and the rest becomes "1/3", so NumePart = "1" and DenoPart =
        ' "3". Text with "&" but no "/" fits none of the branches, and all three parts stay empty.
        If Fraction.Contains("&") AndAlso Fraction.Contains("/") Then
            Dim Location As Integer = Fraction.IndexOf("&")
            WholePart = Fraction.Substring(0, Location)
            Fraction = Fraction.Replace(WholePart & "&", "")
            Location = Fraction.IndexOf("/")
            NumePart = Fraction.Substring(0, Location)
            DenoPart = Fraction.Substring(Location + 1)
        ElseIf Not Fraction.Contains("&") AndAlso Fraction.Contains("/") Then
            Dim Location As Integer = Fraction.IndexOf("/")
            NumePart = Fraction.Substring(0, Location)
            DenoPart = Fraction.Substring(Location + 1)
        ElseIf Not Fraction.Contains("&") AndAlso Not Fraction.Contains("/") Then
            WholePart = Fraction
        End If

        Dim Ts As Integer
        '帯分数で、分子と分母に数がある場合、または帯分数ではない場合
        'Part1 9/9 の場合
        If WholePart <> "" AndAlso NumePart.Length = 1 AndAlso DenoPart.Length = 1 Then
            ' For a mixed number the whole-number box comes first, and the fraction starts WS - 1
            ' px later, overlapping it by one pixel.
            With Denos(0)                               '帯分数の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL) : .Text = WholePart
                .Name = "Co" & Suffix
            End With
            NextXL += WS - 1

            With Denos(1)
                .Size = New Size(WS, HS)                 '分数　分子の場合
                .Location = New Point(NextXL, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)
                .Size = New Size(WS, HS)                 '分数　分母の場合
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += WS
        End If

        'Part2 9/99 の場合
        Ts = (WW - WS) \ 2
        ' Ts = (42 - 28) \ 2 = 7 centres a one-digit box over or under a two-digit one.
        If WholePart <> "" AndAlso NumePart.Length = 1 AndAlso DenoPart.Length = 2 Then
            With Denos(0)                                       '帯分数の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL) : .Text = WholePart
                .Name = "Co" & Suffix
            End With
            NextXL += WS - 1

            With Denos(1)
                .Size = New Size(WS, HS)                         '分数　分子の場合
                .Location = New Point(NextXL + Ts, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)
                .Size = New Size(WW, HS)                         '分数　分母の場合
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += WW
        End If

        'Part3 99/9 の場合
        Ts = (WW - WS) \ 2
        ' Here the denominator is the narrower box, so it is moved Ts px right under the two-digit
        ' numerator.
        If WholePart <> "" AndAlso NumePart.Length = 2 AndAlso DenoPart.Length = 1 Then
            With Denos(0)                                       '帯分数の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL) : .Text = WholePart
                .Name = "Co" & Suffix
            End With
            NextXL += WS - 1

            With Denos(1)
                .Size = New Size(WW, HS)                         '分数　分子の場合
                .Location = New Point(NextXL, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)
                .Size = New Size(WS, HS)                         '分数　分母の場合
                .Location = New Point(NextXL + Ts, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += WW
        End If

        'Part4 99/99 の場合
        If WholePart <> "" AndAlso NumePart.Length = 2 AndAlso DenoPart.Length = 2 Then
            With Denos(0)                                           '帯分数の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL) : .Text = WholePart
                .Name = "Co" & Suffix
            End With
            NextXL += WS - 1

            With Denos(1)
                .Size = New Size(WW, HS)                             '分数　分子の場合
                .Location = New Point(NextXL, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)
                .Size = New Size(WW, HS)                             '分数　分母の場合
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += WW
        End If

        '帯分数ではない場合
        '分子Part1 9/9 の場合
        If WholePart = "" AndAlso NumePart.Length = 1 AndAlso DenoPart.Length = 1 Then
            ' A plain fraction has no whole-number box; the numerator and denominator stand in one
            ' column starting at NextXL.
            With Denos(1)
                .Size = New Size(WS, HS)                 '分数　分子の場合
                .Location = New Point(NextXL, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)
                .Size = New Size(WS, HS)                 '分数　分母の場合
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += WS
        End If

        '帯分数ではない場合
        '分子Part2 9/99 の場合
        Ts = (WW - WS) \ 2
        If WholePart = "" AndAlso NumePart.Length = 1 AndAlso DenoPart.Length = 2 Then
            With Denos(1)                                         '分数　分子の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + Ts, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)                                         '分数　分母の場合
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += 2 * WS
        End If

        '帯分数ではない場合
        '分子Part3 99/9 の場合
        If WholePart = "" AndAlso NumePart.Length = 2 AndAlso DenoPart.Length = 1 Then
            With Denos(1)                            '分数　分子の場合
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)                            '分数　分母の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + Ts, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += 2 * WS
        End If

        '帯分数ではない場合
        '分子Part4 99/99 の場合
        If WholePart = "" AndAlso NumePart.Length = 2 AndAlso DenoPart.Length = 2 Then
            With Denos(1)                            '分数　分子の場合
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)                        '分数　分母の場合
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += 2 * WS
        End If

        '帯分数ではない場合
        '分子Part5 9/999 の場合
        If WholePart = "" AndAlso NumePart.Length = 1 AndAlso DenoPart.Length = 3 Then
            ' Ts = (52 - 28) \ 2 = 12 centres a one-digit numerator over a three-digit
            ' denominator.
            Ts = (WT - WS) \ 2
            With Denos(1)                               '分数　分子の場合
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + Ts, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)                           '分数　分母の場合
                .Size = New Size(WT, HS)
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart
                .Name = "Deno" & Suffix
            End With
            NextXL += 3 * WS
        End If

        '帯分数ではない場合
        '分子Part6 99/999 の場合
        If WholePart = "" AndAlso NumePart.Length = 2 AndAlso DenoPart.Length = 3 Then
            ' Ts = (52 - 42) \ 2 = 5 for a two-digit numerator over a three-digit denominator.
            Ts = (WT - WW) \ 2

            With Denos(1)                               '分数　分子の場合
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL + Ts, YL - HS \ 2) : .Text = NumePart
                .Name = "Nume" & Suffix
            End With

            With Denos(2)                           '分数　分母の場合
                .Size = New Size(WT, HS)
                .Location = New Point(NextXL, YL + HS \ 2) : .Text = DenoPart : .Name = "Deno" & Suffix
            End With
            NextXL += 3 * WS
        End If

        '整数の時
        If WholePart <> "" AndAlso NumePart = "" AndAlso DenoPart = "" Then
            With Denos(0)
                ' A whole number of two or more digits gets width WW.
                If WholePart.Length = 1 Then .Size = New Size(WS, HS) Else .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL) : .Text = WholePart
                .Name = "Co" & Suffix
            End With
            NextXL += WS - 1
        End If

        Dim Line As New Label
        PicQuestionArea.Controls.Add(Line)
        ' Each branch that draws a line resets NextXL to the line's right end, so the advances
        ' above matter only when no line is drawn. A three-digit denominator gets a 51 px line on
        ' top of it, and a two-digit part a 41 px line. A 1/1 fraction gets 27 px, so "3/4" at X
        ' draws the line from X to X+26 and leaves NextXL at X + 26, while an integer alone gets
        ' no line.
        If DenoPart.Length = 3 Then
            With Line
                .AutoSize = False : .Width = WT - 1 : .Height = 2
                .BorderStyle = BorderStyle.FixedSingle : .BackColor = Color.Black
                .Location = New Point(Denos(2).Location.X, Denos(2).Location.Y - 1)
                .BringToFront() : .Tag = "Line"
            End With : NextXL = Line.Location.X + Line.Width - 1
        ElseIf DenoPart.Length <> 3 AndAlso (NumePart.Length = 2 OrElse DenoPart.Length = 2) Then   'NumePart か DenoPart が2桁のとき
            With Line
                .AutoSize = False : .Width = WW - 1 : .Height = 2
                .BorderStyle = BorderStyle.FixedSingle : .BackColor = Color.Black
                ' When the numerator is two digits wide, the line goes under it; otherwise it goes
                ' over the wider denominator.
                If NumePart.Length = 2 Then
                    .Location = New Point(Denos(1).Location.X, Denos(1).Location.Y + HS - 1)
                Else
                    .Location = New Point(Denos(2).Location.X, Denos(2).Location.Y - 1)
                End If

                .BringToFront() : .Tag = "Line"
            End With : NextXL = Line.Location.X + Line.Width - 1
        ElseIf DenoPart.Length <> 3 AndAlso NumePart.Length = 1 AndAlso DenoPart.Length = 1 Then
            With Line
                .AutoSize = False : .Width = WS - 1 : .Height = 2
                .BorderStyle = BorderStyle.FixedSingle : .Location = New Point(Denos(1).Location.X, Denos(1).Location.Y + HS - 1)
                .BackColor = Color.Black : .BringToFront() : .Tag = "Line"
            End With : NextXL = Line.Location.X + Line.Width - 1
        Else : Line.Dispose()
        End If

        '使わないLabelExの破棄
        For Each Deno As LabelEx In Denos
            ' Boxes still without text, such as the whole-number box of a plain fraction, are
            ' disposed, which removes them from PicQuestionArea so Judge never reads them.
            If Deno.Text = "" Then Deno.Dispose()
        Next
    End Sub

    'GCDを計算する
    Function GCD(N1 As Integer, N2 As Integer) As Integer
        ' Finds the greatest common divisor by trying each i from 1 to the larger absolute value
        ' and keeping the last one that divides both; GCD(12, 18) ends on 6. GCD(0, n) returns n,
        ' and GCD(0, 0) returns 0 because the loop never runs.
        N1 = Math.Abs(N1) : N2 = Math.Abs(N2)
        Dim Result As Integer
        For i As Integer = 1 To Math.Max(N1, N2)
            If N1 Mod i = 0 AndAlso N2 Mod i = 0 Then Result = i
        Next
        Return Result
    End Function


End Class
