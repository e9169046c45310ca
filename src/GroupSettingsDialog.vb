''' <summary>
''' グループ管理（grp1）：グループ名（o0GrpA）を編集し、グループファイル（kob7x.grp）へ保存
''' </summary>
Public Class GroupSettingsDialog
    Inherits Form

    Friend WithEvents DgvGrp1 As New DataGridView
    Friend WithEvents BtnSve1 As New Button
    Friend WithEvents BtnClo1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.DgvGrp1.Location = New Point(16, 16)
        Me.DgvGrp1.Size = New Size(400, 300)
        Me.DgvGrp1.AllowUserToAddRows = False
        Me.DgvGrp1.AllowUserToDeleteRows = False
        Me.DgvGrp1.RowHeadersVisible = False
        Me.DgvGrp1.Columns.Add("ColNbr", "番号")
        Me.DgvGrp1.Columns.Add("ColGrp", "グループ名")
        Me.DgvGrp1.Columns(0).ReadOnly = True
        Me.DgvGrp1.Columns(0).Width = 60
        Me.DgvGrp1.Columns(1).Width = 320
        Me.BtnSve1.Text = "保存(&S)"
        Me.BtnSve1.Location = New Point(210, 326)
        Me.BtnSve1.Size = New Size(100, 30)
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.Location = New Point(316, 326)
        Me.BtnClo1.Size = New Size(100, 30)
        Me.BtnClo1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.DgvGrp1)
        Me.Controls.Add(Me.BtnSve1)
        Me.Controls.Add(Me.BtnClo1)
        Me.CancelButton = Me.BtnClo1
        Me.ClientSize = New Size(432, 370)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "GroupSettingsDialog"
    End Sub

    Private Sub GroupSettingsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nGrp As Integer

        Me.Text = z1AppNme & "－「グループ管理」"
        Me.BackColor = BackgroundColor
        For nGrp = 1 To o1Max.GroupLimit
            DgvGrp1.Rows.Add(nGrp.ToString("000"), o0GrpA(nGrp).qGrp)
        Next

    End Sub

    Private Sub BtnSve1_Click(sender As Object, e As EventArgs) Handles BtnSve1.Click

        Dim nGrp As Integer

        DgvGrp1.EndEdit()
        For nGrp = 1 To DgvGrp1.Rows.Count
            o0GrpA(nGrp).qGrp = CStr(If(DgvGrp1.Rows(nGrp - 1).Cells(1).Value, "")).Trim()
        Next

        ' 保存失敗時は SaveOrLoadGroup がエラー表示する
        If SaveOrLoadGroup("sve", o0App.nGrpNow, o0GrpA(o0App.nGrpNow).nFilS) = "" Then
            q0Msg = "グループ名を保存しました。"
            q0Ttl = "■ グループ管理 ■"
            n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
            Close()
        End If

    End Sub

End Class
