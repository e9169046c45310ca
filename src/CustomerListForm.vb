''' <summary>
''' Customer list screen that forwards the user's actions to AppForms.o1FrmAaa1 and to
''' ActionHelpers. Row double-clicks call aAaa_Aaa("aab"), the search and filter-clear buttons send
''' the command strings "sch" and "flt" through aAaa_Cmd, and quick find and barcode lookup each
''' call aZzc_NavDsp right after their search so the navigation display follows the new row. Grid
''' events are hooked at construction on the DataGridView children of the spread control, while the
''' text boxes, label and buttons use Handles clauses.
''' </summary>
Public Class CustomerListForm
    Inherits Form

    Friend WithEvents XssAas1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents BtnFlt1 As New Button
    Friend WithEvents LblFlt1 As New Label
    Friend WithEvents LblIpf1 As New Label
    Friend WithEvents TxtBcd1 As New TextBox
    Friend WithEvents TxtIpf1 As New TextBox

    Public Sub New()
        InitializeComponent()
        ' 一覧の表（グリッド部品が中に持つ表）の利用者操作
        For Each oDgv In XssAas1.Controls.OfType(Of DataGridView)()
            AddHandler oDgv.CellDoubleClick, AddressOf XssAas1_CellDoubleClick
            AddHandler oDgv.CurrentCellChanged, AddressOf XssAas1_CurrentCellChanged
        Next
    End Sub

    '（行のダブルクリック：その顧客の基本入力を開く）
    Private Sub XssAas1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        ' RowIndex is -1 for the column header, so header double-clicks are ignored.
        If e.RowIndex >= 0 Then AppForms.o1FrmAaa1.aAaa_Aaa("aab")
    End Sub

    '（選択行の移動：ナビゲート表示）
    Private Sub XssAas1_CurrentCellChanged(sender As Object, e As EventArgs)
        If FormUtil.b0Evt AndAlso AppForms.o1FrmAaa1 IsNot Nothing Then ActionHelpers.aZzc_NavDsp()
    End Sub

    '（一発検索：Enter）
    Private Sub TxtIpf1_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtIpf1.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' SuppressKeyPress keeps the Enter key out of the text box, so only the search runs.
            e.SuppressKeyPress = True
            BtnIpf1_Click(sender, e)
        End If
    End Sub

    '（一発検索）
    Private Sub BtnIpf1_Click(sender As Object, e As EventArgs) Handles BtnIpf1.Click
        ActionHelpers.QuickFind()
        ActionHelpers.aZzc_NavDsp()
    End Sub

    '（一発検索項目の選択）
    Private Sub LblIpf1_Click(sender As Object, e As EventArgs) Handles LblIpf1.Click, BtnIpf2.Click
        ActionHelpers.ChooseQuickSearchColumns(True)
    End Sub

    '（バーコード照合：読取機は Enter で終わる）
    Private Sub TxtBcd1_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBcd1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ActionHelpers.FindBarcodeRow()
            ActionHelpers.aZzc_NavDsp()
        End If
    End Sub

    '（条件検索）
    Private Sub BtnSch1_Click(sender As Object, e As EventArgs) Handles BtnSch1.Click
        AppForms.o1FrmAaa1.aAaa_Cmd("sch")
    End Sub

    '（絞り込み解除）
    Private Sub BtnFlt1_Click(sender As Object, e As EventArgs) Handles BtnFlt1.Click
        AppForms.o1FrmAaa1.aAaa_Cmd("flt")
    End Sub

End Class
