''' <summary>
''' パスワード入力（伏字）
''' </summary>
Public Class PasswordDialog
    Inherits Form

    Friend WithEvents LblMsg1 As New Label
    Friend WithEvents TxtPwd1 As New TextBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LblMsg1.Location = New Point(16, 16)
        Me.LblMsg1.AutoSize = True
        Me.TxtPwd1.Location = New Point(16, 44)
        Me.TxtPwd1.Size = New Size(280, 24)
        Me.TxtPwd1.PasswordChar = "*"c
        Me.TxtPwd1.ImeMode = ImeMode.Disable
        Me.BtnOk1.DialogResult = DialogResult.OK
        Me.Controls.Add(Me.LblMsg1)
        Me.Controls.Add(Me.TxtPwd1)
        Me.BackColor = BackgroundColor
        a_DiaSet(Me, 312, 124, Me.BtnOk1, "ＯＫ", Me.BtnCan1, "キャンセル", True)
    End Sub

    '---------------------------------------------------------------------------
    '　機能：パスワード入力
    '　引数：(O) bRetChk ：True 入力確定／False キャンセル
    '　戻値：入力したパスワード（キャンセル時は ""）
    '---------------------------------------------------------------------------
    Public Function q_Pwd(qMsg As String, qTtl As String, qDef As String, ByRef bRetChk As Boolean) As String

        Me.Text = qTtl
        LblMsg1.Text = qMsg
        TxtPwd1.Text = qDef
        TxtPwd1.Select()

        ' ShowDialog blocks until the form closes. bRetChk is True only when it returns OK, which
        ' BtnOk1 gives through its DialogResult. Cancel or closing the window yields False and an
        ' empty result.
        bRetChk = (Me.ShowDialog() = DialogResult.OK)
        If bRetChk Then
            q_Pwd = TxtPwd1.Text
        Else
            q_Pwd = ""
        End If
        ' The text is cleared after the result is taken, so the typed password does not stay in
        ' the control after the call returns.
        TxtPwd1.Text = ""

    End Function

End Class
