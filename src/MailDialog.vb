''' <summary>
''' 独自メーラー（mlx1）：表示中の顧客のメールアドレス宛に、件名・本文（設定の既定値）を付けてメールソフトへ渡す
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
        Me.BtnSnd1.Text = "メーラーへ(&S)"
        Me.BtnSnd1.Location = New Point(270, 330)
        Me.BtnSnd1.Size = New Size(100, 30)
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.Location = New Point(376, 330)
        Me.BtnClo1.Size = New Size(100, 30)
        Me.BtnClo1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.TxtTo1)
        Me.Controls.Add(Me.TxtSub1)
        Me.Controls.Add(Me.TxtBdy1)
        Me.Controls.Add(Me.BtnSnd1)
        Me.Controls.Add(Me.BtnClo1)
        Me.CancelButton = Me.BtnClo1
        Me.ClientSize = New Size(492, 374)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "MailDialog"
    End Sub

    Private Sub MailDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim qNme As String = ""

        Me.Text = z1AppNme & "－「独自メーラー」"
        Me.BackColor = BackgroundColor
        With AaxRecordLoader.Header
            TxtTo1.Text = SpreadReader.qXss_GetTxt(o1FrmAab1.XssAab1, 2, .HeaderMail)
            If .HeaderName1 > 0 Then qNme = SpreadReader.qXss_GetTxt(o1FrmAab1.XssAab1, 2, .HeaderName1)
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

        Dim qBcc As String = ""

        With AaxRecordLoader.IniData
            If .CheckMailBcc Then qBcc = .MailAddress
        End With
        MessageForm.a_MailExe(TxtTo1.Text, "", qBcc, TxtSub1.Text, TxtBdy1.Text, "")
        Close()

    End Sub

End Class
