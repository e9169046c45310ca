Imports C1.Win.C1Ribbon

Partial Class MainWindowForm

    Friend WithEvents RbnRbn1 As New MenuStrip
    Friend WithEvents RbnZip1 As New RibbonGroup("郵便番号")
    Friend WithEvents CboFix1 As New RibbonComboBox
    Friend WithEvents StsStr1 As New StatusStrip
    Friend WithEvents LblApp1 As New Label
    Friend WithEvents BtnAas1 As New Button
    Friend WithEvents BtnAab1 As New Button
    Friend WithEvents BtnAah1 As New Button
    Friend WithEvents BtnGrp1 As New Button
    Friend WithEvents BtnNav11 As New Button
    Friend WithEvents BtnNav12 As New Button
    Friend WithEvents BtnNav13 As New Button
    Friend WithEvents BtnNav21 As New Button
    Friend WithEvents BtnNav22 As New Button
    Friend WithEvents BtnNav23 As New Button

    Private Sub InitializeComponent()

        Me.SuspendLayout()

        '---- リボン（グループごとのドロップダウン）
        Dim oGrp As RibbonGroup
        oGrp = New RibbonGroup("顧客ファイル")
        aRbn_Add(oGrp, "new", "新規作成", "", "")
        aRbn_Add(oGrp, "sav", "保存", "", "aab aah")
        aRbn_Add(oGrp, "cpy", "コピー", "", "aas")
        aRbn_Add(oGrp, "mve", "移動", "", "aas")
        aRbn_Add(oGrp, "del", "削除", "", "aas")
        aRbn_Add(oGrp, "flc", "選択コピー", "", "aas")
        aRbn_Add(oGrp, "flm", "選択移動", "", "aas")
        aRbn_Add(oGrp, "fld", "選択削除", "", "aas")
        aRbn_Add(oGrp, "grp", "グループ変更", "", "")
        aRbn_Add(oGrp, "tln", "電話番号数値化", "tln", "aas")
        aRbn_Add(oGrp, "imp", "一覧インポート", "", "aas")
        aRbn_Add(oGrp, "exp", "一覧エクスポート", "", "aas")
        aRbn_Add(oGrp, "ahi", "履歴インポート", "", "aah")
        aRbn_Add(oGrp, "ahe", "履歴エクスポート", "", "aah")
        aRbn_Add(oGrp, "end", "終了", "", "")
        RbnRbn1.Items.Add(oGrp)

        oGrp = New RibbonGroup("検索")
        aRbn_Add(oGrp, "fnd", "検索", "", "aas aah")
        aRbn_Add(oGrp, "fnx", "次を検索", "", "aas aah")
        aRbn_Add(oGrp, "ipf", "一発検索項目", "", "aas")
        aRbn_Add(oGrp, "sch", "条件検索", "", "aas")
        aRbn_Add(oGrp, "flt", "絞り込み解除", "", "aas")
        RbnRbn1.Items.Add(oGrp)

        oGrp = New RibbonGroup("表示・印刷")
        aRbn_Add(oGrp, "prr", "一覧印刷プレビュー（範囲）", "", "aas")
        aRbn_Add(oGrp, "prb", "基本入力印刷プレビュー", "", "aab")
        aRbn_Add(oGrp, "prh", "履歴入力印刷プレビュー", "", "aah")
        aRbn_Add(oGrp, "prv", "基本入力印刷（印刷書式）", "", "aab")
        aRbn_Add(oGrp, "clr", "背景色", "", "")
        RbnRbn1.Items.Add(oGrp)

        oGrp = New RibbonGroup("基本入力")
        aRbn_Add(oGrp, "img", "画像設定", "img", "aab")
        aRbn_Add(oGrp, "imc", "画像消去", "img", "aab")
        aRbn_Add(oGrp, "imd", "画像表示", "img", "aab")
        aRbn_Add(oGrp, "brw", "ホームページ", "brw", "aab")
        aRbn_Add(oGrp, "map", "地図", "map", "aab")
        aRbn_Add(oGrp, "mal", "メール", "mal", "aab")
        aRbn_Add(oGrp, "mlx", "メール（個別送信）", "mlx", "aab")
        aRbn_Add(oGrp, "bcd", "バーコード", "bcd", "aab")
        RbnRbn1.Items.Add(oGrp)

        aRbn_Add(RbnZip1, "zza1", "郵便番号→住所（1）", "", "aab")
        aRbn_Add(RbnZip1, "zaz1", "住所→郵便番号（1）", "", "aab")
        aRbn_Add(RbnZip1, "zza2", "郵便番号→住所（2）", "", "aab")
        aRbn_Add(RbnZip1, "zaz2", "住所→郵便番号（2）", "", "aab")
        RbnRbn1.Items.Add(RbnZip1)

        oGrp = New RibbonGroup("履歴入力")
        aRbn_Add(oGrp, "rcp", "行コピー", "", "aah")
        aRbn_Add(oGrp, "rct", "行切り取り", "", "aah")
        aRbn_Add(oGrp, "rps", "行貼り付け", "", "aah")
        aRbn_Add(oGrp, "rdl", "行削除", "", "aah")
        aRbn_Add(oGrp, "rin", "行挿入", "", "aah")
        aRbn_Add(oGrp, "rup", "行を上へ", "", "aah")
        aRbn_Add(oGrp, "rdn", "行を下へ", "", "aah")
        aRbn_Add(oGrp, "rln", "最終行の次へ", "", "aah")
        aRbn_Add(oGrp, "sum", "累計を再計算", "", "aah")
        aRbn_Add(oGrp, "hmc", "選択候補から選ぶ", "", "aah")
        aRbn_Add(oGrp, "hmr", "選択候補に登録", "", "aah")
        aRbn_Add(oGrp, "hme", "選択候補を編集", "", "aah")
        RbnRbn1.Items.Add(oGrp)

        oGrp = New RibbonGroup("ツール")
        aRbn_Add(oGrp, "hed", "項目設定", "", "aas")
        aRbn_Add(oGrp, "mvh", "項目移動", "mvh", "aas")
        aRbn_Add(oGrp, "tmp", "一時データ消去", "", "")
        aRbn_Add(oGrp, "fol", "データフォルダーを開く", "fol", "")
        aRbn_Add(oGrp, "fos", "ソフトフォルダーを開く", "fol", "")
        RbnRbn1.Items.Add(oGrp)

        oGrp = New RibbonGroup("ヘルプ")
        aRbn_Add(oGrp, "hlp", "ヘルプ", "", "")
        aRbn_Add(oGrp, "wqa", "お問い合わせ", "", "")
        aRbn_Add(oGrp, "wup", "修正版／最新版情報", "", "")
        aRbn_Add(oGrp, "wby", "ご購入", "", "")
        RbnRbn1.Items.Add(oGrp)

        ' 一覧の列固定数（0-12）
        RbnRbn1.Items.Add(New ToolStripLabel("列固定"))
        CboFix1.DropDownStyle = ComboBoxStyle.DropDownList
        CboFix1.AutoSize = False
        CboFix1.Width = 48
        For nCol As Integer = 0 To AppConfig.z1UltAasFixColS
            CboFix1.Items.Add(nCol.ToString)
        Next
        RbnRbn1.Items.Add(CboFix1)

        '---- 状態表示
        StaLbl1.Spring = True
        StaLbl1.TextAlign = ContentAlignment.MiddleLeft
        StsStr1.Items.Add(StaLbl1)

        '---- 左パネル
        With PnlLft1
            .Dock = DockStyle.Left
            .Width = 170
        End With
        Dim nTop As Integer = 8
        LblApp1.SetBounds(6, nTop, 158, 36) : nTop += 42
        For Each oPar In {New Object() {BtnAas1, "一覧選択", "aas"}, New Object() {BtnAab1, "基本入力", "aab"},
                          New Object() {BtnAah1, "履歴入力", "aah"}}
            With CType(oPar(0), Button)
                .Text = oPar(1) : .Tag = oPar(2)
                .SetBounds(10, nTop, 150, 30)
            End With
            nTop += 34
        Next
        nTop += 10
        PnlLft1.Controls.Add(New Label With {.Text = "グループ", .Location = New Point(8, nTop), .AutoSize = True}) : nTop += 18
        With LblGrp1
            .SetBounds(8, nTop, 154, 22)
            .BorderStyle = BorderStyle.FixedSingle
            .TextAlign = ContentAlignment.MiddleLeft
            .Cursor = Cursors.Hand
        End With
        nTop += 26
        BtnGrp1.Text = "グループ変更" : BtnGrp1.SetBounds(10, nTop, 150, 26) : nTop += 36
        PnlLft1.Controls.Add(New Label With {.Text = "ID", .Location = New Point(8, nTop), .AutoSize = True}) : nTop += 18
        LblIdz1.SetBounds(8, nTop, 154, 20) : nTop += 30
        With LblNav1
            .SetBounds(8, nTop, 154, 22)
            .TextAlign = ContentAlignment.MiddleCenter
            .BorderStyle = BorderStyle.FixedSingle
        End With
        nTop += 26
        Dim nLft As Integer = 8
        For Each oPar In {New Object() {BtnNav11, "|<", 11}, New Object() {BtnNav12, "≪", 12}, New Object() {BtnNav13, "<", 13},
                          New Object() {BtnNav21, ">", 21}, New Object() {BtnNav22, "≫", 22}, New Object() {BtnNav23, ">|", 23}}
            With CType(oPar(0), Button)
                .Text = oPar(1) : .Tag = oPar(2)
                .SetBounds(nLft, nTop, 25, 26)
            End With
            nLft += 26
        Next
        ' 項目設定の作業用シート（画面には出さない）
        With XssHed1
            .Name = "XssHed1"
            .Visible = False
            .ActiveSheet.ColumnCount = 11
            .ActiveSheet.RowCount = 36
        End With
        BcdBcd1.Visible = False
        BcdBcd1.Size = New Size(240, 120)
        PnlLft1.Controls.AddRange(New Control() {LblApp1, BtnAas1, BtnAab1, BtnAah1, LblGrp1, BtnGrp1, LblIdz1, LblNav1,
                                                 BtnNav11, BtnNav12, BtnNav13, BtnNav21, BtnNav22, BtnNav23, XssHed1, BcdBcd1})

        With PnlMid1
            .Dock = DockStyle.Fill
        End With

        Me.Controls.Add(PnlMid1)
        Me.Controls.Add(PnlLft1)
        Me.Controls.Add(StsStr1)
        Me.Controls.Add(RbnRbn1)
        Me.MainMenuStrip = RbnRbn1
        Me.ClientSize = New Size(1180, 720)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
