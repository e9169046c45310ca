<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConditionSearchForm
    Inherits System.Windows.Forms.Form

    'フォーム がコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConditionSearchForm))
        Dim ButtonCellType1 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType()
        Dim ButtonCellType2 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType()
        Dim ButtonCellType3 As FarPoint.Win.Spread.CellType.ButtonCellType = New FarPoint.Win.Spread.CellType.ButtonCellType()
        Me.PnlTop1 = New System.Windows.Forms.Panel()
        Me.OrRadio = New System.Windows.Forms.RadioButton()
        Me.RadAnd1 = New System.Windows.Forms.RadioButton()
        Me.BtnClo1 = New System.Windows.Forms.Button()
        Me.BtnSch1 = New System.Windows.Forms.Button()
        Me.HelpButton = New System.Windows.Forms.Button()
        Me.BackLabel = New System.Windows.Forms.Label()
        Me.StaStr1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PatternGroup = New System.Windows.Forms.GroupBox()
        Me.BtnCll1 = New System.Windows.Forms.Button()
        Me.BtnReg1 = New System.Windows.Forms.Button()
        Me.PatternLabel = New System.Windows.Forms.Label()
        Me.PatternCombo = New System.Windows.Forms.ComboBox()
        Me.ResultSpread = New FarPoint.Win.Spread.FpSpread()
        Me.XssSch1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.PnlTop1.SuspendLayout()
        Me.StaStr1.SuspendLayout()
        Me.PatternGroup.SuspendLayout()
        CType(Me.ResultSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XssSch1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlTop1
        '
        Me.PnlTop1.Controls.Add(Me.OrRadio)
        Me.PnlTop1.Controls.Add(Me.RadAnd1)
        Me.PnlTop1.Controls.Add(Me.BtnClo1)
        Me.PnlTop1.Controls.Add(Me.BtnSch1)
        Me.PnlTop1.Controls.Add(Me.HelpButton)
        Me.PnlTop1.Controls.Add(Me.BackLabel)
        Me.PnlTop1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTop1.Location = New System.Drawing.Point(0, 0)
        Me.PnlTop1.Name = "PnlTop1"
        Me.PnlTop1.Size = New System.Drawing.Size(784, 56)
        Me.PnlTop1.TabIndex = 12
        '
        'OrRadio
        '
        Me.OrRadio.AutoSize = True
        Me.OrRadio.BackColor = System.Drawing.Color.YellowGreen
        Me.OrRadio.Location = New System.Drawing.Point(196, 29)
        Me.OrRadio.Name = "OrRadio"
        Me.OrRadio.Size = New System.Drawing.Size(200, 17)
        Me.OrRadio.TabIndex = 86
        Me.OrRadio.TabStop = True
        Me.OrRadio.Text = "OR検索（いずれかの条件を満足）"
        Me.OrRadio.UseVisualStyleBackColor = False
        '
        'RadAnd1
        '
        Me.RadAnd1.AutoSize = True
        Me.RadAnd1.BackColor = System.Drawing.Color.YellowGreen
        Me.RadAnd1.Location = New System.Drawing.Point(196, 8)
        Me.RadAnd1.Name = "RadAnd1"
        Me.RadAnd1.Size = New System.Drawing.Size(194, 17)
        Me.RadAnd1.TabIndex = 85
        Me.RadAnd1.TabStop = True
        Me.RadAnd1.Text = "AND検索（すべての条件を満足）"
        Me.RadAnd1.UseVisualStyleBackColor = False
        '
        'BtnClo1
        '
        Me.BtnClo1.Image = CType(resources.GetObject("BtnClo1.Image"), System.Drawing.Image)
        Me.BtnClo1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClo1.Location = New System.Drawing.Point(433, 8)
        Me.BtnClo1.Name = "BtnClo1"
        Me.BtnClo1.Padding = New System.Windows.Forms.Padding(4)
        Me.BtnClo1.Size = New System.Drawing.Size(96, 39)
        Me.BtnClo1.TabIndex = 88
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnClo1.UseVisualStyleBackColor = True
        '
        'BtnSch1
        '
        Me.BtnSch1.Image = CType(resources.GetObject("BtnSch1.Image"), System.Drawing.Image)
        Me.BtnSch1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSch1.Location = New System.Drawing.Point(16, 8)
        Me.BtnSch1.Name = "BtnSch1"
        Me.BtnSch1.Padding = New System.Windows.Forms.Padding(4)
        Me.BtnSch1.Size = New System.Drawing.Size(147, 39)
        Me.BtnSch1.TabIndex = 84
        Me.BtnSch1.Text = "条件検索実行"
        Me.BtnSch1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnSch1.UseVisualStyleBackColor = True
        '
        'HelpButton
        '
        Me.HelpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpButton.AutoSize = True
        Me.HelpButton.Image = CType(resources.GetObject("BtnHlp1.Image"), System.Drawing.Image)
        Me.HelpButton.Location = New System.Drawing.Point(732, 8)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(40, 38)
        Me.HelpButton.TabIndex = 101
        Me.HelpButton.UseVisualStyleBackColor = True
        '
        'BackLabel
        '
        Me.BackLabel.BackColor = System.Drawing.Color.YellowGreen
        Me.BackLabel.Location = New System.Drawing.Point(188, 4)
        Me.BackLabel.Name = "BackLabel"
        Me.BackLabel.Size = New System.Drawing.Size(216, 48)
        Me.BackLabel.TabIndex = 102
        '
        'StaStr1
        '
        Me.StaStr1.BackColor = System.Drawing.Color.DarkSlateGray
        Me.StaStr1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StaStr1.Location = New System.Drawing.Point(0, 500)
        Me.StaStr1.Name = "StaStr1"
        Me.StaStr1.Size = New System.Drawing.Size(784, 25)
        Me.StaStr1.SizingGrip = False
        Me.StaStr1.TabIndex = 11
        '
        'StatusLabel
        '
        Me.StatusLabel.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StatusLabel.ForeColor = System.Drawing.Color.White
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(22, 20)
        Me.StatusLabel.Text = "　"
        '
        'PatternGroup
        '
        Me.PatternGroup.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.PatternGroup.Controls.Add(Me.BtnCll1)
        Me.PatternGroup.Controls.Add(Me.BtnReg1)
        Me.PatternGroup.Controls.Add(Me.PatternLabel)
        Me.PatternGroup.Controls.Add(Me.PatternCombo)
        Me.PatternGroup.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PatternGroup.Location = New System.Drawing.Point(184, 424)
        Me.PatternGroup.Name = "PatternGroup"
        Me.PatternGroup.Size = New System.Drawing.Size(415, 63)
        Me.PatternGroup.TabIndex = 2
        Me.PatternGroup.TabStop = False
        Me.PatternGroup.Text = "条件検索パターン"
        '
        'BtnCll1
        '
        Me.BtnCll1.Location = New System.Drawing.Point(296, 22)
        Me.BtnCll1.Name = "BtnCll1"
        Me.BtnCll1.Size = New System.Drawing.Size(101, 31)
        Me.BtnCll1.TabIndex = 25
        Me.BtnCll1.Text = "パターン呼出"
        Me.BtnCll1.UseVisualStyleBackColor = True
        '
        'BtnReg1
        '
        Me.BtnReg1.Location = New System.Drawing.Point(189, 22)
        Me.BtnReg1.Name = "BtnReg1"
        Me.BtnReg1.Size = New System.Drawing.Size(101, 31)
        Me.BtnReg1.TabIndex = 24
        Me.BtnReg1.Text = "パターン登録"
        Me.BtnReg1.UseVisualStyleBackColor = True
        '
        'PatternLabel
        '
        Me.PatternLabel.BackColor = System.Drawing.Color.CadetBlue
        Me.PatternLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PatternLabel.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PatternLabel.ForeColor = System.Drawing.Color.GhostWhite
        Me.PatternLabel.Location = New System.Drawing.Point(24, 29)
        Me.PatternLabel.Name = "PatternLabel"
        Me.PatternLabel.Size = New System.Drawing.Size(149, 19)
        Me.PatternLabel.TabIndex = 23
        Me.PatternLabel.Text = "上表の条件検索パターン"
        Me.PatternLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PatternCombo
        '
        Me.PatternCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PatternCombo.FormattingEnabled = True
        Me.PatternCombo.Location = New System.Drawing.Point(24, 25)
        Me.PatternCombo.Name = "PatternCombo"
        Me.PatternCombo.Size = New System.Drawing.Size(149, 28)
        Me.PatternCombo.TabIndex = 22
        '
        'ResultSpread
        '
        Me.ResultSpread.AccessibleDescription = "XssSch1, Sheet1, Row 0, Column 0, "
        Me.ResultSpread.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ResultSpread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.ResultSpread.Location = New System.Drawing.Point(0, 58)
        Me.ResultSpread.Name = "ResultSpread"
        Me.ResultSpread.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.XssSch1_Sheet1})
        Me.ResultSpread.Size = New System.Drawing.Size(783, 353)
        Me.ResultSpread.TabIndex = 1
        Me.ResultSpread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'XssSch1_Sheet1
        '
        Me.XssSch1_Sheet1.Reset()
        Me.XssSch1_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.XssSch1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.XssSch1_Sheet1.ColumnCount = 9
        Me.XssSch1_Sheet1.RowCount = 16
        Me.XssSch1_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.XssSch1_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.XssSch1_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerDefaultEnhanced"
        Me.XssSch1_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "条件"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "条件検索の項目"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "項目"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "条件検索の内容"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "条件"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "項目番号"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "条件検索内容1"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 7).Value = "条件検索内容2"
        Me.XssSch1_Sheet1.ColumnHeader.Cells.Get(0, 8).Value = "条件番号"
        Me.XssSch1_Sheet1.ColumnHeader.Rows.Get(0).Height = 30.0!
        ButtonCellType1.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType1.Text = "クリア"
        Me.XssSch1_Sheet1.Columns.Get(0).CellType = ButtonCellType1
        Me.XssSch1_Sheet1.Columns.Get(0).Label = "条件"
        Me.XssSch1_Sheet1.Columns.Get(1).Label = "条件検索の項目"
        Me.XssSch1_Sheet1.Columns.Get(1).Width = 200.0!
        ButtonCellType2.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType2.Text = "選択"
        Me.XssSch1_Sheet1.Columns.Get(2).CellType = ButtonCellType2
        Me.XssSch1_Sheet1.Columns.Get(2).Label = "項目"
        Me.XssSch1_Sheet1.Columns.Get(3).Label = "条件検索の内容"
        Me.XssSch1_Sheet1.Columns.Get(3).Width = 180.0!
        ButtonCellType3.ButtonColor2 = System.Drawing.SystemColors.ButtonFace
        ButtonCellType3.Text = "指定"
        Me.XssSch1_Sheet1.Columns.Get(4).CellType = ButtonCellType3
        Me.XssSch1_Sheet1.Columns.Get(4).Label = "条件"
        Me.XssSch1_Sheet1.Columns.Get(5).Label = "項目番号"
        Me.XssSch1_Sheet1.Columns.Get(5).Width = 20.0!
        Me.XssSch1_Sheet1.Columns.Get(6).Label = "条件検索内容1"
        Me.XssSch1_Sheet1.Columns.Get(6).Width = 20.0!
        Me.XssSch1_Sheet1.Columns.Get(7).Label = "条件検索内容2"
        Me.XssSch1_Sheet1.Columns.Get(7).Width = 20.0!
        Me.XssSch1_Sheet1.Columns.Get(8).Label = "条件番号"
        Me.XssSch1_Sheet1.Columns.Get(8).Width = 20.0!
        Me.XssSch1_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.XssSch1_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.XssSch1_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderDefaultEnhanced"
        Me.XssSch1_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.XssSch1_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.XssSch1_Sheet1.RowHeader.Columns.Get(0).Width = 40.0!
        ' Formulas and custom names must be saved with A1 reference style
        Me.XssSch1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'ConditionSearchForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 525)
        Me.Controls.Add(Me.ResultSpread)
        Me.Controls.Add(Me.PatternGroup)
        Me.Controls.Add(Me.PnlTop1)
        Me.Controls.Add(Me.StaStr1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConditionSearchForm"
        Me.ShowInTaskbar = False
        Me.PnlTop1.ResumeLayout(False)
        Me.PnlTop1.PerformLayout()
        Me.StaStr1.ResumeLayout(False)
        Me.StaStr1.PerformLayout()
        Me.PatternGroup.ResumeLayout(False)
        CType(Me.ResultSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XssSch1_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PnlTop1 As System.Windows.Forms.Panel
    Friend WithEvents BtnClo1 As System.Windows.Forms.Button
    Friend WithEvents BtnSch1 As System.Windows.Forms.Button
    Friend WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents StaStr1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents OrRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RadAnd1 As System.Windows.Forms.RadioButton
    Friend WithEvents BackLabel As System.Windows.Forms.Label
    Friend WithEvents PatternGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BtnCll1 As System.Windows.Forms.Button
    Friend WithEvents BtnReg1 As System.Windows.Forms.Button
    Friend WithEvents PatternLabel As System.Windows.Forms.Label
    Friend WithEvents PatternCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ResultSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents XssSch1_Sheet1 As FarPoint.Win.Spread.SheetView
End Class
