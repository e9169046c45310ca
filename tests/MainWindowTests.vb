Imports System.Windows.Forms

' The list screen's jobs on the main window as the program makes it (New MainWindowForm, shown: its
' Shown formats the grids and loads the list), each through ActionHelpers' own entry point, on a data
' folder made from the template (src/bin/.../tpl), in the free edition the start sets up
' (AppConfig's aZza_Ini then aZza_Set with nKndPay 0).
<TestFixture>
Public Class MainWindowTests
    Inherits TestBase

    <SetUp>
    Public Sub MakeDataFolder()
        NewDataFolder()
        StartFree()
        SetUpCloud(qFol)
        AppConfig.FlowState = "" : AppConfig.IsChanged = False
    End Sub

    <TearDown>
    Public Sub DropDataFolder()
        CloseMainWindow()
        ActionHelpers.ResetSearchState() : ActionHelpers.ResetScheduleState()
        ' the exclusive-use marks a group change or move took, released as the program's end releases them
        CloudSync.bSky_UseSttEnd(2, FormUtil.o0App.qNbx, 0, 0, "", 0, "")
    End Sub

    ' Customers "100000000000000n" with their name (text item 8) and phone (text item 12), in the
    ' list's columns and in the sheet's clip text.
    Private Sub AddCustomers(ParamArray qNmeA() As String)
        ' Identifiers count up from 1000000000000001 by position, so the second name gets
        ' 1000000000000002 and phone 03-1234-0002. From the tenth name on, the phone grows a
        ' digit: "03-1234-000" & 10 gives 03-1234-00010.
        For n = 1 To qNmeA.Length
            AddCustomer(1, (1000000000000000L + n).ToString, qNmeA(n - 1), "03-1234-000" & n)
        Next
    End Sub

    ''' <summary>
    ''' The answers are set before ShowMainWindow because showing the window loads the list, and any
    ''' question that loading raises is answered from them.
    ''' </summary>
    Private Sub OpenWindow(ParamArray oAnsA() As Action(Of Form))
        Answer(oAnsA)
        ShowMainWindow()
    End Sub

    ''' <summary>
    ''' The sheet is read through AppForms on every access rather than kept, so it is the grid of
    ''' whichever window is current at that moment.
    ''' </summary>
    Private ReadOnly Property List As FarPoint.Win.Spread.SheetView
        Get
            Return AppForms.o1FrmAas1.XssAas1.ActiveSheet
        End Get
    End Property

    ''' <summary>
    ''' Column 9 holds the name, and rows here count from 1, so ListName(1) is the first customer.
    ''' List.ActiveRowIndex counts from 0, so the third row reads 2 there.
    ''' </summary>
    Private Function ListName(nRow As Integer) As String
        Return SpreadReader.qXss_GetTxt(AppForms.o1FrmAas1.XssAas1, 9, nRow)
    End Function

    '--- 新規作成・顧客を開く・ナビゲート ---------------------------------------------------------

    <Test>
    Public Sub NewCustomerOnAnEmptyGroupAndFromTheRibbon()
        ' With no customers added, the Yes answers what showing the window asks on this empty
        ' group. The list then holds one row, and the new command below takes the record count to
        ' 2.
        OpenWindow(Yes)
        Assert.That(List.RowCount, [Is].EqualTo(1))
        AppForms.o1FrmAaa1.aAaa_Cmd("new")
        Assert.That(Sql("SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(2))
        Assert.That(AppConfig.AaaKind, [Is].EqualTo("aab"))
        Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo("2/2"))
        ' The id label must match column 85 of list row 2, which ties the new record to the second
        ' list row.
        Assert.That(AppForms.o1FrmAaa1.LblIdz1.Text, [Is].EqualTo(SpreadReader.qXss_Idz(AppForms.o1FrmAas1.XssAas1, 85, 2)))
    End Sub

    <Test>
    Public Sub ListColumnWidthsOutlastAReload()
        AddCustomers("Aoki")
        OpenWindow()
        ' The width is changed on the sheet itself. The reload must not reset it, and the stored
        ' tab-separated widths must hold 150 at index 3, the same column.
        List.Columns(3).Width = 150
        ActionHelpers.LoadAasSheet(0)
        Assert.That(List.Columns(3).Width, [Is].EqualTo(150))
        Assert.That(AaxRecordLoader.LocalData.ClipboardAasWidth.Split(CChar(vbTab))(3), [Is].EqualTo("150"))
    End Sub

    <Test>
    Public Sub FreeEditionStopsNewCustomersAtTenRows()
        AddCustomers("1", "2", "3", "4", "5", "6", "7", "8", "9", "10")
        OpenWindow()
        Answer(Yes)
        ' With ten customers in the free edition, bZzc_FilNew still returns True after the Yes.
        ' The limit shows only in the counts: neither the table nor the list grows past 10.
        Assert.That(ActionHelpers.bZzc_FilNew(), [Is].True)
        Assert.That(Sql("SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(10))
        Assert.That(List.RowCount, [Is].EqualTo(10))
    End Sub

    <Test>
    Public Sub CustomerOpensFromTheListAndNavigatesWithTheCounter()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo("1/3"))
        ' The customer screen opens on list row 1, so the name cell (column 2, row 8 of the
        ' customer sheet, text item 8) reads Aoki.
        AppForms.o1FrmAaa1.aAaa_Aaa("aab")
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, 2, 8), [Is].EqualTo("Aoki"))
        ' Each triple is a code for aZzc_NavMov, then the counter and name it must leave. Traced
        ' from 1/3: 23 gives 3/3 Chiba, 13 gives 2/3 Baba, 11 gives 1/3 Aoki, and 21 gives 2/3
        ' Baba.
        For Each oNav In {New Object() {23, "3/3", "Chiba"}, New Object() {13, "2/3", "Baba"},
                          New Object() {11, "1/3", "Aoki"}, New Object() {21, "2/3", "Baba"}}
            ActionHelpers.aZzc_NavMov(oNav(0))
            Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo(oNav(1)))
            Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, 2, 8), [Is].EqualTo(oNav(2)))
        Next
        ' The walk ends on Baba, so the id label reads the second generated id.
        Assert.That(AppForms.o1FrmAaa1.LblIdz1.Text, [Is].EqualTo("1000000000000002"))
    End Sub

    <Test>
    Public Sub LeavingAChangedCustomerAsksToSaveAndCancelStays()
        AddCustomers("Aoki")
        OpenWindow()
        AppForms.o1FrmAaa1.aAaa_Aaa("aab")
        SpreadReader.aXss_SetTxt(AppForms.o1FrmAab1.XssAab1, 2, 8, "Abe")
        ' Marks the edit as unsaved, so leaving the customer screen has something to ask about.
        AppConfig.IsChanged = True
        ' Pressing BtnAns3 on the save question keeps the customer screen: the kind stays aab and
        ' the edit survives for the second try.
        Answer(Press("BtnAns3"))
        AppForms.o1FrmAaa1.aAaa_Aaa("aas")
        Assert.That(AppConfig.AaaKind, [Is].EqualTo("aab"))
        ' Yes saves Abe before the switch, so both the table and the list's first row read the new
        ' name.
        Answer(Yes)
        AppForms.o1FrmAaa1.aAaa_Aaa("aas")
        Assert.That(AppConfig.AaaKind, [Is].EqualTo("aas"))
        Assert.That(Sql("SELECT [qStr08] FROM TblAax"), [Is].EqualTo("Abe"))
        Assert.That(ListName(1), [Is].EqualTo("Abe"))
    End Sub

    '--- コピー・移動・削除 -----------------------------------------------------------------------

    <Test>
    Public Sub CurrentCustomerCopiesMovesAndDeletes()
        AddCustomers("Aoki", "Baba")
        OpenWindow()
        ' Each job below is preceded by its two Yes answers.
        Answer(Yes, Yes)
        ' Aoki is current after opening, and its copy goes on the end, so row 3 becomes a second
        ' Aoki.
        ActionHelpers.CopyCustomerFile()
        Assert.That(List.RowCount, [Is].EqualTo(3))
        Assert.That(ListName(3), [Is].EqualTo("Aoki"))
        ' Row 1 (Aoki) is selected and moved, leaving Baba, Aoki, Aoki; the moved customer lands
        ' at the end of the list.
        SpreadReader.aXss_SelFoc(AppForms.o1FrmAas1.XssAas1, 2, 1)
        Answer(Yes, Yes)
        ActionHelpers.MoveCustomerFile()
        Assert.That({ListName(1), ListName(2), ListName(3)}, [Is].EqualTo({"Baba", "Aoki", "Aoki"}))
        ' Deleting row 3 leaves two records and two rows, and the counter stands at 2/2, the new
        ' last row.
        SpreadReader.aXss_SelFoc(AppForms.o1FrmAas1.XssAas1, 2, 3)
        Answer(Yes, Yes)
        ActionHelpers.aZzc_FilDel()
        Assert.That(Sql("SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(2))
        Assert.That(List.RowCount, [Is].EqualTo(2))
        Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo("2/2"))
    End Sub

    ' A paid edition's groups (GroupLimit 3): the last customer moved into group 2 leaves the last
    ' remaining row the current one, and the delete after it takes that customer.
    <Test>
    Public Sub LastCustomerMovedToAnotherGroupThenTheNewLastIsDeleted()
        AddCustomers("Aoki", "Baba", "Chiba")
        ' The limit is raised before the window opens, so the group dialog offers more than one
        ' group.
        ActionHelpers.o1Max.GroupLimit = 3
        OpenWindow()
        SpreadReader.aXss_SelFoc(AppForms.o1FrmAas1.XssAas1, 2, 3)
        ' Chiba (row 3) is moved by picking index 1 in the group dialog, which is group 2, then
        ' answering two questions. The counter then reads 2/2 with Baba current.
        Answer(Press("BtnOk1", Sub(f) CType(f, GroupSelectDialog).LstGrp1.SelectedIndex = 1), Yes, Yes)
        ActionHelpers.MoveCustomerFile()
        Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo("2/2"))
        Answer(Yes, Yes)
        ' The delete takes Baba, the current row, so the table keeps only Aoki and the moved
        ' Chiba.
        ActionHelpers.aZzc_FilDel()
        Assert.That(Sql("SELECT [qStr08] FROM TblAax"), [Is].EqualTo("Aoki"))
        Assert.That(Sql("SELECT [qStr08] FROM TblAax", 2), [Is].EqualTo("Chiba"))
    End Sub

    <Test>
    Public Sub SelectedCustomersCopyAndDelete()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        ' Select-all copies the three customers, doubling the list to 6 rows.
        Answer(Press("BtnOk1", Sub(f) CType(f, RowSelectDialog).BtnAll1.PerformClick()), Yes, Yes)
        ActionHelpers.CopyCustomerFiles()
        Assert.That(List.RowCount, [Is].EqualTo(6))
        Answer(Sub(f)
                   With CType(f, RowSelectDialog)
                       ' Indices 0 to 3 are ticked. The copies follow the originals (Aoki, Baba,
                       ' Chiba, Aoki, Baba, Chiba), so deleting the first four leaves Baba and
                       ' Chiba.
                       For n = 0 To .LstRow1.Items.Count - 1 : .LstRow1.SetItemChecked(n, n < 4) : Next
                       .BtnOk1.PerformClick()
                   End With
               End Sub, Yes, Yes)
        ActionHelpers.aZzc_FlxDel()
        Assert.That(Sql("SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(2))
        Assert.That({ListName(1), ListName(2)}, [Is].EqualTo({"Baba", "Chiba"}))
    End Sub

    ' Rule: with the confirm-before-delete setting off, the current customer goes without a question.
    <Test>
    Public Sub DeleteAsksFirstOnlyWithTheConfirmSetting()
        AddCustomers("Aoki", "Baba")
        OpenWindow()
        ' With only CheckDialogFinish off, the delete still asks, and the No keeps both rows.
        AaxRecordLoader.IniData.CheckDialogFinish = False
        Answer(No)
        ActionHelpers.aZzc_FilDel()
        Assert.That(List.RowCount, [Is].EqualTo(2))
        ' The delete goes ahead despite the No only once CheckConfirmDelete is off too, leaving
        ' one row.
        AaxRecordLoader.IniData.CheckConfirmDelete = False
        Answer(No)
        ActionHelpers.aZzc_FilDel()
        Assert.That(List.RowCount, [Is].EqualTo(1))
    End Sub

    '--- グループ・検索 --------------------------------------------------------------------------

    <Test>
    Public Sub GroupChangesAndACancelledChoiceKeepsIt()
        AddCustomers("Aoki")
        ActionHelpers.o1Max.GroupLimit = 3
        OpenWindow()
        ' Cancelling the group dialog leaves nGrpNow at 1.
        Answer(Cancel)
        ActionHelpers.ChangeGroup()
        Assert.That(FormUtil.o0App.nGrpNow, [Is].EqualTo(1))
        ' Index 1 plus Yes switches to group 2. The label shows that group's name from o0GrpA(2),
        ' and the new group's list has a single blank row.
        Answer(Press("BtnOk1", Sub(f) CType(f, GroupSelectDialog).LstGrp1.SelectedIndex = 1), Yes)
        ActionHelpers.ChangeGroup()
        Assert.That(FormUtil.o0App.nGrpNow, [Is].EqualTo(2))
        Assert.That(AppForms.o1FrmAaa1.LblGrp1.Text, [Is].EqualTo(FormUtil.o0GrpA(2).qGrp))
        Assert.That(List.RowCount, [Is].EqualTo(1))
        Assert.That(ListName(1), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub FindAndFindNextAndACancelledFind()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        ' Clears the stored find text, so the first search takes its text from the dialog's entry.
        ActionHelpers.Find.FindText1 = ""
        Answer(Press("BtnOk1", Sub(f) CType(f, FindDialog).CboFnd1.Text = "ba"))
        ' FindText(True) opens the dialog and finds "ba" in Baba (2/3). FindText(False) searches
        ' again without a dialog and reaches Chiba (3/3).
        ActionHelpers.FindText(True)
        Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo("2/3"))
        ActionHelpers.FindText(False)
        Assert.That(AppForms.o1FrmAaa1.LblNav1.Text, [Is].EqualTo("3/3"))
        ' A cancelled find leaves the current row where it was: index 2, the third row.
        Answer(Cancel)
        ActionHelpers.FindText(True)
        Assert.That(List.ActiveRowIndex, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub QuickSearchOnItsChosenColumn()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        Answer(Cancel)
        ' Cancelling the column choice keeps ImportHeader at 12. Picking list index 7 sets it to
        ' 8, so the list index is the item number less one, and the label shows that item's
        ' heading.
        ActionHelpers.ChooseQuickSearchColumns(True)
        Assert.That(AaxRecordLoader.LocalData.ImportHeader, [Is].EqualTo(12))
        Answer(Press("BtnOk1", Sub(f) CType(f, ItemSelectDialog).LstSel1.SelectedIndex = 7))
        ActionHelpers.ChooseQuickSearchColumns(True)
        Assert.That(AaxRecordLoader.LocalData.ImportHeader, [Is].EqualTo(8))
        Assert.That(AppForms.o1FrmAas1.LblIpf1.Text, [Is].EqualTo("名前1"))
        ' "Chi" in the quick-search box finds Chiba at row index 2.
        AppForms.o1FrmAas1.TxtIpf1.Text = "Chi"
        ActionHelpers.QuickFind()
        Assert.That(List.ActiveRowIndex, [Is].EqualTo(2))
        ' Fuzzy matching stays as the settings have it (off) when the heading is shown again.
        AaxRecordLoader.IniData.CheckImportFuzzy = False
        ActionHelpers.ChooseQuickSearchColumns(False)
        AppForms.o1FrmAas1.TxtIpf1.Text = "aoki"
        ' "aoki" differs from Aoki only in case. With fuzzy matching off it is not found, and
        ' exactly one message, the not-found notice, is shown.
        Answer(1)
        ActionHelpers.QuickFind()
        Assert.That(qMsgL.Single(), Does.StartWith("一発検索文字が見つかりませんでした。"))
    End Sub

    <Test>
    Public Sub BarcodeFindsItsCustomer()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        ' The phone (item 12) becomes the barcode field. With edit setting 1, the scanned
        ' "03-1234-0002X" finds Baba at row index 1, and the box is left holding "03-1234-0002"
        ' without its last character.
        AaxRecordLoader.Header.HeaderBarcode = 12
        AaxRecordLoader.IniData.ComboBarcodeEdit = 1
        AaxRecordLoader.IniData.CheckBarcodeAab = False
        AppForms.o1FrmAas1.TxtBcd1.Text = "03-1234-0002X"
        ActionHelpers.FindBarcodeRow()
        Assert.That(List.ActiveRowIndex, [Is].EqualTo(1))
        Assert.That(AppForms.o1FrmAas1.TxtBcd1.Text, [Is].EqualTo("03-1234-0002"))
    End Sub

    <Test>
    Public Sub ConditionSearchFiltersTheListUntilCleared()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        ' The WHERE clause is set directly rather than through a dialog. Only Aoki and Chiba
        ' contain an i, so two rows remain and the filter label and button show it.
        ActionHelpers.SearchData.Sql = " WHERE [qStr08] LIKE '%i%'"
        ActionHelpers.RunSearch()
        Assert.That(List.RowCount, [Is].EqualTo(2))
        Assert.That(AppForms.o1FrmAas1.LblFlt1.Text, [Is].EqualTo("条件検索実行中"))
        Assert.That(AppForms.o1FrmAas1.BtnFlt1.Enabled, [Is].True)
        ' The flt command with Yes clears the filter: all three rows return and the button is
        ' disabled again.
        Answer(Yes)
        AppForms.o1FrmAaa1.aAaa_Cmd("flt")
        Assert.That(List.RowCount, [Is].EqualTo(3))
        Assert.That(AppForms.o1FrmAas1.BtnFlt1.Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub BarcodeImageOfEachKindAndNoneForTextJapanesePostalCannotTake()
        AddCustomers("Aoki")
        OpenWindow()
        Dim bOk As Boolean
        For Each oKnd In {New Object() {2, "4901234567894"}, New Object() {3, "ABC-123"}, New Object() {7, "顧客 1"}}
            ' bOk is reset before each kind, so every pass proves its own call set it.
            bOk = False
            Assert.That(ActionHelpers.oZzc_BcdImg(oKnd(0), oKnd(1), bOk), [Is].Not.Null)
            Assert.That(bOk, [Is].True)
        Next
        ' Kind 8 with text it cannot encode returns Nothing and leaves bOk False.
        Assert.That(ActionHelpers.oZzc_BcdImg(8, "霞が関1-3-2", bOk), [Is].Null)
        Assert.That(bOk, [Is].False)
    End Sub

    ' Japan Post's own example: 〒100-0013 霞が関1丁目3番2号 郵便プラザ503室 is 1000013 and 1-3-2-503, the
    ' address number filled up with four CC4, check digit 9. The bars read from the image: 1 long,
    ' 2 semi-long upper, 3 semi-long lower, 4 timing.
    <Test>
    Public Sub CustomerBarcodeOfJapanPostsExample()
        AddCustomers("Aoki")
        OpenWindow()
        Dim bOk As Boolean
        Dim oBmp As System.Drawing.Bitmap = ActionHelpers.oZzc_BcdImg(8, "100-0013-1-3-2-503", bOk)
        Dim oBarL As New List(Of Integer())
        ' Scans columns from x = 1 and records a bar where a column has a dark pixel (red below
        ' 128) while the pixel to its left at the column's first dark row is light, i.e. each
        ' bar's left edge. Each bar is kept as its top and bottom dark row.
        For x = 1 To oBmp.Width - 1
            Dim nYA = Enumerable.Range(0, oBmp.Height).Where(Function(y) oBmp.GetPixel(x, y).R < 128).ToArray()
            If nYA.Length > 0 AndAlso oBmp.GetPixel(x - 1, nYA(0)).R >= 128 Then oBarL.Add({nYA.First, nYA.Last})
        Next
        ' A bar reaching both the highest top and the lowest bottom reads 1, top only 2, bottom
        ' only 3, neither 4. The image's bars thus become the digit string compared below.
        Dim nTop = oBarL.Min(Function(b) b(0)), nBtm = oBarL.Max(Function(b) b(1))
        Dim qBar = String.Concat(oBarL.Select(Function(b) If(b(0) = nTop, If(b(1) = nBtm, "1", "2"), If(b(1) = nBtm, "3", "4"))))
        '                              start 1   0   0   0   0   1   3   1   -   3   -   2   -   5   0   3  CC4 CC4 CC4 CC4  9  stop
        Assert.That(qBar, [Is].EqualTo("13 114 144 144 144 144 114 312 114 414 312 414 132 414 141 144 312 432 432 432 432 411 31".Replace(" ", "")))
        Assert.That(bOk, [Is].True)
    End Sub

    '--- 列固定・印刷・電話番号・入出力 -----------------------------------------------------------------

    <Test>
    Public Sub FreezeColumnsFromTheRibbon()
        AddCustomers("Aoki")
        OpenWindow()
        ' Index 5 in the freeze box sets nAasFixColS to 5 and freezes 6 columns, one more than the
        ' setting.
        AppForms.o1FrmAaa1.CboFix1.SelectedIndex = 5
        Assert.That(AaxRecordLoader.IniData.nAasFixColS, [Is].EqualTo(5))
        Assert.That(List.FrozenColumnCount, [Is].EqualTo(6))
        ' 終了で保存される
        AppForms.o1FrmAaa1.aAaa_Cmd("end")
        ' After "end" the value is read back from TblIni in kob7x000.mdb, not from the in-memory
        ' settings.
        Assert.That(Sql("kob7x000.mdb", "SELECT [nAasFixColS] FROM TblIni"), [Is].EqualTo(5))
    End Sub

    <Test>
    Public Sub PrintPreviewOfARowRange()
        AddCustomers("Aoki", "Baba", "Chiba")
        OpenWindow()
        ' The print state is reset and nStt set to 2 before the call. With the dialog cancelled,
        ' the sheet's print range is rows 1 to 2.
        ActionHelpers.ResetPrintState()
        PrintHelpers.o1PrnT.nStt = 2
        Answer(Cancel)
        ActionHelpers.PrintRowRange()
        Assert.That(List.PrintInfo.RowStart, [Is].EqualTo(1))
        Assert.That(List.PrintInfo.RowEnd, [Is].EqualTo(2))
    End Sub

    ' The ribbon command is off in the free edition and on where the edition has it (Pro: aZza_SetPro).
    <Test>
    Public Sub PhoneNumbersBecomeDigitsWhereTheEditionAllowsIt()
        AddCustomers("Aoki")
        OpenWindow()
        ' Looks for the item tagged "tln" among the drop-down items of every top-level menu. First
        ' throws if there is none.
        Dim oTln As ToolStripItem = AppForms.o1FrmAaa1.RbnRbn1.Items.OfType(Of ToolStripMenuItem)().
            SelectMany(Function(g) g.DropDownItems.OfType(Of ToolStripItem)()).First(Function(b) CStr(b.Tag) = "tln")
        Assert.That(oTln.Enabled, [Is].False)
        ' Turning on TelephoneLine and showing the list screen again is what enables the command.
        ActionHelpers.Features.TelephoneLine = True
        AppForms.o1FrmAaa1.aAaa_Aaa("aas")
        Assert.That(oTln.Enabled, [Is].True)
        ' With phone as item 12, the click and two Yes answers strip the dashes: 03-1234-0001
        ' becomes 0312340001.
        AaxRecordLoader.Header.HeaderPhone = 12
        Answer(Yes, Yes)
        oTln.PerformClick()
        Assert.That(Sql("SELECT [qStr12] FROM TblAax"), [Is].EqualTo("0312340001"))
    End Sub

    <Test>
    Public Sub ListRowsExportAndImportAsShiftJisText()
        AddCustomers("青木", "馬場")
        OpenWindow()
        Dim qFil As String = qFol & "aas.txt"
        ' One dialog answer, typing the path and pressing OK, serves both the export and the
        ' import.
        Dim oDio As Action(Of Form) = Press("BtnOk1", Sub(f) CType(f, TransferDialog).TxtFil1.Text = qFil)
        Answer(oDio, Yes)
        ' Code 12 writes the list to aas.txt in Shift-JIS. Code 11 reads it back and adds both
        ' rows again, so 馬場 appears twice and the list holds 4 rows.
        ActionHelpers.RunImportExport(12)
        Assert.That(File.ReadAllText(qFil, Text.Encoding.GetEncoding("shift_jis")), Does.Contain("青木").And.Contain("馬場"))
        Answer(oDio, Yes)
        ActionHelpers.RunImportExport(11)
        Assert.That(Sql("SELECT COUNT(*) FROM TblAax WHERE [qStr08]='馬場'"), [Is].EqualTo(2))
        Assert.That(List.RowCount, [Is].EqualTo(4))
    End Sub

End Class
