Partial Class InspectionSheetForm

    Friend WithEvents PnlObo1 As New Panel

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        With XssAab1
            .Name = "XssAab1"
            .Dock = DockStyle.Fill
            ' 1:項目名 2:内容 3:紐付 4:紐付ボタン 5:解除 6-8:選択候補 / 9:項目名 10:内容 11:紐付 12:紐付ボタン 13:解除
            ' 行 1-36: 文字 1-36 と 日付(1-12)・数値(13-24)・チェック(25-36)
            .ActiveSheet.ColumnCount = 13
            .ActiveSheet.RowCount = 36
        End With
        With XssAab2
            .Name = "XssAab2"
            .Dock = DockStyle.Right
            .Width = 230
            .ActiveSheet.Columns(0).Width = 170
            ' 1:写真 2-4:写真設定・消去・表示 5:年齢 6:年数 7-10:郵便番号住所 11-13:メール・ブラウザ
            ' 14:更新日 15:メモ 16:拡張 17:画像 18:PDF 19:地図 20:バーコード 21:チェック数
            .ActiveSheet.ColumnCount = 1
            .ActiveSheet.RowCount = 21
        End With
        With PnlObo1
            .Dock = DockStyle.Bottom
            .Height = 60
        End With
        For Each oTxt As TextBox In {TxtObo1, TxtObo2}
            oTxt.Multiline = True
            oTxt.ScrollBars = ScrollBars.Vertical
            oTxt.Dock = DockStyle.Left
            oTxt.Width = 420
        Next
        TxtObo2.Dock = DockStyle.Fill
        PnlObo1.Controls.Add(TxtObo2)
        PnlObo1.Controls.Add(TxtObo1)
        ' 拡張（事業所）データの控え。画面には出さない
        For Each oTxt As TextBox In {XpdRowS, XpdClpS, XpdClpD, XpdClpN, XpdClpC}
            oTxt.Visible = False
            oTxt.Multiline = True
            Me.Controls.Add(oTxt)
        Next
        Me.Controls.Add(XssAab1)
        Me.Controls.Add(XssAab2)
        Me.Controls.Add(PnlObo1)
        Me.Text = "基本入力"
        Me.ResumeLayout(False)
    End Sub

End Class
