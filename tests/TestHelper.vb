'フォームの既定のインスタンスを共有するので、テストは順番に実行する。
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト共通の手順。フォームは My.Forms の既定のインスタンスを使い、プログラムと同じようにつなぐ。
''' </summary>
Public Class FormTestBase
    Implements IDisposable

    ''' <summary>
    ''' This is the same folder that FormMain reads ChallengeTimes.txt from.
    ''' </summary>
    Protected ReadOnly PartsDir As String = Path.Combine(Application.StartupPath, "Parts")

    ''' <summary>
    ''' FormStage は Application.StartupPath\Parts の効果音・画像を読み、結果を書く。テスト ホストの
    ''' フォルダーにも同じ Parts を置き、前回の結果ファイルを消しておく。
    ''' </summary>
    Public Sub New()
        ' The Parts files copied with the test build sit under BaseDirectory, which can differ
        ' from StartupPath under a test host.
        Dim Source As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Parts")
        Directory.CreateDirectory(PartsDir)
        For Each F As String In Directory.GetFiles(Source)
            ' Overwriting lets a second run copy over the files from the first.
            File.Copy(F, Path.Combine(PartsDir, Path.GetFileName(F)), True)
        Next
        ' File.Delete does nothing when the file is missing, so every test starts with no results
        ' and all counts at 0.
        File.Delete(Path.Combine(PartsDir, "result.txt"))
        File.Delete(Path.Combine(PartsDir, "ChallengeTimes.txt"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' After Dispose, the next My.Forms access makes a fresh form, so no state carries over
        ' between tests.
        My.Forms.FormStage.Dispose()
        My.Forms.FormTryOrNot.Dispose()
        My.Forms.FormMain.Dispose()
    End Sub

    ''' <summary>ステージと問題を FormMain に置いて隠し、FormStage を開いて最初の問題を出す。</summary>
    Protected Function StartStage(Stage As Integer, ParamArray Questions As String()) As FormStage
        With My.Forms.FormMain
            ' The questions are set directly instead of through GetQues, so tests play fixed
            ' problems.
            .NowStage = Stage : .Question = Questions.ToList()
            .Hide()
        End With
        Dim Fs As FormStage = My.Forms.FormStage
        Fs.Show()
        Fs.BtnQuestion.PerformClick()
        Return Fs
    End Function

    Protected Function Box(Fs As FormStage, Name As String) As LabelEx
        ' Single throws if no box, or more than one box, has the name.
        Return Fs.PicQuestionArea.Controls.OfType(Of LabelEx)().Single(Function(l) l.Name = Name)
    End Function

    ''' <summary>
    ''' 手順の答え（HowToCalc の形）の数を、同じ形の入力欄に名前の順で入れる。
    ''' "[a×b]/[c×d]" は NumeA, NumeB, DenoA, DenoB、"a/b×c/d" は NumeA, DenoA, NumeB, DenoB。
    ''' </summary>
    Protected Sub FillStep(Fs As FormStage, Answer As String)
        ' Only the first alternative before "Or" is typed.
        Answer = Answer.Split({"Or"}, StringSplitOptions.None)(0)
        Dim Numbers As String() = Regex.Matches(Answer, "\d+").Cast(Of Match)().Select(Function(m) m.Value).ToArray()
        Dim Boxes As List(Of LabelEx) = Fs.PicQuestionArea.Controls.OfType(Of LabelEx)().ToList()
        Dim Names As New List(Of String)
        ' A single box takes the whole answer, for example "2".
        If Boxes.Count = 1 Then
            Names.Add(Boxes(0).Name)
        ElseIf Answer.StartsWith("[") Then
            For Each Part As String In Answer.Split("/"c)
                Dim Count As Integer = Part.Split("×"c).Length
                Dim Kind As String = If(Names.Count = 0, "Nume", "Deno")
                For i As Integer = 0 To Count - 1
                    ' The factor counts pick the names: "[2×3]/[4]" gives NumeA, NumeB and Deno.
                    Names.Add(Kind & If(Count = 1, "", ChrW(AscW("A") + i)))
                Next
            Next
        Else
            Dim Count As Integer = Answer.Split("×"c).Length
            For i As Integer = 0 To Count - 1
                Dim Suffix As String = If(Count = 1, "", ChrW(AscW("A") + i).ToString)
                ' "3/2×2/3" gives NumeA, DenoA, NumeB, DenoB, and "10/21" gives Nume, Deno.
                Names.Add("Nume" & Suffix) : Names.Add("Deno" & Suffix)
            Next
        End If
        For i As Integer = 0 To Names.Count - 1
            ' Numbers are matched to names by position, so the digit order of the answer must
            ' follow this name order.
            Box(Fs, Names(i)).Text = Numbers(i)
        Next
    End Sub

    ''' <summary>プログラムの HowToCalc が出す、その問題の手順ごとの答え。</summary>
    Protected Function Answers(Question As String) As List(Of String)
        Return New HowToCalc(Question).ResultRightAnswer()
    End Function

    ''' <summary>コントロールをマウスでクリックしたときと同じ MouseClick イベントを起こす。</summary>
    Protected Sub MouseClick(Target As Control, Button As MouseButtons)
        ' OnMouseClick is protected, so it is called through reflection, and the event reports one
        ' click at (1, 1).
        GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(Target, {New MouseEventArgs(Button, 1, 1, 1, 0)})
    End Sub

    ''' <summary>
    ''' モーダルで開かれるダイアログを、開いたときにテストから操作して閉じる（待ち続けないため）。
    ''' </summary>
    Protected Sub WhenShown(Dialog As Form, Action As Action)
        ' Shown fires once the modal dialog's message loop is running, so the action can click its
        ' buttons and close it.
        AddHandler Dialog.Shown, Sub() Action()
    End Sub

    ''' <summary>キーパッドで数字を押して「決定」する。</summary>
    Protected Sub Type(Pad As FormSoftwareKey, Digits As String)
        For Each D As Char In Digits
            ' Buttons are found by name, so Digits may hold only the characters 0 to 9.
            DirectCast(Pad.Controls("Btn" & D), Button).PerformClick()
        Next
        Pad.BtnOK.PerformClick()
    End Sub
End Class
