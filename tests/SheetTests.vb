Imports System.Windows.Forms

' The customer sheet's and the history's jobs, on the main window as the program makes it, over a
' data folder made from the template with one customer (group 1).
<TestFixture>
Public Class SheetTests
    Inherits TestBase

    ''' <summary>
    ''' Id of the one customer inserted in setup; later used in the SQL lookups and in the photo's
    ''' file name (Idz &amp; "_00.png").
    ''' </summary>
    Const Idz = "1000000000000001"
    ''' <summary>
    ''' The image folder and the loader's three records are saved here and put back in
    ''' CloseTheSheet, because tests overwrite them (PhotoIsShown repoints the folder, several tests
    ''' set Header fields).
    ''' </summary>
    Private qImgFol As String
    Private oHed As AaxRecordLoader.HedStr
    Private oIni As AaxRecordLoader.IniStr
    Private oPrs As AaxRecordLoader.PrsStr

    ''' <summary>
    ''' NUnit runs TestBase.SaveState before this, so FormUtil.o0App and the groups are captured
    ''' before the changes below.
    ''' </summary>
    <SetUp>
    Public Sub OpenTheSheet()
        qImgFol = AppConfig.q1FolImg
        oHed = AaxRecordLoader.Header : oIni = AaxRecordLoader.IniData : oPrs = AaxRecordLoader.Preset
        ' Must come first: qFol is empty until NewDataFolder copies the template, and the folder
        ' settings below are built from it.
        NewDataFolder()
        ' Groups 0..10 are made and group 1 is named, matching nGrpNow = 1 and the Sql helper's
        ' default group 1 (file kob7x001.mdb).
        ReDim FormUtil.o0GrpA(10) : FormUtil.o0GrpA(1).qGrp = "＜グループ1＞"
        With FormUtil.o0App
            .nKndPay = 0 : .nKndEdi = 0 : .qEdi = "" : .qPay = "" : .nGrpNow = 1
            ' Both data folders and tmp/ point at the test folder, so the row inserted below is
            ' the one the sheet opens on.
            .qFolDatF = qFol : .qFolDatE = qFol : .qFolTmp = qFol & "tmp/"
        End With
        ' Applies o0App's free-edition settings; Paid() runs it again after changing nKndPay.
        AppConfig.aZza_Set()
        ' Empties the row clipboard so PasteNeedsACopiedRow starts with nothing copied.
        ActionHelpers.o1Row = Nothing
        Sql("INSERT INTO TblAax([qIdz],[qStr01],[qStr04],[qClpStr]) VALUES ('" & Idz & "','得意先','100-0001','得意先'||char(13,10,13,10,13,10)||'100-0001')")
        ' Loaded after the insert and before the window is shown, since the window's Shown formats
        ' the grids from these records.
        AaxRecordLoader.LoadFile("ini") : AaxRecordLoader.LoadFile("hed") : AaxRecordLoader.LoadFile("prs")
        ' The answering timer starts before the window shows, so any box raised while it opens is
        ' also answered yes/OK and recorded.
        Answer(1)
        ShowMainWindow()
        ' Opens the "aab" job, whose form holds the Aab1 grid that most tests read.
        AppForms.o1FrmAaa1.aAaa_Aaa("aab")
        ' Drops the messages recorded while opening, so each test's Single() sees only its own.
        qMsgL.Clear()
    End Sub

    <TearDown>
    Public Sub CloseTheSheet()
        ' NUnit runs this before TestBase.RestoreState, so the window closes while its data folder
        ' still exists.
        CloseMainWindow()
        AppConfig.q1FolImg = qImgFol
        AaxRecordLoader.Header = oHed : AaxRecordLoader.IniData = oIni : AaxRecordLoader.Preset = oPrs
        ActionHelpers.o1Row = Nothing
    End Sub

    ' A paid edition's features and limits, as a registered start would set them.
    Private Sub Paid()
        FormUtil.o0App.nKndPay = 1 : FormUtil.o0App.qEdi = "hyp"
        AppConfig.aZza_Set()
    End Sub

    ''' <summary>
    ''' SpreadReader calls on these grids take column, then row, both from 1.
    ''' ActiveSheet.SetValue/GetValue take row, then column, both from 0.
    ''' </summary>
    Private ReadOnly Property Aab1 As FarPoint.Win.Spread.FpSpread
        Get
            Return AppForms.o1FrmAab1.XssAab1
        End Get
    End Property

    Private ReadOnly Property Aah1 As FarPoint.Win.Spread.FpSpread
        Get
            Return AppForms.o1FrmAah1.XssAah1
        End Get
    End Property

    '--- 基本入力 ---------------------------------------------------------------------------------

    <Test>
    Public Sub AnEditedRecordIsSavedThroughTheSavePrompt()
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 2, 1), [Is].EqualTo("得意先"))
        SpreadReader.aXss_SetTxt(Aab1, 2, 2, "C-001")
        ' Marked changed by hand so that leaving for "aas" raises the save prompt, which Answer(1)
        ' accepts.
        AppConfig.IsChanged = True
        AppForms.o1FrmAaa1.aAaa_Aaa("aas")
        Assert.That(qMsgL.Single(), Does.StartWith("現在編集した 顧客のデータが保存されていません。"))
        Assert.That(AppConfig.AaaKind, [Is].EqualTo("aas"))
        ' Item 2 is written to qStr02 and also appears in the list's column 3.
        Assert.That(Sql("SELECT [qStr02] FROM TblAax WHERE [qIdz]='" & Idz & "'"), [Is].EqualTo("C-001"))
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAas1.XssAas1, 3, 1), [Is].EqualTo("C-001"))
    End Sub

    <Test>
    Public Sub LinkedItemGetsItsButtonAndUnlinkClearsIt()
        ' Armed before LinkItem opens the dialog; its timer ticks inside the dialog's modal loop
        ' and picks list entry 9.
        TestData.OnShow(Of LinkSelectDialog)(Sub(d)
                                                 d.LstLnk1.SelectedIndex = 9
                                                 d.BtnOk1.PerformClick()
                                             End Sub)
        ActionHelpers.LinkItem(1, 0, 15)
        Assert.That(AaxRecordLoader.Header.HeaderMail, [Is].EqualTo(15))
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 4, 15), [Is].EqualTo("メール"))
        ' Group 0 means file kob7x000.mdb ("000" format), where TblHed is read.
        Assert.That(Sql("SELECT [nHedMal] FROM TblHed", 0), [Is].EqualTo(15))
        ' After unlinking, the mail link is 0 and the button column shows "－" again.
        ActionHelpers.UnlinkItem(1, 10, "メール")
        Assert.That(AaxRecordLoader.Header.HeaderMail, [Is].EqualTo(0))
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 4, 15), [Is].EqualTo("－"))
    End Sub

    <Test>
    Public Sub UnlinkOnAnItemThatIsNotLinkedOnlyTellsSo()
        ' A name link is set so the test can show that unlinking an unlinked row leaves other
        ' links untouched.
        AaxRecordLoader.Header.HeaderName1 = 8
        ActionHelpers.UnlinkItem(1, 0, "－")
        Assert.That(qMsgL.Single(), [Is].EqualTo("項目が紐付けされていません。"))
        Assert.That(AaxRecordLoader.Header.HeaderName1, [Is].EqualTo(8))
    End Sub

    <Test>
    Public Sub AgeAndYearsFromTheLinkedDates()
        Paid()
        ' Age is taken from the date in sheet row 0 and years from row 1; both dates go in the
        ' cell at column index 9.
        AaxRecordLoader.Header.nHedAge = 1 : AaxRecordLoader.Header.nHedYearS = 2
        Dim dNow As Date = Date.Today
        ' One day short of 30 years gives 29. The other date, exactly 5 years back, gives 5.
        Aab1.ActiveSheet.SetValue(0, 9, dNow.AddYears(-30).AddDays(1))
        Aab1.ActiveSheet.SetValue(1, 9, dNow.AddYears(-5))
        ActionHelpers.aZzc_AgeYearS()
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab2, 1, 5), [Is].EqualTo("年齢： 29歳"))
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab2, 1, 6), [Is].EqualTo("年数： 5年"))
    End Sub

    <Test>
    Public Sub CheckCountOfTheFlagRows()
        ' Rows 24 and 30 are True and row 35 is False, so the count is 2.
        Aab1.ActiveSheet.SetValue(24, 9, True)
        Aab1.ActiveSheet.SetValue(30, 9, True)
        Aab1.ActiveSheet.SetValue(35, 9, False)
        ActionHelpers.CheckAabRows(0)
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab2, 1, 21), [Is].EqualTo("チェック数：2"))
    End Sub

    <Test>
    Public Sub ZipCodeToAddressFromTheSmallDictionary()
        Paid()
        ' The small dictionary is copied into the program's folder for this test and deleted at
        ' its end.
        Dim qZip As String = FormUtil.q_AppPth(True) & "zip39.mde"
        File.Copy(TestData.qTpl & "../zip39.mde", qZip, True)
        ' The zip code is in item 4 and the address in item 5.
        AaxRecordLoader.Header.HeaderZipCode1 = 4 : AaxRecordLoader.Header.HeaderAddressZip1 = 5
        ActionHelpers.aZzc_ZipAdr(1, 1)
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 2, 5), Does.Contain("千代田区千代田"))
        Assert.That(AppConfig.IsChanged, [Is].True)
        SpreadReader.aXss_SetTxt(Aab1, 2, 4, "")
        ' Mode 2 works the other way: the address filled by mode 1 gives back the emptied zip
        ' 100-0001.
        ActionHelpers.aZzc_ZipAdr(1, 2)
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 2, 4), [Is].EqualTo("100-0001"))
        ' Several addresses: the user picks one (sel1 "zip")
        SpreadReader.aXss_SetTxt(Aab1, 2, 4, "600-8216")
        TestData.OnShow(Of ItemSelectDialog)(Sub(d)
                                                 d.LstSel1.SelectedIndex = 1
                                                 d.BtnOk1.PerformClick()
                                             End Sub)
        ActionHelpers.aZzc_ZipAdr(1, 1)
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 2, 5), [Is].EqualTo(ActionHelpers.CurrentSelection.SelectionText))
        Assert.That(ActionHelpers.CurrentSelection.ClipText.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)(1), [Is].EqualTo(ActionHelpers.CurrentSelection.SelectionText))
        File.Delete(qZip)
    End Sub

    <Test>
    Public Sub BrowserMapAndMailerHandOverOrTellTheFailure()
        Paid()
        With AaxRecordLoader.Header
            .nHedUrl = 16 : .HeaderAddressZip1 = 5 : .HeaderMail = 15
        End With
        ' PATH is restored by RestoreState.
        NoOtherPrograms()
        ' With the URL cell empty, only a message naming the URL is shown.
        ActionHelpers.LaunchBrowser()
        Assert.That(qMsgL.Single(), Does.Contain("URL"))
        qMsgL.Clear()
        SpreadReader.aXss_SetTxt(Aab1, 2, 16, "example.invalid/")
        ActionHelpers.LaunchBrowser()
        SpreadReader.aXss_SetTxt(Aab1, 2, 5, "東京都千代田区")
        ActionHelpers.aZzc_Map()
        SpreadReader.aXss_SetTxt(Aab1, 2, 15, "a@example.invalid")
        ActionHelpers.OpenMailer()
        ' With no browser or mail program to start, each hand-over tells its failure.
        Assert.That(qMsgL(0), Does.StartWith("URL： example.invalid/"))
        Assert.That(qMsgL.Where(Function(q) q.Contains("起動中にエラーがありました。")).Count, [Is].EqualTo(3))
        Assert.That(qMsgL(qMsgL.Count - 2), Does.StartWith("「a@example.invalid」を宛先にして"))
        Dim qTo As String = ""
        TestData.OnShow(Of MailDialog)(Sub(d)
                                           qTo = d.TxtTo1.Text
                                           d.Close()
                                       End Sub)
        ' The built-in mailer opens MailDialog with its address filled in from item 15; the dialog
        ' is closed without sending.
        ActionHelpers.OpenCustomMailer()
        Assert.That(qTo, [Is].EqualTo("a@example.invalid"))
    End Sub

    <Test>
    Public Sub MasterListRegisterThenPickIntoTheCell()
        SpreadReader.aXss_SetTxt(Aab1, 2, 3, "ゴールド")
        ' Mode 2 registers the cell's text in the master list, mode 1 picks from the list into the
        ' emptied cell, and mode 3 edits the list.
        ActionHelpers.HandleSpreadCell(Aab1, 2, 2, 3)
        SpreadReader.aXss_SetTxt(Aab1, 2, 3, "")
        TestData.OnShow(Of MasterDialog)(Sub(d)
                                             d.LstMas1.SelectedIndex = 0
                                             d.BtnOk1.PerformClick()
                                         End Sub)
        ActionHelpers.HandleSpreadCell(Aab1, 1, 2, 3)
        Assert.That(SpreadReader.qXss_GetTxt(Aab1, 2, 3), [Is].EqualTo("ゴールド"))
        Assert.That(AppConfig.IsChanged, [Is].True)
        ' Edit: the list as the user leaves it is saved (mas)
        TestData.OnShow(Of MasterDialog)(Sub(d)
                                             d.TxtMas1.Text &= vbCrLf & "シルバー"
                                             d.BtnOk1.PerformClick()
                                         End Sub)
        ActionHelpers.HandleSpreadCell(Aab1, 3, 2, 3)
        ' Rereading the saved "mas" file shows that the edited list was written.
        AaxRecordLoader.LoadFile("mas")
        Assert.That(AaxRecordLoader.MasterData.Clipboard, [Is].EqualTo("ゴールド" & vbCrLf & "シルバー"))
    End Sub

    <Test>
    Public Sub SheetAndHistoryPrintPreviews()
        Dim qShown As String = ""
        ' Each preview appends its title and ";". Two previews give "t1;t2;", which splits into 3
        ' parts; fewer means a preview never opened.
        Dim aClose As Action(Of PrintPreviewDialog) = Sub(d)
                                                          qShown &= d.Text & ";"
                                                          d.Close()
                                                      End Sub
        TestData.OnShow(aClose)
        ActionHelpers.PreviewFirstForm()
        TestData.OnShow(aClose)
        ActionHelpers.PreviewSecondForm()
        Assert.That(qShown.Split(";"c).Length, [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub PhotoIsShownAndClearedFromTheImageFolder()
        ' With the image folder set to qFol, the picked photo is stored there as Idz & "_00.png".
        AppConfig.q1FolImg = qFol
        Dim qImg As String = qFol & Idz & "_00.png"
        Using oBmp As New Drawing.Bitmap(8, 8) : oBmp.Save(qFol & "p.png") : End Using
        ' Mono's file dialog: the file name box, then Open
        TestData.OnShow(Of Form)(Sub(d)
                                     d.Controls.OfType(Of ComboBox).First(Function(c) c.Text = "").Text = qFol & "p.png"
                                     d.Controls.OfType(Of Button).First(Function(c) c.Text = "Open").PerformClick()
                                 End Sub, Function(d) d.GetType().Name = "DialogForm")
        ActionHelpers.aZzc_AabImgSet()
        Assert.That(File.Exists(qImg), [Is].True)
        Assert.That(AppForms.o1FrmAab1.XssAab2.ActiveSheet.GetValue(0, 0), [Is].Not.Null)
        ActionHelpers.aZzc_AabImgDsp()
        ' Clearing deletes the stored file and empties cell (0, 0) of XssAab2.
        ActionHelpers.aZzc_AabImgCls()
        Assert.That(File.Exists(qImg), [Is].False)
        Assert.That(AppForms.o1FrmAab1.XssAab2.ActiveSheet.GetValue(0, 0), [Is].Null)
    End Sub

    '--- 履歴入力 ---------------------------------------------------------------------------------

    Private Sub History(ParamArray qRowA() As String)
        AppForms.o1FrmAaa1.aAaa_Aaa("aah")
        ' Tab-separated fields fill columns 1..7 from row 1: check, date, text, three empty fields
        ' and amount. Summing then fills the running total at index 7.
        SpreadReader.aXss_SetClp(Aah1, 1, 1, 7, qRowA.Length, String.Join(vbCrLf, qRowA), False, True)
        ActionHelpers.aZzc_AahSum()
    End Sub

    Private Function Rows(nRow As Integer) As String
        ' Columns 2..7 of rows 1..nRow; the check column is left out.
        Return SpreadReader.qXss_GetClp(Aah1, 2, 1, 7, nRow, False)
    End Function

    <Test>
    Public Sub CutRowIsPastedBackAboveTheCursor()
        History("True" & vbTab & "2024/01/01" & vbTab & "a" & vbTab & vbTab & vbTab & vbTab & "100",
                "False" & vbTab & "2024/02/01" & vbTab & "b" & vbTab & vbTab & vbTab & vbTab & "200")
        Dim qBefore As String = Rows(2)
        SpreadReader.aXss_CelMve(Aah1, 3, 1, True, False, False)
        ' Cutting row 1 ("a") moves "b" up and keeps the row count at the limit. The total in row
        ' 0 becomes 200.
        ActionHelpers.aZzc_AahRowCut()
        Assert.That(ActionHelpers.o1Row.ClipText, Does.Contain("a"))
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 1), [Is].EqualTo("b"))
        Assert.That(Aah1.ActiveSheet.RowCount, [Is].EqualTo(ActionHelpers.o1Max.nAahRowS))
        Assert.That(Aah1.ActiveSheet.GetValue(0, 7), [Is].EqualTo(200))
        SpreadReader.aXss_CelMve(Aah1, 3, 1, True, False, False)
        ' Pasting above row 1 restores the order. The running total in row 1 is 100 + 200 = 300.
        ActionHelpers.aZzc_AahRowPst()
        Assert.That(Rows(2), [Is].EqualTo(qBefore))
        Assert.That(Aah1.ActiveSheet.GetValue(1, 7), [Is].EqualTo(300))
        Assert.That(AppConfig.IsChanged, [Is].True)
    End Sub

    ' An amount cell refuses text that is not a number and keeps its value, so the totals still run.
    <Test>
    Public Sub TextInAnAmountIsRefusedAndTheTotalsRun()
        History("False" & vbTab & "2024/01/01" & vbTab & "a" & vbTab & vbTab & vbTab & vbTab & "100",
                "False" & vbTab & "2024/01/02" & vbTab & "b" & vbTab & vbTab & vbTab & vbTab & "50")
        ' The amount of row 1 keeps 100, so the total in row 1 stays 100 + 50 = 150.
        SpreadReader.aXss_SetTxt(Aah1, 7, 1, "abc")
        ActionHelpers.aZzc_AahSum()
        Assert.That(Aah1.ActiveSheet.GetValue(1, 7), [Is].EqualTo(150))
    End Sub

    <Test>
    Public Sub PasteNeedsACopiedRow()
        History("False" & vbTab & "2024/01/01" & vbTab & "a")
        ' With an empty row clipboard, only the message is shown.
        ActionHelpers.aZzc_AahRowPst()
        Assert.That(qMsgL.Single(), Does.StartWith("行クリップボードに 行データがありません。"))
        ActionHelpers.CopyHistoryRow()
        Assert.That(ActionHelpers.o1Row.nClpRowS, [Is].EqualTo(1))
        ' The pasted copy of "a" pushes a row down, so row 2 also reads "a".
        ActionHelpers.aZzc_AahRowPst()
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 2), [Is].EqualTo("a"))
    End Sub

    <Test>
    Public Sub RowsAreInsertedMovedAndDeletedWithinTheRowLimit()
        History("False" & vbTab & "2024/01/01" & vbTab & "a", "False" & vbTab & "2024/01/02" & vbTab & "b")
        ' Moves to the first empty line: index 2 after two filled rows.
        ActionHelpers.aZzc_AahRowLN()
        Assert.That(Aah1.ActiveSheet.ActiveRowIndex, [Is].EqualTo(2))
        SpreadReader.aXss_CelMve(Aah1, 3, 1, True, False, False)
        ' Inserting at row 1 leaves a blank row 1, with "a" and "b" below.
        ActionHelpers.aZzc_AahRowIns()
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 2), [Is].EqualTo("a"))
        ActionHelpers.aZzc_AahRowMve(2)
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 1), [Is].EqualTo("a"))
        ' The delete removes the blank row, so a and b are back in rows 1 and 2.
        ActionHelpers.aZzc_AahRowDel()
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 1), [Is].EqualTo("a"))
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 2), [Is].EqualTo("b"))
        Assert.That(Aah1.ActiveSheet.RowCount, [Is].EqualTo(ActionHelpers.o1Max.nAahRowS))
    End Sub

    <Test>
    Public Sub AFullHistoryAsksBeforeTheLastRowIsPushedOut()
        ' One row per allowed history row, r1..rN, with empty dates; the message below shows the
        ' limit is 10.
        Dim qRowA(ActionHelpers.o1Max.nAahRowS - 1) As String
        For n = 0 To qRowA.Length - 1 : qRowA(n) = "False" & vbTab & vbTab & "r" & (n + 1) : Next
        History(qRowA)
        ' The answering timer reads nAns on each tick: 2 declines the insert, 1 accepts it.
        ' Accepting pushes r10 out, so row 10 reads r9.
        nAns = 2
        SpreadReader.aXss_CelMve(Aah1, 3, 1, True, False, False)
        ActionHelpers.aZzc_AahRowIns()
        Assert.That(qMsgL.Single(), Does.StartWith("履歴行が最大数（10）に達していますので"))
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 10), [Is].EqualTo("r10"))
        nAns = 1
        ActionHelpers.aZzc_AahRowIns()
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 10), [Is].EqualTo("r9"))
        Assert.That(Aah1.ActiveSheet.RowCount, [Is].EqualTo(10))
    End Sub

    <Test>
    Public Sub HistorySummaryGoesToTheHeaderAndTheList()
        History("True" & vbTab & "2024/01/01" & vbTab & "a" & vbTab & vbTab & vbTab & vbTab & "100",
                "True" & vbTab & "2024/03/05" & vbTab & "b" & vbTab & vbTab & vbTab & vbTab & "50")
        ActionHelpers.UpdateHeaderCheckCount(0)
        ' Both rows are checked, so the check column's header ends with the total 2.
        Assert.That(SpreadReader.qXss_GetHedNme(Aah1, 1, 1), Does.EndWith("（計：2）"))
        Dim nRowS, nChkS, nDte As Integer, qDte As String = "", dSum As Double
        ActionHelpers.ReadHistoryInfo(nRowS, nChkS, nDte, qDte, dSum)
        ' Two rows, both checked. The latest date comes back as the integer 20240305 and as text,
        ' and 100 + 50 gives 150.
        Assert.That({nRowS, nChkS, nDte, dSum}, [Is].EqualTo({2, 2, 20240305, 150}))
        Assert.That(qDte, [Is].EqualTo("2024/03/05"))
    End Sub

    <Test>
    Public Sub HistoryRowsAreExportedAndImportedBack()
        History("False" & vbTab & "2024/01/01" & vbTab & "a" & vbTab & vbTab & vbTab & vbTab & "100")
        Dim qFil As String = qFol & "aah.txt"
        ' Kind 22 exports; kind 21 imports after columns 1..8 of rows 1..10 are cleared, so the
        ' row must come from the file.
        For Each nKnd In {22, 21}
            If nKnd = 21 Then SpreadReader.aXss_Cls(Aah1, 1, 1, 8, 10, True)
            TestData.OnShow(Of TransferDialog)(Sub(d)
                                                   d.TxtFil1.Text = qFil
                                                   d.BtnOk1.PerformClick()
                                               End Sub)
            ActionHelpers.RunImportExport(nKnd)
        Next
        Assert.That(File.ReadAllText(qFil, Text.Encoding.GetEncoding("shift_jis")), Does.Contain("2024/01/01"))
        Assert.That(SpreadReader.qXss_GetTxt(Aah1, 3, 1), [Is].EqualTo("a"))
        Assert.That(Aah1.ActiveSheet.GetValue(0, 7), [Is].EqualTo(100))
    End Sub

    ' Empty check fields import as unchecked, so all 4 rows are saved on leaving and come back.
    <Test>
    Public Sub HistoryImportWithEmptyChecksOutlastsAReload()
        AppForms.o1FrmAaa1.aAaa_Aaa("aah")
        Dim qFil As String = qFol & "aah.txt"
        ' Four lines, each with an empty check field, then a date and text: 2024/01/01 r1 to
        ' 2024/01/04 r4, in shift_jis.
        File.WriteAllText(qFil, String.Concat(Enumerable.Range(1, 4).Select(Function(n) vbTab & "2024/01/0" & n & vbTab & "r" & n & vbCrLf)), Text.Encoding.GetEncoding("shift_jis"))
        TestData.OnShow(Of TransferDialog)(Sub(d)
                                               d.TxtFil1.Text = qFil
                                               d.BtnOk1.PerformClick()
                                           End Sub)
        ActionHelpers.RunImportExport(21)
        ' Leaving for "aas" and coming back reloads the history, showing all four rows were saved.
        AppForms.o1FrmAaa1.aAaa_Aaa("aas")
        AppForms.o1FrmAaa1.aAaa_Aaa("aah")
        Assert.That(SpreadReader.qXss_GetClp(Aah1, 3, 1, 3, 4, False), [Is].EqualTo("r1" & vbCrLf & "r2" & vbCrLf & "r3" & vbCrLf & "r4"))
    End Sub

End Class
