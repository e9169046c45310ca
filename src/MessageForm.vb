''' <summary>
''' メッセージ表示（情報・質問・警告・エラー）、エラー再試行、URL・メーラー起動
''' </summary>
Public Class MessageForm
    Inherits Form

    Friend WithEvents PicIco1 As New PictureBox
    Friend WithEvents LblMsg1 As New Label
    Friend WithEvents BtnAns1 As New Button
    Friend WithEvents BtnAns2 As New Button
    Friend WithEvents BtnAns3 As New Button
    Friend WithEvents TmrSec1 As New Timer

    Private nAns As Integer = 0         '回答（1:はい/ＯＫ 2:いいえ 3:キャンセル）
    Private nAnsNon As Integer = 0      '何もしない回答（×・時間切れ）
    Private nSecRst As Integer = 0      '自動で閉じるまでの残り秒

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.PicIco1.Location = New Point(16, 16)
        Me.PicIco1.Size = New Size(32, 32)
        Me.LblMsg1.Location = New Point(60, 20)
        Me.BtnAns1.Size = New Size(100, 30)
        Me.BtnAns2.Size = New Size(100, 30)
        Me.BtnAns3.Size = New Size(100, 30)
        Me.TmrSec1.Interval = 1000
        Me.Controls.Add(Me.PicIco1)
        Me.Controls.Add(Me.LblMsg1)
        Me.Controls.Add(Me.BtnAns1)
        Me.Controls.Add(Me.BtnAns2)
        Me.Controls.Add(Me.BtnAns3)
        Me.BackColor = BackgroundColor
        a_DiaFrm(Me)
    End Sub

    '---------------------------------------------------------------------------
    '　機能：メッセージ表示
    '　引数：nKnd 1:情報 2:質問（はい/いいえ） 3:警告 4:エラー -2:質問（はい/いいえ/キャンセル）
    '　　　：nSec 0以外：その秒数で「何もしない回答」で自動で閉じる
    '　戻値：1:ＯＫ・はい 2:いいえ 3:キャンセル
    '---------------------------------------------------------------------------
    Public Function n_MsgBox(nKnd As Integer, qMsg As String, qTtl As String, nSec As Integer, bBep As Boolean) As Integer

        ' Any kind other than 2, -2, 3 and 4, including 1, shows the information icon with one OK
        ' button.
        Select Case nKnd
            Case 2
                ' The argument after bBep is the answer used for the close box, Esc and timeout: 2
                ' here means "いいえ", and 3 in the three-button form means キャンセル.
                n_MsgBox = nMsg_Shw(SystemIcons.Question, qMsg, qTtl, nSec, bBep, 2, "はい(&Y)", "いいえ(&N)")
            Case -2
                n_MsgBox = nMsg_Shw(SystemIcons.Question, qMsg, qTtl, nSec, bBep, 3, "はい(&Y)", "いいえ(&N)", "キャンセル")
            Case 3
                n_MsgBox = nMsg_Shw(SystemIcons.Warning, qMsg, qTtl, nSec, bBep, 1, "ＯＫ")
            Case 4
                n_MsgBox = nMsg_Shw(SystemIcons.Error, qMsg, qTtl, nSec, bBep, 1, "ＯＫ")
            Case Else
                n_MsgBox = nMsg_Shw(SystemIcons.Information, qMsg, qTtl, nSec, bBep, 1, "ＯＫ")
        End Select

    End Function

    '---------------------------------------------------------------------------
    '　機能：エラー表示と再試行確認
    '　戻値：True:再試行する
    '---------------------------------------------------------------------------
    Public Function b_ErrRetry(ByRef nErr As Integer, qTtl As String, ByRef qErr As String) As Boolean

        Dim qMsg As String = "エラーがありました。" & vbCrLf & vbCrLf _
                           & "エラー内容(" & nErr.ToString & ")： " & qErr & vbCrLf & vbCrLf _
                           & "再試行しますか？"

        ' Two buttons with nNon 2 and no timer, so only 再試行 returns True; キャンセル, Esc and the close
        ' box all return False.
        b_ErrRetry = (nMsg_Shw(SystemIcons.Error, qMsg, "■ " & qTtl & " ■", 0, True, 2, "再試行(&R)", "キャンセル") = 1)

    End Function

    '---------------------------------------------------------------------------
    '　機能：URL（ファイル）をシステムの既定プログラムで開く
    '---------------------------------------------------------------------------
    Public Function b_UrlExe(qUrl As String, qArg As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        ' Stays False, with nRetErr and qRetErr filled, when starting the process throws;
        ' otherwise it ends True.
        b_UrlExe = False
        Try
            Dim oPsi As New ProcessStartInfo(qUrl)
            ' An empty qArg leaves Arguments unset.
            If qArg <> "" Then oPsi.Arguments = qArg
            oPsi.UseShellExecute = True
            ' Mono's shell execute on Linux finds xdg-open but never starts it: xdg-open is started here
            If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Environment.OSVersion.Platform = PlatformID.Unix Then
                oPsi = New ProcessStartInfo("xdg-open", """" & qUrl & """ " & qArg) With {.UseShellExecute = False}
            End If
            Process.Start(oPsi)
        Catch ex As Exception
            ' Inside a Catch block Err holds the caught exception, so its number is returned along
            ' with the message.
            nRetErr = Err.Number
            qRetErr = ex.Message
            Exit Function
        End Try
        b_UrlExe = True

    End Function

    '---------------------------------------------------------------------------
    '　機能：メーラー起動（mailto: を既定のメールソフトへ渡す）
    '　　　　qAtt（添付）は mailto: で渡せないため 本文末尾にパスを記す
    '---------------------------------------------------------------------------
    Public Sub a_MailExe(qTo As String, qCc As String, qBcc As String, qSub As String, qBdy As String, qAtt As String)

        Dim nErr As Integer = 0
        Dim qErr As String = ""
        Dim qArg As String = ""

        ' Example: qCc "a@b" and qSub "Hi" build "&cc=a%40b&subject=Hi", and the leading "&"
        ' becomes "?" below. The attachment path is added to the body after a line break.
        If qAtt <> "" Then qBdy = qBdy & vbCrLf & qAtt
        If qCc <> "" Then qArg &= "&cc=" & Uri.EscapeDataString(qCc)
        If qBcc <> "" Then qArg &= "&bcc=" & Uri.EscapeDataString(qBcc)
        If qSub <> "" Then qArg &= "&subject=" & Uri.EscapeDataString(qSub)
        If qBdy <> "" Then qArg &= "&body=" & Uri.EscapeDataString(qBdy)
        If qArg <> "" Then qArg = "?" & qArg.Substring(1)

        ' If the mail program cannot be started, a warning is shown that closes itself after 30
        ' seconds.
        If Not b_UrlExe("mailto:" & Uri.EscapeUriString(qTo) & qArg, "", nErr, qErr) Then
            q0Msg = "メールソフト（メーラー）起動中にエラーがありました。" & vbCrLf & vbCrLf _
                  & "エラー内容(" & nErr.ToString & ")： " & qErr
            q0Ttl = "■ メーラー起動エラー ■"
            n0Dmy = n_MsgBox(3, q0Msg, q0Ttl, 30, True)
        End If

    End Sub

    '---------------------------------------------------------------------------
    '　機能：表示本体（qBtnA の左から 1,2,3 を返す。×・時間切れは nNon）
    '---------------------------------------------------------------------------
    Private Function nMsg_Shw(oIco As Icon, qMsg As String, qTtl As String, nSec As Integer, bBep As Boolean,
                              nNon As Integer, ParamArray qBtnA() As String) As Integer

        ' 表示中に呼ばれた場合（タイマー等）は 別のインスタンスで表示
        If Me.Visible Then
            ' The nested instance is disposed once it returns its answer, so this instance's
            ' controls and answer state are left as they were.
            Using oFrm As New MessageForm
                Return oFrm.nMsg_Shw(oIco, qMsg, qTtl, nSec, bBep, nNon, qBtnA)
            End Using
        End If

        Dim oBtnA() As Button = {BtnAns1, BtnAns2, BtnAns3}
        Dim nBtn As Integer
        Dim nWid As Integer

        Me.Text = qTtl
        PicIco1.Image = oIco.ToBitmap()
        LblMsg1.Text = qMsg
        LblMsg1.Size = TextRenderer.MeasureText(qMsg, LblMsg1.Font, New Size(520, 0), TextFormatFlags.WordBreak)   '幅520で折り返した全行の大きさ
        ' Width is the largest of label width plus 80, 110 per button plus 30, and 300. A 200-wide
        ' label with two buttons gives max(280, 250, 300) = 300.
        nWid = Math.Max(LblMsg1.Width + 80, qBtnA.Length * 110 + 30)
        nWid = Math.Max(nWid, 300)
        Me.ClientSize = New Size(nWid, Math.Max(LblMsg1.Height, 32) + 90)
        For nBtn = 0 To 2
            With oBtnA(nBtn)
                .Visible = nBtn < qBtnA.Length
                If nBtn < qBtnA.Length Then
                    .Text = qBtnA(nBtn)
                    ' Buttons are right-aligned 110 apart; in that 300-wide example they sit at x
                    ' = 70 and x = 180, 45 above the bottom.
                    .Location = New Point(nWid - (qBtnA.Length - nBtn) * 110 - 10, Me.ClientSize.Height - 45)
                End If
            End With
        Next
        Me.AcceptButton = BtnAns1
        ' nNon is 1-based and must lie between 1 and the button count. Esc clicks that button,
        ' which makes it return nNon.
        Me.CancelButton = oBtnA(nNon - 1)

        ' Starting nAns at nNon makes the close box, which sets no answer, return the do-nothing
        ' answer.
        nAns = nNon
        nAnsNon = nNon
        nSecRst = nSec
        ' With nSec 0 or less the timer never starts, so the dialog waits for a button.
        TmrSec1.Enabled = nSec > 0

        If bBep Then
            ' A failing beep is ignored, so the message is still shown.
            Try
                Beep()
            Catch ex As Exception
            End Try
        End If

        ' The function goes on only after a button, Esc, the close box or the timer closes the
        ' dialog.
        Me.ShowDialog()
        TmrSec1.Enabled = False

        Return nAns

    End Function

    Private Sub BtnAns1_Click(sender As Object, e As EventArgs) Handles BtnAns1.Click
        nAns = 1 : Me.Close()
    End Sub

    Private Sub BtnAns2_Click(sender As Object, e As EventArgs) Handles BtnAns2.Click
        nAns = 2 : Me.Close()
    End Sub

    Private Sub BtnAns3_Click(sender As Object, e As EventArgs) Handles BtnAns3.Click
        nAns = 3 : Me.Close()
    End Sub

    Private Sub TmrSec1_Tick(sender As Object, e As EventArgs) Handles TmrSec1.Tick
        ' 時間切れは「何もしない回答」で閉じる
        nSecRst -= 1
        ' The interval is 1000 ms, so nSec 30 closes the dialog after about 30 ticks.
        If nSecRst <= 0 Then
            TmrSec1.Enabled = False
            nAns = nAnsNon
            Me.Close()
        End If
    End Sub

End Class
