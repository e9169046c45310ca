''' <summary>
''' インポート・エクスポート設定（dio1）：CurrentTransfer.Kind 11/21 インポート、12/22 エクスポート
''' ファイル（LocalData.FilePath）、区切り・囲み記号、見出し行等と、エクスポートの行範囲（nRowStt～nRowEnd）を返す
''' </summary>
Public Class TransferDialog
    Inherits Form

    Friend WithEvents TxtFil1 As New TextBox
    Friend WithEvents BtnRef1 As New Button
    Friend WithEvents CboFld1 As New ComboBox
    Friend WithEvents CboDat1 As New ComboBox
    Friend WithEvents ChkHed1 As New CheckBox
    Friend WithEvents ChkHst1 As New CheckBox
    Friend WithEvents ChkUpd1 As New CheckBox
    Friend WithEvents NumStt1 As New NumericUpDown
    Friend WithEvents NumEnd1 As New NumericUpDown
    Friend WithEvents LblRow1 As New Label
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.TxtFil1.Location = New Point(16, 16)
        Me.TxtFil1.Size = New Size(380, 24)
        Me.BtnRef1.Text = "参照..."
        Me.BtnRef1.Location = New Point(402, 14)
        Me.BtnRef1.Size = New Size(80, 28)
        Me.CboFld1.Location = New Point(16, 52)
        Me.CboFld1.Size = New Size(180, 24)
        Me.CboFld1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboFld1.Items.AddRange({"区切り：タブ", "区切り：カンマ", "区切り：セミコロン", "区切り：半角スペース", "区切り：全角スペース"})
        Me.CboDat1.Location = New Point(210, 52)
        Me.CboDat1.Size = New Size(180, 24)
        Me.CboDat1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboDat1.Items.AddRange({"囲み：なし", "囲み：""", "囲み：'"})
        Me.ChkHed1.Text = "見出し行を付ける"
        Me.ChkHed1.Location = New Point(16, 88)
        Me.ChkHed1.AutoSize = True
        Me.ChkHst1.Text = "履歴集計も出力"
        Me.ChkHst1.Location = New Point(170, 88)
        Me.ChkHst1.AutoSize = True
        Me.ChkUpd1.Text = "更新日も出力"
        Me.ChkUpd1.Location = New Point(320, 88)
        Me.ChkUpd1.AutoSize = True
        Me.NumStt1.Location = New Point(16, 120)
        Me.NumStt1.Size = New Size(100, 24)
        Me.LblRow1.Text = "行目　～"
        Me.LblRow1.Location = New Point(120, 124)
        Me.LblRow1.AutoSize = True
        Me.NumEnd1.Location = New Point(180, 120)
        Me.NumEnd1.Size = New Size(100, 24)
        Me.BtnOk1.Text = "実行(&O)"
        Me.BtnOk1.Location = New Point(276, 160)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(382, 160)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({Me.TxtFil1, Me.BtnRef1, Me.CboFld1, Me.CboDat1, Me.ChkHed1, Me.ChkHst1, Me.ChkUpd1, Me.NumStt1, Me.LblRow1, Me.NumEnd1, Me.BtnOk1, Me.BtnCan1})
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(498, 204)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "TransferDialog"
    End Sub

    Private ReadOnly Property bExp As Boolean
        Get
            Return CurrentTransfer.Kind = 12 Or CurrentTransfer.Kind = 22
        End Get
    End Property

    Private Sub TransferDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Select Case CurrentTransfer.Kind
            Case 11 : Me.Text = z1AppNme & "－「「一覧選択」インポート」"
            Case 12 : Me.Text = z1AppNme & "－「「一覧選択」エクスポート」"
            Case 21 : Me.Text = z1AppNme & "－「「履歴入力」インポート」"
            Case Else : Me.Text = z1AppNme & "－「「履歴入力」エクスポート」"
        End Select
        Me.BackColor = BackgroundColor
        CurrentTransfer.IsEntered = False

        With AaxRecordLoader.LocalData
            TxtFil1.Text = .FilePath
            CboFld1.SelectedIndex = If(.ComboMarkField >= 1 And .ComboMarkField <= 5, .ComboMarkField - 1, 0)
            CboDat1.SelectedIndex = If(.ComboMarkDate >= 1 And .ComboMarkDate <= 3, .ComboMarkDate - 1, 0)
            ChkHed1.Checked = .bAddHed
            ChkHst1.Checked = .bExpHst
            ChkUpd1.Checked = .bExpUpd
        End With
        ' 見出し行と行範囲はエクスポートのみ、履歴集計・更新日は一覧選択エクスポートのみ
        ChkHed1.Visible = bExp
        ChkHst1.Visible = CurrentTransfer.Kind = 12
        ChkUpd1.Visible = CurrentTransfer.Kind = 12
        NumStt1.Visible = bExp
        NumEnd1.Visible = bExp
        LblRow1.Visible = bExp
        With CurrentTransfer
            NumStt1.Minimum = 1 : NumStt1.Maximum = Math.Max(.nRowEnd, 1)
            NumEnd1.Minimum = 1 : NumEnd1.Maximum = Math.Max(.nRowEnd, 1)
            NumStt1.Value = Math.Min(Math.Max(.nRowStt, 1), NumStt1.Maximum)
            NumEnd1.Value = NumEnd1.Maximum
        End With

    End Sub

    Private Sub BtnRef1_Click(sender As Object, e As EventArgs) Handles BtnRef1.Click

        Dim oDia As FileDialog
        If bExp Then oDia = New SaveFileDialog Else oDia = New OpenFileDialog
        Using oDia
            oDia.Filter = "テキストファイル (*.txt;*.csv)|*.txt;*.csv|すべてのファイル (*.*)|*.*"
            oDia.FileName = TxtFil1.Text
            If oDia.ShowDialog(Me) = DialogResult.OK Then TxtFil1.Text = oDia.FileName
        End Using

    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click

        If TxtFil1.Text.Trim = "" Then
            q0Msg = "ファイルを指定してください。"
            q0Ttl = "■ ファイル未指定 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
            Exit Sub
        End If
        If NumStt1.Value > NumEnd1.Value Then
            q0Msg = "開始行が 終了行より後になっています。"
            q0Ttl = "■ 行範囲 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
            Exit Sub
        End If

        With AaxRecordLoader.LocalData
            .FilePath = TxtFil1.Text.Trim
            .ComboMarkField = CboFld1.SelectedIndex + 1
            .ComboMarkDate = CboDat1.SelectedIndex + 1
            .bAddHed = ChkHed1.Checked
            .bExpHst = ChkHst1.Checked
            .bExpUpd = ChkUpd1.Checked
        End With
        With CurrentTransfer
            If bExp Then
                .nRowStt = CInt(NumStt1.Value)
                .nRowEnd = CInt(NumEnd1.Value)
            End If
            .IsEntered = True
        End With
        Close()

    End Sub

End Class
