Partial Class HistoryForm

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        With XssTop1
            .Name = "XssTop1"
            .Dock = DockStyle.Top
            .Height = 64
            ' 一覧の 2-37 列（文字 1-36）を 1 行で写す
            .ActiveSheet.ColumnCount = 36
            .ActiveSheet.RowCount = 1
        End With
        With XssAah1
            .Name = "XssAah1"
            .Dock = DockStyle.Fill
            ' 1:チェック 2:日付 3-6:文字 7:金額 8:累計。行数は o1Max.nAahRowS で固定
            .ActiveSheet.ColumnCount = 8
            .ActiveSheet.RowCount = ActionHelpers.o1Max.nAahRowS
            .ActiveSheet.Columns(0).CellType = New FarPoint.Win.Spread.CellType.CheckBoxCellType
            ' 見出しは 2 行（チェック列は 項目名と（計：n））
            .ActiveSheet.ColumnHeader.Rows.Get(0).Height = 36.0!
        End With
        Me.Controls.Add(XssAah1)
        Me.Controls.Add(XssTop1)
        Me.Text = "履歴入力"
        Me.ResumeLayout(False)
    End Sub

End Class
