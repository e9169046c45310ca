Public Class InspectionSheetForm
    Inherits Form

    Friend WithEvents XssAab1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents XssAab2 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents TxtObo1 As New TextBox
    Friend WithEvents TxtObo2 As New TextBox
    Friend WithEvents XpdRowS As New TextBox
    Friend WithEvents XpdClpS As New TextBox
    Friend WithEvents XpdClpD As New TextBox
    Friend WithEvents XpdClpN As New TextBox
    Friend WithEvents XpdClpC As New TextBox

    Public Sub New()
        InitializeComponent()
        ' Handlers are attached once, to the DataGridView controls inside XssAab1 at construction
        ' time.
        For Each oDgv In XssAab1.Controls.OfType(Of DataGridView)()
            AddHandler oDgv.CellValuePushed, AddressOf XssAab1_Edited
        Next
    End Sub

    '（利用者の入力：変更あり。年齢・年数の日付とチェック数は表示し直す）
    Private Sub XssAab1_Edited(sender As Object, e As DataGridViewCellValueEventArgs)
        If Not FormUtil.b0Evt Then Exit Sub
        AppConfig.IsChanged = True
        ' Only edits in column z1ColAabDat2 trigger a refresh. A row that matches both the age or
        ' years row and the check range takes the first case only.
        If e.ColumnIndex + 1 = z1ColAabDat2 Then
            Select Case e.RowIndex + 1
                Case AaxRecordLoader.Header.nHedAge, AaxRecordLoader.Header.nHedYearS
                    ActionHelpers.aZzc_AgeYearS()
                Case z1RowAabChk1 To z1RowAabChk2
                    ActionHelpers.CheckAabRows(0)
            End Select
        End If
    End Sub

    ' 操作ボタン（XssAab2 の行）と、項目紐付け解除・選択候補のボタン（XssAab1 の列）を置く
    Public Sub aAab_Btn()
        Dim nRow As Integer
        For Each oPar In {New Object() {z1RowAabPicSet, "写真設定"}, New Object() {z1RowAabPicCls, "写真消去"},
                          New Object() {z1RowAabPicDsp, "写真表示"}, New Object() {z1RowAabZza1, "〒→住所（1）"},
                          New Object() {z1RowAabZaz1, "住所→〒（1）"}, New Object() {z1RowAabZza2, "〒→住所（2）"},
                          New Object() {z1RowAabZaz2, "住所→〒（2）"}, New Object() {z1RowAabMal, "メール"},
                          New Object() {z1RowAabMlx, "メール（個別送信）"}, New Object() {z1RowAabBrw, "ホームページ"},
                          New Object() {z1RowAabMap, "地図"}, New Object() {z1RowAabBcd, "バーコード"}}
            ' Every action button goes in column 1 of XssAab2, on the row its constant names.
            SpreadReader.aXss_SetBtn(XssAab2, 1, oPar(0), oPar(1))
        Next
        ' String item rows get four buttons: unlink, candidate list, register and edit. Date rows
        ' get only an unlink button.
        For nRow = z1RowAabStr1 To z1RowAabStr2
            SpreadReader.aXss_SetBtn(XssAab1, z1ColAabLnx1, nRow, "解除")
            SpreadReader.aXss_SetBtn(XssAab1, z1ColAabMasCll, nRow, "▼")
            SpreadReader.aXss_SetBtn(XssAab1, z1ColAabMasReg, nRow, "登録")
            SpreadReader.aXss_SetBtn(XssAab1, z1ColAabMasEdt, nRow, "編集")
        Next
        For nRow = z1RowAabDte1 To z1RowAabDte2
            SpreadReader.aXss_SetBtn(XssAab1, z1ColAabLnx2, nRow, "解除")
        Next
    End Sub

    '（項目紐付け・解除、選択候補）
    Private Sub XssAab1_ButtonClicked(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles XssAab1.ButtonClicked
        ' Spread indexes are 0-based; adding one lets them match the 1-based z1 constants.
        Dim nCol As Integer = e.Column + 1, nRow As Integer = e.Row + 1
        Select Case nCol
            Case z1ColAabLnk1
                ' The header text in z1ColAabHed1 is turned into the item number by
                ' FormUtil.n_Cchg. The clicked row is passed as the link target.
                ActionHelpers.LinkItem(1, FormUtil.n_Cchg(SpreadReader.qXss_GetTxt(XssAab1, z1ColAabHed1, nRow)), nRow)
            Case z1ColAabLnx1
                ActionHelpers.UnlinkItem(1, FormUtil.n_Cchg(SpreadReader.qXss_GetTxt(XssAab1, z1ColAabHed1, nRow)),
                                         SpreadReader.qXss_GetTxt(XssAab1, z1ColAabLnk1, nRow))
            Case z1ColAabLnk2
                ' In the second column set, only rows up to z1RowAabDte2 respond.
                If nRow <= z1RowAabDte2 Then
                    ActionHelpers.LinkItem(2, FormUtil.n_Cchg(SpreadReader.qXss_GetTxt(XssAab1, z1ColAabHed2, nRow)), nRow)
                End If
            Case z1ColAabLnx2
                If nRow <= z1RowAabDte2 Then
                    ActionHelpers.UnlinkItem(2, FormUtil.n_Cchg(SpreadReader.qXss_GetTxt(XssAab1, z1ColAabHed2, nRow)),
                                             SpreadReader.qXss_GetTxt(XssAab1, z1ColAabLnk2, nRow))
                End If
            Case z1ColAabMasCll, z1ColAabMasReg, z1ColAabMasEdt
                ' The candidate columns pass their offset from z1ColAabLnx1 as the second
                ' argument. Moving these columns relative to Lnx1 changes the value
                ' HandleSpreadCell receives.
                ActionHelpers.HandleSpreadCell(XssAab1, nCol - z1ColAabLnx1, z1ColAabDat1, nRow)
        End Select
    End Sub

    '（右の操作ボタン：リボンの同じコマンドを通すので、製品の制限もそのまま効く）
    Private Sub XssAab2_ButtonClicked(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles XssAab2.ButtonClicked
        Dim qKey As String = ""
        Select Case e.Row + 1
            Case z1RowAabPicSet : qKey = "img"
            Case z1RowAabPicCls : qKey = "imc"
            Case z1RowAabPicDsp : qKey = "imd"
            Case z1RowAabZza1 : qKey = "zza1"
            Case z1RowAabZaz1 : qKey = "zaz1"
            Case z1RowAabZza2 : qKey = "zza2"
            Case z1RowAabZaz2 : qKey = "zaz2"
            Case z1RowAabMal : qKey = "mal"
            Case z1RowAabMlx : qKey = "mlx"
            Case z1RowAabBrw : qKey = "brw"
            Case z1RowAabMap : qKey = "map"
            Case z1RowAabBcd : qKey = "bcd"
        End Select
        ' A row with no matching constant leaves qKey empty, so the click does nothing.
        If qKey <> "" Then AppForms.o1FrmAaa1.aRbn_Clk(qKey)
    End Sub

    '（備考の編集）
    Private Sub TxtObo_TextChanged(sender As Object, e As EventArgs) Handles TxtObo1.TextChanged, TxtObo2.TextChanged
        If FormUtil.b0Evt Then AppConfig.IsChanged = True
    End Sub

End Class
