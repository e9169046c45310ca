Imports System.Net
Imports System.Net.Mail

''' <summary>
''' 独自メーラー（mlx1）：表示中の顧客のメールアドレス宛に、件名・本文（設定の既定値）を付けて、設定の SMTP サーバーで送る
''' </summary>
Public Class MailDialog
    Inherits Form

    Friend WithEvents TxtTo1 As New TextBox
    Friend WithEvents TxtSub1 As New TextBox
    Friend WithEvents TxtBdy1 As New TextBox
    Friend WithEvents BtnSnd1 As New Button
    Friend WithEvents BtnClo1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.TxtTo1.Location = New Point(16, 16)
        Me.TxtTo1.Size = New Size(460, 24)
        Me.TxtSub1.Location = New Point(16, 48)
        Me.TxtSub1.Size = New Size(460, 24)
        Me.TxtBdy1.Location = New Point(16, 80)
        Me.TxtBdy1.Size = New Size(460, 240)
        Me.TxtBdy1.Multiline = True
        Me.TxtBdy1.ScrollBars = ScrollBars.Vertical
        Me.Controls.Add(Me.TxtTo1)
        Me.Controls.Add(Me.TxtSub1)
        Me.Controls.Add(Me.TxtBdy1)
        a_DiaSet(Me, 492, 374, Me.BtnSnd1, "送信(&S)", Me.BtnClo1, "閉じる", False)
    End Sub

    Private Sub MailDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim qNme As String = ""

        Me.Text = z1AppNme & "－「独自メーラー」"
        Me.BackColor = BackgroundColor
        With AaxRecordLoader.Header
            ' The recipient is the text in the data column of the basic input sheet, at the
            ' header's mail row.
            TxtTo1.Text = SpreadReader.qXss_GetTxt(o1FrmAab1.XssAab1, z1ColAabDat1, .HeaderMail)
            ' A name row of 0 or less leaves qNme empty, and that skips the salutation below.
            If .HeaderName1 > 0 Then qNme = SpreadReader.qXss_GetTxt(o1FrmAab1.XssAab1, z1ColAabDat1, .HeaderName1)
        End With
        With AaxRecordLoader.IniData
            TxtSub1.Text = .MailTitle
            If .CheckMailName AndAlso qNme <> "" Then
                TxtBdy1.Text = qNme & "　様" & vbCrLf & vbCrLf & .MailBody
            Else
                TxtBdy1.Text = .MailBody
            End If
        End With

    End Sub

    Private Sub BtnSnd1_Click(sender As Object, e As EventArgs) Handles BtnSnd1.Click

        Dim nErr As Integer = 0
        Dim qErr As String = ""

        ' 送れなければ エラーを表示して再試行を聞く
        Do
            ' Each attempt builds a new message and SMTP client under Using, so both are disposed
            ' whether Send succeeds or throws.
            Try
                With AaxRecordLoader.IniData
                    ' A non-numeric port makes CInt throw here, and an empty address makes To.Add
                    ' throw; both end in the retry prompt.
                    Using oMal As New MailMessage, oSmtp As New SmtpClient(.MailSmtpServer, CInt(.qMlxPort))
                        oMal.From = New MailAddress(.MailAddress, .MailName)
                        oMal.To.Add(TxtTo1.Text)
                        If .CheckMailBcc Then oMal.Bcc.Add(.MailAddress)
                        oMal.Subject = TxtSub1.Text
                        oMal.SubjectEncoding = System.Text.Encoding.UTF8
                        oMal.Body = TxtBdy1.Text
                        oMal.BodyEncoding = System.Text.Encoding.UTF8
                        oSmtp.Credentials = New NetworkCredential(.MailUser, .MailPassword)
                        oSmtp.Send(oMal)
                    End Using
                End With
                ' Only a successful send closes the dialog; declining the retry leaves it open
                ' with the text kept.
                Close()
                Exit Sub
            Catch ex As Exception
                ' nErr and qErr are passed through a_NetErr into b_ErrRetry's message, and
                ' choosing retry repeats the whole attempt.
                a_NetErr(ex, nErr, qErr)
            End Try
        Loop While MessageForm.b_ErrRetry(nErr, "メール送信エラー", qErr)

    End Sub

End Class
