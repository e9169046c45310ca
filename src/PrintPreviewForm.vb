''' <summary>
''' 印刷プレビュー（prv1）：基本入力の顧客を、選んだ印刷書式の用紙・向きで C1 のプレビューに出し、
''' ［印刷］で部数を付けて印刷する（aZzc_PrnPdf）
''' </summary>
Public Class PrintPreviewForm
    Inherits Form

    Friend WithEvents CboPrs1 As New ComboBox
    Friend WithEvents NudCpy1 As New NumericUpDown
    Friend WithEvents XpvXpv1 As New C1.Win.C1Preview.C1PrintPreviewControl
    Friend XpdXpd1 As New C1.C1Preview.C1PrintDocument
    Friend WithEvents BtnPrn1 As New Button
    Friend WithEvents BtnHlp1 As New Button
    Friend WithEvents BtnClo1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim oLbl1 As New Label With {.Text = "印刷書式", .AutoSize = True, .Location = New Point(12, 16)}
        Dim oLbl2 As New Label With {.Text = "部数", .AutoSize = True, .Location = New Point(300, 16)}
        Me.CboPrs1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboPrs1.SetBounds(80, 12, 200, 24)
        Me.NudCpy1.SetBounds(340, 12, 60, 24)
        Me.NudCpy1.Minimum = 1
        Me.NudCpy1.Maximum = 99
        Me.XpvXpv1.SetBounds(12, 44, 760, 560)
        Me.XpvXpv1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.BtnPrn1.Text = "印刷(&P)"
        Me.BtnPrn1.SetBounds(456, 10, 100, 28)
        Me.BtnHlp1.Text = "ヘルプ"
        Me.BtnHlp1.SetBounds(564, 10, 100, 28)
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.SetBounds(672, 10, 100, 28)
        Me.BtnClo1.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {oLbl1, Me.CboPrs1, oLbl2, Me.NudCpy1, Me.BtnPrn1, Me.BtnHlp1, Me.BtnClo1, Me.XpvXpv1})
        Me.CancelButton = Me.BtnClo1
        Me.ClientSize = New Size(784, 616)
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "PrintPreviewForm"
    End Sub

    ''' <summary>
    ''' SelectedIndex = 0 at the end raises CboPrs1_SelectedIndexChanged, so the first preview
    ''' document is built during Load.
    ''' </summary>
    Private Sub PrintPreviewForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nPrf As Integer

        Me.Text = z1AppNme & "－「印刷プレビュー」"
        Me.BackColor = BackgroundColor
        ' Takes the copy count remembered in o1PrnT, raised to at least 1 to match
        ' NudCpy1.Minimum.
        NudCpy1.Value = Math.Max(PrintHelpers.o1PrnT.nCpyS, 1)
        For nPrf = 1 To o1Max.ProfileLimit
            ' Item i - 1 in the list is profile i. The change handler relies on this and adds 1 to
            ' SelectedIndex to choose the preset.
            CboPrs1.Items.Add(nPrf.ToString & "：" & AppConfig.ProfileNames(nPrf))
        Next
        CboPrs1.SelectedIndex = 0

    End Sub

    ' 書式の用紙・向き（書式の 4 行目、例 "A4縦"）と、基本入力の使用中の項目（項目名：内容）で文書を作る
    Private Sub CboPrs1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboPrs1.SelectedIndexChanged

        Dim nRow As Integer = 0
        Dim qRowA(0) As String
        Dim qPap As String = ""
        Dim bUseA(0) As Boolean
        Dim nKnd As Integer
        Dim nNbr As Integer

        ' The preset property name is built from the position, so index 0 reads "Clipboard01" and
        ' index 11 reads "Clipboard12". Its text goes to a_ClpAryRow with nRow and qRowA, and row
        ' 4 is used only when nRow reaches 4.
        a_ClpAryRow(CStr(CallByName(AaxRecordLoader.Preset, "Clipboard" & (CboPrs1.SelectedIndex + 1).ToString("00"), CallType.Get)), nRow, qRowA)
        If nRow >= 4 Then qPap = qRowA(4)
        With XpdXpd1.PageLayout.PageSettings
            ' Any "横" in the text gives landscape, so "A4横" is A4 landscape.
            .Landscape = qPap.Contains("横")
            ' Only the first two characters pick the paper. For example, "B5縦" gives B5 portrait,
            ' while an empty or unknown text falls to A4.
            Select Case Strings.Left(qPap, 2)
                Case "A3" : .PaperKind = Printing.PaperKind.A3
                Case "A5" : .PaperKind = Printing.PaperKind.A5
                Case "B4" : .PaperKind = Printing.PaperKind.B4
                Case "B5" : .PaperKind = Printing.PaperKind.B5
                Case Else : .PaperKind = Printing.PaperKind.A4
            End Select
        End With

        With XpdXpd1.Body.Children
            ' The body is cleared first, so switching profiles rebuilds the document instead of
            ' appending to it.
            .Clear()
            .Add(New C1.C1Preview.RenderText("ID：" & AppForms.o1FrmAaa1.LblIdz1.Text))
            For nKnd = 1 To 4
                ' Fills bUseA for item kind nKnd. The remaining arguments are shared throwaway
                ' arrays, and only the use flags are read afterwards.
                ActionHelpers.LoadHeaderArrays(nKnd, 1, bUseA, FormUtil.q0DmyA, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                ' Kind 1 has 36 items and kinds 2 to 4 have 12 each.
                For nNbr = 1 To If(nKnd = 1, 36, 12)
                    If bUseA(nNbr) Then
                        ' Maps item to grid row: kind 1 uses nNbr directly, and kinds 2 to 4 stack
                        ' in blocks of 12. For example, kind 3 item 5 gives row (3 - 2) * 12 + 5 =
                        ' 17. Kind 1 and the other kinds also read different name and data
                        ' columns.
                        nRow = If(nKnd = 1, nNbr, (nKnd - 2) * 12 + nNbr)
                        .Add(New C1.C1Preview.RenderText(
                             SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, If(nKnd = 1, z1ColAabNme1, z1ColAabNme2), nRow) & "：" &
                             SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, If(nKnd = 1, z1ColAabDat1, z1ColAabDat2), nRow)))
                    End If
                Next
            Next
        End With
        ' Reassigning the document makes the preview control show the rebuilt content.
        XpvXpv1.Document = XpdXpd1

    End Sub

    Private Sub BtnPrn1_Click(sender As Object, e As EventArgs) Handles BtnPrn1.Click
        ' The chosen copy count is stored back into o1PrnT. This makes it the default the next
        ' time this form or b_PrnRng opens.
        PrintHelpers.o1PrnT.nCpyS = CInt(NudCpy1.Value)
        ActionHelpers.aZzc_PrnPdf(XpvXpv1, XpdXpd1, 1)
    End Sub

    Private Sub BtnHlp1_Click(sender As Object, e As EventArgs) Handles BtnHlp1.Click
        ActionHelpers.ShowHelp(Me, "prv1")
    End Sub

End Class
