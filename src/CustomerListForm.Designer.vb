Partial Class CustomerListForm

    Friend WithEvents PnlTop1 As New Panel
    Friend WithEvents BtnIpf1 As New Button
    Friend WithEvents BtnIpf2 As New Button
    Friend WithEvents LblBcd1 As New Label
    Friend WithEvents BtnSch1 As New Button

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        With PnlTop1
            .Dock = DockStyle.Top
            .Height = 36
        End With
        LblIpf1.SetBounds(6, 10, 110, 18)
        LblIpf1.TextAlign = ContentAlignment.MiddleRight
        LblIpf1.Cursor = Cursors.Hand
        TxtIpf1.SetBounds(120, 7, 150, 22)
        BtnIpf1.SetBounds(274, 5, 70, 26) : BtnIpf1.Text = "一発検索"
        BtnIpf2.SetBounds(346, 5, 44, 26) : BtnIpf2.Text = "項目"
        LblBcd1.SetBounds(400, 10, 70, 18) : LblBcd1.Text = "バーコード" : LblBcd1.TextAlign = ContentAlignment.MiddleRight
        TxtBcd1.SetBounds(474, 7, 130, 22)
        BtnSch1.SetBounds(616, 5, 80, 26) : BtnSch1.Text = "条件検索"
        With LblFlt1
            .SetBounds(700, 5, 110, 26)
            .Text = "未実行"
            .TextAlign = ContentAlignment.MiddleCenter
            .BorderStyle = BorderStyle.FixedSingle
        End With
        BtnFlt1.SetBounds(814, 5, 100, 26) : BtnFlt1.Text = "絞り込み解除" : BtnFlt1.Enabled = False
        PnlTop1.Controls.AddRange(New Control() {LblIpf1, TxtIpf1, BtnIpf1, BtnIpf2, LblBcd1, TxtBcd1, BtnSch1, LblFlt1, BtnFlt1})
        With XssAas1
            .Name = "XssAas1"
            .Dock = DockStyle.Fill
            ' 0:外部0 1-36:文字 37-48:日付 49-60:数値 61-72:チェック 73-76:履歴 77-83:外部・更新日 84:ID
            .ActiveSheet.ColumnCount = 85
            ' 外部・ID の列は 見せない（値は残る：ID は 処理が読む）
            For Each nCol In {77, 78, 79, 81, 82, 83, 84}
                .ActiveSheet.Columns(nCol).Visible = False
            Next
            .ActiveSheet.RowCount = 0
        End With
        Me.Controls.Add(XssAas1)
        Me.Controls.Add(PnlTop1)
        Me.Text = "一覧選択"
        Me.ResumeLayout(False)
    End Sub

End Class
