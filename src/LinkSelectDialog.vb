''' <summary>
''' 項目紐付け（lnk1）：CurrentLink.Kind 1（文字部）／2（日付部）の紐付け先を CurrentLink.LinkNumber で返す
''' </summary>
Public Class LinkSelectDialog
    Inherits Form

    Friend WithEvents LstLnk1 As New ListBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LstLnk1.Location = New Point(16, 16)
        Me.LstLnk1.Size = New Size(260, 250)
        Me.BtnOk1.Text = "紐付け(&O)"
        Me.BtnOk1.Location = New Point(70, 276)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(176, 276)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.LstLnk1)
        Me.Controls.Add(Me.BtnOk1)
        Me.Controls.Add(Me.BtnCan1)
        Me.AcceptButton = Me.BtnOk1
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(292, 320)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "LinkSelectDialog"
    End Sub

    Private Sub LinkSelectDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = z1AppNme & "－「項目紐付け」"
        Me.BackColor = BackgroundColor
        With CurrentLink
            .IsEntered = False
            ' 番号は LinkItem の LinkNumber、名称は aZzc_LnkSet のボタン表示
            Select Case .Kind
                Case 2
                    LstLnk1.Items.AddRange({"年齢", "年数", "お知らせ"})
                Case Else
                    LstLnk1.Items.AddRange({"●郵便番号", "●住所1", "住所2", "住所3", "○郵便番号", "○住所", "名前1", "名前2", "名前3",
                                            "メール", "URL", "バーコード", "重複禁止", "電話番号"})
            End Select
            If .LinkNumber >= 1 And .LinkNumber <= LstLnk1.Items.Count Then
                LstLnk1.SelectedIndex = .LinkNumber - 1
            Else
                LstLnk1.SelectedIndex = 0
            End If
        End With

    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click, LstLnk1.DoubleClick
        With CurrentLink
            .LinkNumber = LstLnk1.SelectedIndex + 1
            .IsEntered = True
        End With
        Close()
    End Sub

End Class
