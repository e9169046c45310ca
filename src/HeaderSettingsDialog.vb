''' <summary>
''' 項目設定（hed1）：メイン画面の作業用シート XssHed1 を借りて、項目の使用・項目名・IME・小数桁・カンマを編集し、
''' Header へ戻して保存（SaveFile "hed"）、一覧・基本入力・履歴入力に反映（FormatHeaders）する
''' XssHed1 の列：1 文字項目番号 3 使用 4 項目名 5 IME ／ 6 日付・金額・チェック項目番号 8 使用 9 項目名 10 小数桁 11 カンマ
''' 行：文字 1-36 ／ 日付 1-12・金額 13-24・チェック 25-36（ProcessData "mvi" と同じ配置）
''' </summary>
Public Class HeaderSettingsDialog
    Inherits Form

    Friend WithEvents BtnSve1 As New Button
    Friend WithEvents BtnHlp1 As New Button
    Friend WithEvents BtnClo1 As New Button
    ''' <summary>
    ''' Holds the main form's sheet while the dialog is open; the panel never owns a sheet of its
    ''' own.
    ''' </summary>
    Private ReadOnly PnlXss1 As New Panel

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.PnlXss1.SetBounds(12, 12, 900, 560)
        Me.BtnSve1.Text = "保存(&S)"
        Me.BtnSve1.SetBounds(596, 582, 100, 30)
        Me.BtnHlp1.Text = "ヘルプ"
        Me.BtnHlp1.SetBounds(704, 582, 100, 30)
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.SetBounds(812, 582, 100, 30)
        Me.BtnClo1.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {Me.PnlXss1, Me.BtnSve1, Me.BtnHlp1, Me.BtnClo1})
        Me.CancelButton = Me.BtnClo1
        Me.ClientSize = New Size(924, 624)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "HeaderSettingsDialog"
    End Sub

    Private Sub HeaderSettingsDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nRow As Integer
        ' The sheet belongs to AppForms.o1FrmAaa1, so every read and write in this dialog goes to
        ' the main form's control.
        Dim oXss As FarPoint.Win.Spread.FpSpread = AppForms.o1FrmAaa1.XssHed1

        Me.Text = z1AppNme & "－「項目設定」"
        Me.BackColor = BackgroundColor

        ' メイン画面の作業用シートをこの画面に借りる（閉じるときに戻す）
        PnlXss1.Controls.Add(oXss)
        ' Fill sizes the sheet to the panel. FormClosed resets Dock to None and hides it again.
        oXss.Dock = DockStyle.Fill
        oXss.Visible = True

        With oXss.ActiveSheet
            ' Each triple is a 1-based column, its label and its width. Subtracting one gives the
            ' sheet's 0-based index, so {4, "項目名", 160} sets column index 3.
            For Each oPar In {New Object() {1, "文字項目", 70}, New Object() {3, "使用", 50}, New Object() {4, "項目名", 160},
                              New Object() {5, "IME", 50}, New Object() {6, "項目", 70}, New Object() {8, "使用", 50},
                              New Object() {9, "項目名", 160}, New Object() {10, "小数桁", 60}, New Object() {11, "カンマ", 60}}
                .Columns(oPar(0) - 1).Label = oPar(1)
                .Columns(oPar(0) - 1).Width = oPar(2)
            Next
            ' Indexes 1 and 6, columns 2 and 7, are hidden. Indexes 0 and 5 hold the row labels
            ' written below and are locked against editing.
            .Columns(1).Visible = False
            .Columns(6).Visible = False
            .Columns(0).Locked = True
            .Columns(5).Locked = True
            ' For row n, column 1 reads 文字nn. Column 6 counts within its kind, so row 14 reads
            ' 金額02 and row 30 reads チェック06.
            For nRow = 1 To 36
                .SetValue(nRow - 1, 0, "文字" & nRow.ToString("00"))
                Select Case nRow
                    Case 1 To 12 : .SetValue(nRow - 1, 5, "日付" & nRow.ToString("00"))
                    Case 13 To 24 : .SetValue(nRow - 1, 5, "金額" & (nRow - 12).ToString("00"))
                    Case Else : .SetValue(nRow - 1, 5, "チェック" & (nRow - 24).ToString("00"))
                End Select
                ' 小数桁・カンマは金額の行だけ
                .Cells(nRow - 1, 9).Locked = nRow < 13 OrElse nRow > 24
                .Cells(nRow - 1, 10).Locked = nRow < 13 OrElse nRow > 24
            Next
        End With

        With AaxRecordLoader.Header
            ' Each Header string is pasted into one 1-based range given as (column, first row,
            ' column, last row). BtnSve1_Click reads back exactly these ranges, so the two lists
            ' must stay in step.
            SpreadReader.aXss_SetClp(oXss, 3, 1, 3, 36, .qClpStrUse, False, True)
            SpreadReader.aXss_SetClp(oXss, 4, 1, 4, 36, .qClpStrNme, False, True)
            SpreadReader.aXss_SetClp(oXss, 5, 1, 5, 36, .qClpStrIme, False, True)
            SpreadReader.aXss_SetClp(oXss, 8, 1, 8, 12, .qClpDteUse, False, True)
            SpreadReader.aXss_SetClp(oXss, 9, 1, 9, 12, .ClipboardDateName, False, True)
            SpreadReader.aXss_SetClp(oXss, 8, 13, 8, 24, .qClpNumUse, False, True)
            SpreadReader.aXss_SetClp(oXss, 9, 13, 9, 24, .ClipboardAmountName, False, True)
            SpreadReader.aXss_SetClp(oXss, 10, 13, 10, 24, .ClipboardAmountKind, False, True)
            SpreadReader.aXss_SetClp(oXss, 11, 13, 11, 24, .ClipboardAmountComma, False, True)
            SpreadReader.aXss_SetClp(oXss, 8, 25, 8, 36, .qClpChkUse, False, True)
            SpreadReader.aXss_SetClp(oXss, 9, 25, 9, 36, .ClipboardFlagName, False, True)
        End With

    End Sub

    ''' <summary>
    ''' Runs however the dialog closes, so the borrowed sheet is always put back under PnlLft1,
    ''' hidden and undocked.
    ''' </summary>
    Private Sub HeaderSettingsDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' 作業用シートをメイン画面へ戻す
        With AppForms.o1FrmAaa1
            .XssHed1.Visible = False
            .XssHed1.Dock = DockStyle.None
            .PnlLft1.Controls.Add(.XssHed1)
        End With
    End Sub

    Private Sub BtnSve1_Click(sender As Object, e As EventArgs) Handles BtnSve1.Click

        Dim oXss As FarPoint.Win.Spread.FpSpread = AppForms.o1FrmAaa1.XssHed1

        With AaxRecordLoader.Header
            ' Reads the same ranges that Load pasted back into Header, so the saved file reflects
            ' the sheet's current cells.
            .qClpStrUse = SpreadReader.qXss_GetClp(oXss, 3, 1, 3, 36, False)
            .qClpStrNme = SpreadReader.qXss_GetClp(oXss, 4, 1, 4, 36, False)
            .qClpStrIme = SpreadReader.qXss_GetClp(oXss, 5, 1, 5, 36, False)
            .qClpDteUse = SpreadReader.qXss_GetClp(oXss, 8, 1, 8, 12, False)
            .ClipboardDateName = SpreadReader.qXss_GetClp(oXss, 9, 1, 9, 12, False)
            .qClpNumUse = SpreadReader.qXss_GetClp(oXss, 8, 13, 8, 24, False)
            .ClipboardAmountName = SpreadReader.qXss_GetClp(oXss, 9, 13, 9, 24, False)
            .ClipboardAmountKind = SpreadReader.qXss_GetClp(oXss, 10, 13, 10, 24, False)
            .ClipboardAmountComma = SpreadReader.qXss_GetClp(oXss, 11, 13, 11, 24, False)
            .qClpChkUse = SpreadReader.qXss_GetClp(oXss, 8, 25, 8, 36, False)
            .ClipboardFlagName = SpreadReader.qXss_GetClp(oXss, 9, 25, 9, 36, False)
        End With

        ' 保存に失敗したときは SaveFile が再試行を聞いている
        If Not AaxRecordLoader.SaveFile("hed", AaxRecordLoader.Header, False, Nothing) Then Exit Sub

        ' 一覧（読み直しを含む）・基本入力・履歴入力の見出しと書式に反映
        ActionHelpers.FormatHeaders(0)
        ' Link setup through aZzc_LnkSet is skipped while AppConfig.FlowState is "abt".
        If AppConfig.FlowState <> "abt" Then ActionHelpers.aZzc_LnkSet()
        Close()

    End Sub

    Private Sub BtnHlp1_Click(sender As Object, e As EventArgs) Handles BtnHlp1.Click
        ' "hed1" is this dialog's help topic key, also used in the summary.
        ActionHelpers.ShowHelp(Me, "hed1")
    End Sub

End Class
