Imports Mono.Data.Sqlite
Imports System.Windows.Forms

' The data jobs of AaxRecordLoader and DatabaseConverter, each on a data folder made from the
' program's template (src/bin/.../tpl, built from src/tpl/*.sql).
<TestFixture>
Public Class DataTests
    Inherits TestBase

    <SetUp>
    Public Sub MakeDataFolder()
        ' A fresh group array (indexes 0 to 1000), so counts set by earlier tests cannot leak into
        ' this one.
        ReDim FormUtil.o0GrpA(1000)
        NewDataFolder()
        With FormUtil.o0App
            ' The tmp folder under the data folder is the work folder that the reorder tests copy
            ' databases into.
            .nKndPay = 0 : .qFolDatF = qFol : .qFolTmp = qFol & "tmp/" : .nGrpNow = 1
        End With
        ' Three groups, matching the kob7x001 to kob7x003 files the tests below use.
        ActionHelpers.o1Max.GroupLimit = 3
        ActionHelpers.o1Max.nAasRowS = 100
    End Sub

    <TearDown>
    Public Sub DropDataFolder()
        CloseMainWindow()
    End Sub

    '--- 設定（kob7x000.mdb）・ローカル -------------------------------------------------------------

    <Test>
    Public Sub SettingsLoadFromAFreshDataFolder()
        ' Clearing the three objects first proves that LoadFile builds them from the database, not
        ' from leftover state.
        AaxRecordLoader.Header = Nothing : AaxRecordLoader.IniData = Nothing : AaxRecordLoader.Preset = Nothing
        ' VB's And is not short-circuit, so all three loads run even if an earlier one fails.
        Assert.That(AaxRecordLoader.LoadFile("hed") And AaxRecordLoader.LoadFile("ini") And AaxRecordLoader.LoadFile("prs"), [Is].True)
        Assert.That(AaxRecordLoader.Header.Update, [Is].EqualTo("更新日"))
        ' qClpStrNme is a CRLF-separated list of field names, and "顧客分類" is its first entry.
        Assert.That(AaxRecordLoader.Header.qClpStrNme, Does.StartWith("顧客分類" & vbCrLf))
        Assert.That(AaxRecordLoader.IniData.nJumpAas, [Is].EqualTo(10))
        Assert.That(AaxRecordLoader.IniData.bChkZipPrf, [Is].True)
        Assert.That(AaxRecordLoader.Preset.Clipboard20, Does.Contain("＜印刷書式－20＞"))
    End Sub

    <Test>
    Public Sub SettingsSaveAndLoadBack()
        AaxRecordLoader.LoadFile("hed") : AaxRecordLoader.LoadFile("ini") : AaxRecordLoader.LoadFile("prs")
        ' Values with a single quote must round-trip, which only works if the save quotes them
        ' correctly in its SQL.
        AaxRecordLoader.Header.Update = "最終更新'日"
        AaxRecordLoader.IniData.nJumpAas = 7
        AaxRecordLoader.IniData.MailPassword = "pa'ss"
        AaxRecordLoader.Preset.Clipboard03 = "書式3"
        ' Only the header save is given the Header object; the ini and preset saves take Nothing,
        ' and And again runs all three.
        Assert.That(AaxRecordLoader.SaveFile("hed", AaxRecordLoader.Header) And AaxRecordLoader.SaveFile("ini", Nothing) And AaxRecordLoader.SaveFile("prs", Nothing), [Is].True)
        AaxRecordLoader.Header = Nothing : AaxRecordLoader.IniData = Nothing : AaxRecordLoader.Preset = Nothing
        AaxRecordLoader.LoadFile("hed") : AaxRecordLoader.LoadFile("ini") : AaxRecordLoader.LoadFile("prs")
        Assert.That(AaxRecordLoader.Header.Update, [Is].EqualTo("最終更新'日"))
        Assert.That(AaxRecordLoader.IniData.nJumpAas, [Is].EqualTo(7))
        Assert.That(AaxRecordLoader.IniData.MailPassword, [Is].EqualTo("pa'ss"))
        Assert.That(AaxRecordLoader.Preset.Clipboard03, [Is].EqualTo("書式3"))
        ' The header save rewrites the single TblHed row rather than adding a row.
        Assert.That(Sql("kob7x000.mdb", "SELECT COUNT(*) FROM TblHed"), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub MasterListsSaveAndLoadByKind()
        With AaxRecordLoader.MasterData
            ' Kind picks which master list is saved; nRowS is its row count and Clipboard holds
            ' the rows joined by CRLF.
            .Kind = 1005 : .nRowS = 2 : .Clipboard = "東京" & vbCrLf & "大阪"
        End With
        Assert.That(AaxRecordLoader.SaveFile("mas", Nothing), [Is].True)
        ' Saving kind 1006 in between must not overwrite kind 1005, so reloading 1005 gets back
        ' its own two rows.
        AaxRecordLoader.MasterData.Kind = 1006 : AaxRecordLoader.MasterData.nRowS = 1 : AaxRecordLoader.MasterData.Clipboard = "x"
        AaxRecordLoader.SaveFile("mas", Nothing)
        AaxRecordLoader.MasterData.Kind = 1005
        Assert.That(AaxRecordLoader.LoadFile("mas"), [Is].True)
        Assert.That(AaxRecordLoader.MasterData.nRowS, [Is].EqualTo(2))
        Assert.That(AaxRecordLoader.MasterData.Clipboard, [Is].EqualTo("東京" & vbCrLf & "大阪"))
    End Sub

    <Test>
    Public Sub LocalSettingsSaveAndLoadBack()
        ' The local settings file lives under the application path, not the data folder, so
        ' Finally deletes it and no later test loads it.
        Dim qLcl As String = FormUtil.q_AppPth(True) & "kob7x.lcl"
        Try
            AaxRecordLoader.LocalData.FilePath = "/tmp/顧客.txt"
            AaxRecordLoader.LocalData.dPrvZoom = 1.5
            Assert.That(AaxRecordLoader.SaveFile("lcl", Nothing), [Is].True)
            AaxRecordLoader.LocalData.FilePath = ""
            Assert.That(AaxRecordLoader.LoadFile("lcl"), [Is].True)
            Assert.That(AaxRecordLoader.LocalData.FilePath, [Is].EqualTo("/tmp/顧客.txt"))
            Assert.That(AaxRecordLoader.LocalData.dPrvZoom, [Is].EqualTo(1.5))
        Finally
            File.Delete(qLcl)
        End Try
    End Sub

    '--- グループ ----------------------------------------------------------------------------------

    <Test>
    Public Sub GroupsAreCountedAndSaved()
        ' Two customers in group 2, so both its count and the group file can be checked.
        AddCustomer(2, "1000000000000001", "山田")
        AddCustomer(2, "1000000000000002", "佐藤")
        Dim nCnt As Integer = 0
        ' "aas" for group 2 returns the record count through nCnt; "grj" then stores the counts in
        ' o0GrpA and in kob7x.grp.
        Assert.That(AaxRecordLoader.ProcessData("aas", 2, Nothing, nCnt, ""), [Is].True)
        Assert.That(nCnt, [Is].EqualTo(2))
        Assert.That(AaxRecordLoader.ProcessData("grj", 0, Nothing, 0, ""), [Is].True)
        Assert.That(FormUtil.o0GrpA(2).nFilS, [Is].EqualTo(2))
        Assert.That(File.ReadAllLines(qFol & "kob7x.grp", Text.Encoding.GetEncoding("shift_jis"))(1), Does.EndWith(vbTab & "2" & vbTab))
    End Sub

    <Test>
    Public Sub AMissingGroupFileFailsAndIsNotCreated()
        ' With group 3's database gone, both the read and the group count step fail.
        File.Delete(qFol & "kob7x003.mdb")
        Answer(2)
        Assert.That(AaxRecordLoader.ProcessData("aas", 3, Nothing, 0, ""), [Is].False)
        Assert.That(AaxRecordLoader.ProcessData("grj", 0, Nothing, 0, ""), [Is].False)
        ' The failed read must not create an empty database in place of the missing one.
        Assert.That(File.Exists(qFol & "kob7x003.mdb"), [Is].False)
    End Sub

    '--- 新規 --------------------------------------------------------------------------------------

    <Test>
    Public Sub NewRecordsBlankAndFromTheTemplate()
        AddCustomer(1, "1000000000000005", "山田")
        ' Gives the template record a type text and a checked box, so a record made from the
        ' template can be told apart.
        Sql("kob7xtpl.mdb", "UPDATE TblAax SET [qStr03]='個人', [bChk01]=True")
        Assert.That(AaxRecordLoader.bZzf_New("aax"), [Is].True)
        ' A blank new record gets the id one above the only existing id, 1000000000000005 becoming
        ' 1000000000000006.
        Assert.That(AppConfig.IdzNewCopy, [Is].EqualTo("1000000000000006"))
        Assert.That(AaxRecordLoader.bZzf_New("tpl"), [Is].True)
        ' IdzNewCopy now holds the template copy's id; SQLite stores True as 1, so the
        ' concatenation reads "個人1".
        Assert.That(Sql("kob7x001.mdb", "SELECT [qStr03] || [bChk01] FROM TblAax WHERE [qIdz]='" & AppConfig.IdzNewCopy & "'"), [Is].EqualTo("個人1"))
        ' The existing record plus the blank record and the template copy make 3 rows.
        Assert.That(Sql("kob7x001.mdb", "SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(3))
    End Sub

    '--- 検索パターン --------------------------------------------------------------------------------

    <Test>
    Public Sub SearchPatternSavesAndLoads()
        ' The path of the file that holds search pattern 1, deleted in Finally.
        Dim qPtn As String = FormUtil.q_AppPth(True) & FormUtil.q_FilNmePtn(1)
        Try
            ' "shr" saves pattern 1 from tab-separated text; "shc" loads it back into qClp by
            ' reference.
            Assert.That(AaxRecordLoader.ProcessData("shr", 1, Nothing, 0, "名前" & vbTab & "山田"), [Is].True)
            Dim qClp As String = ""
            Assert.That(AaxRecordLoader.ProcessData("shc", 1, Nothing, 0, qClp), [Is].True)
            Assert.That(qClp, [Is].EqualTo("名前" & vbTab & "山田"))
        Finally
            File.Delete(qPtn)
        End Try
    End Sub

    '--- 項目の並べ替え（作業フォルダ）------------------------------------------------------------------

    <Test>
    Public Sub MastersFollowTheNewFieldOrder()
        ' The reorder works on a copy in the work folder, and the assertions read that copy.
        File.Copy(qFol & "kob7x000.mdb", qFol & "tmp/kob7x000.mdb")
        ' Index 0 is unused; entries 1 to 36 map each field to itself, except that fields 1 and 2
        ' are swapped.
        Dim nDatA(36) As Integer
        For n = 1 To 36 : nDatA(n) = n : Next
        nDatA(1) = 2 : nDatA(2) = 1
        AaxRecordLoader.MasterData.Kind = 1002 : AaxRecordLoader.MasterData.nRowS = 1 : AaxRecordLoader.MasterData.Clipboard = "二"
        AaxRecordLoader.SaveFile("mas", Nothing, True)
        Assert.That(AaxRecordLoader.ProcessData("mvm", 0, nDatA, 0, ""), [Is].True)
        ' Kind 1002's row now sits under kind 1001 and kind 1002 has no non-empty rows, so in this
        ' test the master lists move with the swap of fields 1 and 2.
        Assert.That(Sql("tmp/kob7x000.mdb", "SELECT [qClp] FROM TblMas WHERE [nKnd]=1001"), [Is].EqualTo("二"))
        Assert.That(Sql("tmp/kob7x000.mdb", "SELECT COUNT(*) FROM TblMas WHERE [nKnd]=1002 AND [qClp]<>''"), [Is].EqualTo(0))
    End Sub

    '--- 一覧・顧客票の仕事（メイン画面を プログラムと同じく開き、その表で）-------------------------------

    Private Sub OpenWindow()
        StartFree()
        ActionHelpers.o1Max.nAasRowS = 100
        ShowMainWindow()
    End Sub

    ''' <summary>
    ''' The main window's list sheet, valid only after OpenWindow.
    ''' </summary>
    Private ReadOnly Property Aas As FarPoint.Win.Spread.FpSpread
        Get
            Return AppForms.o1FrmAas1.XssAas1
        End Get
    End Property

    ' Runs act under a culture whose decimal mark is a comma.
    Private Shared Sub InCommaCulture(act As Action)
        Dim oCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            act()
        Finally
            ' The old culture is restored even if act throws, so later tests parse numbers as
            ' before.
            Threading.Thread.CurrentThread.CurrentCulture = oCul
        End Try
    End Sub

    <Test>
    Public Sub ListRecordAndChangedRowsLoadAndSave()
        AddCustomer(1, "1000000000000001", "青木", "03-1111") : AddCustomer(1, "1000000000000002", "馬場")
        OpenWindow()
        Assert.That(AaxRecordLoader.LoadFile("aas"), [Is].True)
        Assert.That(SpreadReader.qXss_GetTxt(Aas, 9, 2), [Is].EqualTo("馬場"))
        ' Selecting the second row makes the "aax" load read that customer into the record sheet.
        SpreadReader.aXss_SelFoc(Aas, 2, 2)
        Assert.That(AaxRecordLoader.LoadFile("aax"), [Is].True)
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, 2, 8), [Is].EqualTo("馬場"))
        SpreadReader.aXss_SetTxt(AppForms.o1FrmAab1.XssAab1, 2, 8, "馬場'2")
        Assert.That(AaxRecordLoader.SaveFile("aax", AaxRecordLoader.Header), [Is].True)
        ' The apostrophe is checked directly in the database, not only in the sheet.
        Assert.That(Sql("kob7x001.mdb", "SELECT [qStr08] FROM TblAax WHERE [qIdz]='1000000000000002'"), [Is].EqualTo("馬場'2"))
        SpreadReader.aXss_SetTxt(Aas, 9, 1, "青木2")
        ' SetValue is zero-based, so row 0 is the first customer, the same one edited through the
        ' one-based helper just above.
        Aas.ActiveSheet.SetValue(0, 85, True)
        ' An amount and a check left empty, an amount with a fraction under a comma decimal mark.
        Aas.ActiveSheet.SetValue(0, 49, Nothing) : Aas.ActiveSheet.SetValue(0, 50, 1.5) : Aas.ActiveSheet.SetValue(0, 61, Nothing)
        Answer(2)
        InCommaCulture(Sub() Assert.That(AaxRecordLoader.SaveFile("chg", AaxRecordLoader.Header, False, Aas), [Is].True))
        ' The name change saves, the phone 03-1111 is untouched, the empty amount is stored as
        ' 0.0, and 1.5 is stored as a number even though the culture writes a comma.
        Assert.That(Sql("kob7x001.mdb", "SELECT [qStr08] || [qStr12] || '/' || [dNum01] || '/' || [dNum02] FROM TblAax WHERE [qIdz]='1000000000000001'"), [Is].EqualTo("青木203-1111/0.0/1.5"))
    End Sub

    <Test>
    Public Sub ListFollowsTheConditionSearchWhere()
        AddCustomer(1, "1000000000000001", "5%引き") : AddCustomer(1, "1000000000000002", "50円") : AddCustomer(1, "1000000000000003", "5%増し")
        ' Dates are stored as yyyymmdd integers; the third customer keeps its default date.
        Sql("kob7x001.mdb", "UPDATE TblAax SET [nDte01]=19800315 WHERE [qIdz]<>'1000000000000003'")
        OpenWindow()
        ' q_SqlWld makes "5%" match literally, so "50円" is excluded. The date test isolates the
        ' month: 19800315 MOD 10000 is 315, and 315 / 100 is 3.15, which lies between 3 and 3.99;
        ' the third customer's date fails this test.
        ActionHelpers.SearchData.Sql = " WHERE [qStr08] LIKE'%" & FormUtil.q_SqlWld("5%") & "%' AND (([nDte01] MOD 10000) / 100) BETWEEN 3 AND 3.99"
        Try
            Assert.That(AaxRecordLoader.LoadFile("aas"), [Is].True)
            Assert.That(Aas.ActiveSheet.RowCount, [Is].EqualTo(1))
            Assert.That(SpreadReader.qXss_GetTxt(Aas, 9, 1), [Is].EqualTo("5%引き"))
        Finally
            ' The search condition is cleared in Finally so it does not filter later tests.
            ActionHelpers.ResetSearchState()
        End Try
    End Sub

    <Test>
    Public Sub RecordsCopyMoveAndDeleteWithinAndAcrossGroups()
        AddCustomer(1, "1000000000000001", "青木") : AddCustomer(1, "1000000000000002", "馬場")
        AddCustomer(2, "1000000000000009", "千葉")
        ' The expected strings show the change reaches group 1's names but not 千葉 in group 2; the
        ' apostrophes test quoting during copy and move.
        Sql("UPDATE TblAax SET [qStr08]=[qStr08] || '''s'")
        OpenWindow()
        Answer(2)
        ' Arguments: operation, source group, target group, record count, then ids and list rows,
        ' each with an unused slot 0.
        Assert.That(AaxRecordLoader.ProcessFile("cpy", 1, 1, 1, {"", "1000000000000001"}, {0, 1}), [Is].True)
        Assert.That(Aas.ActiveSheet.RowCount, [Is].EqualTo(3))
        Assert.That(Sql("kob7x001.mdb", "SELECT COUNT(*) FROM TblAax WHERE [qStr08]='青木''s'"), [Is].EqualTo(2))
        Assert.That(AaxRecordLoader.ProcessFile("mve", 1, 2, 1, {"", "1000000000000002"}, {0, 2}), [Is].True)
        ' The moved record gets a new id in group 2 rather than keeping its old one.
        Assert.That(Sql("kob7x002.mdb", "SELECT group_concat([qIdz] || [qStr08]) FROM TblAax"), [Is].EqualTo("1000000000000009千葉,1000000000000011馬場's"))
        Assert.That(Sql("kob7x001.mdb", "SELECT COUNT(*) FROM TblAax WHERE [qStr08]='馬場''s'"), [Is].EqualTo(0))
        ' A move whose second record is gone (another PC deleted it) moves neither.
        Assert.That(AaxRecordLoader.ProcessFile("mve", 1, 2, 2, {"", "1000000000000001", "1000000000000099"}, {0, 1, 2}), [Is].False)
        Assert.That(Sql("kob7x001.mdb", "SELECT COUNT(*) FROM TblAax WHERE [qIdz]='1000000000000001'"), [Is].EqualTo(1))
        Assert.That(Sql("kob7x002.mdb", "SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(2))
        ' A delete removes the record both from the database and from the list.
        Assert.That(AaxRecordLoader.ProcessFile("del", 1, 1, 1, {"", "1000000000000001"}, {0, 1}), [Is].True)
        Assert.That(Sql("kob7x001.mdb", "SELECT COUNT(*) FROM TblAax"), [Is].EqualTo(1))
        Assert.That(Aas.ActiveSheet.RowCount, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub ImportStopsAtTheGroupRowLimitAndPhonesBecomeDigits()
        AddCustomer(1, "1000000000000001", "青木", "03-1111")
        OpenWindow()
        ' With a two-row limit and one customer already present, only the first imported row fits,
        ' and "千葉" is dropped.
        ActionHelpers.o1Max.nAasRowS = 2
        ' The first row reaches past the date columns into the amounts, which stay empty.
        Dim qClp As String = String.Join(vbTab, Enumerable.Range(1, 51).Select(Function(n) If(n = 8, "馬場", If(n = 12, "０６－２２２２", "")))) & vbCrLf & "千葉" & vbCrLf
        Assert.That(AaxRecordLoader.ProcessData("imp", 0, Nothing, 0, qClp), [Is].True)
        Assert.That(Sql("kob7x001.mdb", "SELECT group_concat([qIdz] || [qStr08]) FROM TblAax"), [Is].EqualTo("1000000000000001青木,1000000000000003馬場"))
        ' "tln" on field 12 keeps only the digits, from half-width and from full-width input
        ' alike.
        Assert.That(AaxRecordLoader.ProcessData("tln", 12, Nothing, 0, ""), [Is].True)
        Assert.That(Sql("kob7x001.mdb", "SELECT group_concat([qStr12]) FROM TblAax"), [Is].EqualTo("031111,062222"))
    End Sub

    <Test>
    Public Sub ADuplicateValueBlocksTheSave()
        AddCustomer(1, "1000000000000001", "青木") : AddCustomer(1, "1000000000000002", "馬場")
        OpenWindow()
        ' Turns the duplicate check on for field 8, the name; the second customer is selected and
        ' loaded into the record sheet.
        ActionHelpers.Features.bNot = True : AaxRecordLoader.Header.nHedNot = 8
        SpreadReader.aXss_SelFoc(Aas, 2, 2) : AaxRecordLoader.LoadFile("aax")
        ' "馬場" is unique, so the first check passes; after the name is changed to "青木" the check
        ' fails.
        Assert.That(AaxRecordLoader.bZzf_Not(), [Is].True)
        SpreadReader.aXss_SetTxt(AppForms.o1FrmAab1.XssAab1, 2, 8, "青木")
        Answer(1)
        Assert.That(AaxRecordLoader.bZzf_Not(), [Is].False)
        ' Exactly one message is recorded, and it names the duplicate value.
        Assert.That(qMsgL.Single(), Does.Contain("重複データ： 青木"))
    End Sub

    <Test>
    Public Sub TemplateSavedFromTheSheetMakesNewRecords()
        AddCustomer(1, "1000000000000001", "青木")
        OpenWindow()
        SpreadReader.aXss_SelFoc(Aas, 2, 1) : AaxRecordLoader.LoadFile("aax")
        SpreadReader.aXss_SetTxt(AppForms.o1FrmAab1.XssAab1, 2, 3, "法人")
        ' Zero-based cell on the record sheet that ends up as dNum01, per the expected string
        ' below.
        AppForms.o1FrmAab1.XssAab1.ActiveSheet.SetValue(12, 9, 1.5)
        Answer(2)
        InCommaCulture(Sub() Assert.That(AaxRecordLoader.SaveFile("tpl", AaxRecordLoader.Header), [Is].True))
        ' The template is saved under id 1000000000000000 with the record's type text, its name
        ' and 1.5 stored with a dot.
        Assert.That(Sql("kob7xtpl.mdb", "SELECT [qIdz] || [qStr03] || [qStr08] || [dNum01] FROM TblAax"), [Is].EqualTo("1000000000000000法人青木1.5"))
        Assert.That(AaxRecordLoader.bZzf_New("tpl"), [Is].True)
        Assert.That(Sql("kob7x001.mdb", "SELECT [qStr03] FROM TblAax WHERE [qIdz]='" & AppConfig.IdzNewCopy & "'"), [Is].EqualTo("法人"))
    End Sub

    <Test>
    Public Sub FieldsReorderInRecordsAndHeader()
        AddCustomer(1, "1000000000000001", "青木", "03-1111")
        Sql("UPDATE TblAax SET [dNum01]=1.5")
        OpenWindow()
        Answer(1)
        ' All five databases are copied into the work folder, and the reorder assertions read the
        ' copies.
        For Each f In {"kob7x000.mdb", "kob7xtpl.mdb", "kob7x001.mdb", "kob7x002.mdb", "kob7x003.mdb"}
            File.Copy(qFol & f, qFol & "tmp/" & f)
        Next
        Dim nDatA(72) As Integer
        ' Entries 1 to 36 map to themselves; 37 to 48, 49 to 60 and 61 to 72 each map back to 1 to
        ' 12. For example, n = 49 gives 49 - 48 = 1.
        For n = 1 To 72 : nDatA(n) = If(n <= 36, n, If(n <= 48, n - 36, If(n <= 60, n - 48, n - 60))) : Next
        ' Swaps text fields 8 and 12 and the first two entries of the 49 to 60 block, which the
        ' assertion shows are dNum01 and dNum02.
        nDatA(8) = 12 : nDatA(12) = 8 : nDatA(49) = 2 : nDatA(50) = 1
        InCommaCulture(Sub() Assert.That(AaxRecordLoader.ProcessData("mvh", 0, nDatA, 0, ""), [Is].True))
        ' The name and phone trade places, and the 1.5 moves from dNum01 to dNum02.
        Assert.That(Sql("tmp/kob7x001.mdb", "SELECT [qStr08] || '/' || [qStr12] || '/' || [dNum02] FROM TblAax"), [Is].EqualTo("03-1111/青木/1.5"))
        Assert.That(AaxRecordLoader.ProcessData("mvi", 0, nDatA, 0, ""), [Is].True)
        ' After "mvi", the eighth header name (index 7) reads "電話番号", so the header names follow
        ' the fields.
        Assert.That(CStr(Sql("tmp/kob7x000.mdb", "SELECT [qClpStrNme] FROM TblHed")).Split({vbCrLf}, StringSplitOptions.None)(7), [Is].EqualTo("電話番号"))
    End Sub

    <Test>
    Public Sub PostalCodeAndAddressConvertBothWays()
        Dim qZip As String = FormUtil.q_AppPth(True) & "zip39.mde"
        ' The dictionary is copied into the application path and removed in Finally.
        File.Copy(qTpl & "../zip39.mde", qZip, True)
        Try
            AddCustomer(1, "1000000000000001", "青木")
            OpenWindow()
            ' Field 4 is set as the postal code field and field 5 as the address field.
            AaxRecordLoader.Header.HeaderZipCode1 = 4 : AaxRecordLoader.Header.HeaderAddressZip1 = 5
            SpreadReader.aXss_SelFoc(Aas, 2, 1) : AaxRecordLoader.LoadFile("aax")
            Dim oAab As FarPoint.Win.Spread.FpSpread = AppForms.o1FrmAab1.XssAab1
            SpreadReader.aXss_SetTxt(oAab, 2, 4, "１００－０００５")
            Answer(1)
            ' Mode 1 turns the full-width postal code into an address; mode 2 turns an address
            ' with a block number back into a postal code.
            ActionHelpers.aZzc_ZipAdr(1, 1)
            Assert.That(SpreadReader.qXss_GetTxt(oAab, 2, 5), [Is].EqualTo("東京都千代田区丸の内"))
            SpreadReader.aXss_SetTxt(oAab, 2, 5, "大阪府大阪市北区梅田1-1")
            ActionHelpers.aZzc_ZipAdr(1, 2)
            Assert.That(SpreadReader.qXss_GetTxt(oAab, 2, 4), [Is].EqualTo("530-0001"))
        Finally
            File.Delete(qZip)
        End Try
    End Sub

    <Test>
    Public Sub GroupFileSavesAndLoads()
        ' An empty string means success; the load fills o0GrpA with the template's group names.
        Assert.That(ActionHelpers.SaveOrLoadGroup("lod", 0, 0), [Is].EqualTo(""))
        Assert.That(FormUtil.o0GrpA(3).qGrp, [Is].EqualTo("＜グループ3＞"))
        Assert.That(ActionHelpers.SaveOrLoadGroup("sve", 2, 5), [Is].EqualTo(""))
        ' Clearing the array proves that the value 5 read back came from the saved file.
        ReDim FormUtil.o0GrpA(1000)
        ActionHelpers.SaveOrLoadGroup("lod", 0, 0)
        Assert.That(FormUtil.o0GrpA(2).nFilS, [Is].EqualTo(5))
    End Sub

    '--- コンバージョン（旧データは data-layer の旧スキーマで作る）----------------------------------------

    Private Function OldFolder(ParamArray qSqlA As String()) As String
        ' Arguments come in pairs of file name and SQL; opening the connection creates the SQLite
        ' file if it is missing. The folder is returned with its trailing slash.
        Dim qOld As String = qFol & "old/"
        Directory.CreateDirectory(qOld)
        For n = 0 To qSqlA.Length - 1 Step 2
            Using cn As New SqliteConnection("Data Source=" & qOld & qSqlA(n))
                cn.Open()
                Using cm As New SqliteCommand(qSqlA(n + 1), cn) : cm.ExecuteNonQuery() : End Using
            End Using
        Next
        Return qOld
    End Function

    Private Sub Convert(nVer As Integer, qOld As String)
        AaxRecordLoader.LoadFile("hed")
        Answer(1)
        DatabaseConverter.RunConversion(New Form, New ToolStrip, New ToolStripStatusLabel, nVer, qOld, True)
    End Sub

    <Test>
    Public Sub Version5LedgerIsConverted()
        ' Builds the version 5 TblAax schema: fixed columns, then qStr01 to qStr36, then 12
        ' triples of nDte, dNum and bChk; ToString("00") pads 1 to "01".
        Dim qAax As String = "CREATE TABLE TblAax (qIdz TEXT, qClpStr MEMO, qClpNum MEMO, qClpChk MEMO, nXpdRowS INT, qClpXpdStr MEMO, qClpXpdDte MEMO, qClpXpdNum MEMO, qClpXpdChk MEMO," &
            " nAahRowS INT, nAahChkS INT, nAahDteLast INT, dAahNum2 DOUBLE, qClpAahChk MEMO, qClpAahDte MEMO, qClpAahStr1 MEMO, qClpAahStr2 MEMO, qClpAahStr3 MEMO, qClpAahStr4 MEMO," &
            " qClpAahNum1 MEMO, qClpAahNum2 MEMO, qAahX TEXT, qClpOboNor MEMO, qClpOboCld MEMO, nUpdDte INT, nUpdTme INT"
        For n = 1 To 36 : qAax &= ", qStr" & n.ToString("00") & " TEXT DEFAULT ''" : Next
        For n = 1 To 12 : qAax &= ", nDte" & n.ToString("00") & " INT DEFAULT 0, dNum" & n.ToString("00") & " DOUBLE DEFAULT 0, bChk" & n.ToString("00") & " YESNO DEFAULT 0" : Next
        ' char(13,10) puts a CRLF between the two group names, and 'O''Neil' tests an escaped
        ' quote.
        Dim qOld As String = OldFolder(
            "kob5x000.mdb", "CREATE TABLE TblIni (qIdz TEXT, qClpGrpNme MEMO); INSERT INTO TblIni VALUES ('1000000000000000', '得意先' || char(13,10) || '仕入先');" &
            "CREATE TABLE TblHed (qIdz TEXT, nCla INT, qClpAas1 MEMO, qClpHed1 MEMO, qClpIme MEMO, qClpAas2 MEMO, qClpHed2 MEMO, qClpNumKta MEMO, qClpNumCma MEMO, qClpAahDsp MEMO, qClpAahHed MEMO, qClpAahIme MEMO, qClpAahKta MEMO, qClpAahCma MEMO);" &
            "INSERT INTO TblHed VALUES ('1000000000000000', 1, 'True', '旧名前', 'True', 'True', '旧日付', '0', 'True', 'True', 'チェック', 'True', '0', 'True');",
            "kob5x001.mdb", qAax & ");" &
            "INSERT INTO TblAax (qIdz, qStr08, qClpStr, qClpNum, qClpChk, nXpdRowS, qClpXpdStr, qClpXpdDte, qClpXpdNum, qClpXpdChk, nAahRowS, nAahChkS, nAahDteLast, dAahNum2, qClpAahChk, qClpAahDte, qClpAahStr1, qClpAahStr2, qClpAahStr3, qClpAahStr4, qClpAahNum1, qClpAahNum2, qAahX, qClpOboNor, qClpOboCld, nUpdDte, nUpdTme, nDte01, dNum01, bChk01)" &
            " VALUES ('1000000000000001', 'O''Neil', '', '', '', 0, '', '', '', '', 0, 0, 0, 1500, '', '', '', '', '', '', '', '', '', '覚書', '', 20200101, 120000, 19800315, 12.5, True)")
        Convert(5, qOld)
        ' The old qClpOboNor becomes qClpObo1, dAahNum2 becomes dAahSum (1500 reads as 1500.0),
        ' and True reads as 1.
        Assert.That(Sql("kob7x001.mdb", "SELECT [qStr08] || '/' || [qClpObo1] || '/' || [nDte01] || '/' || [dNum01] || '/' || [bChk01] || '/' || [dAahSum] FROM TblAax"), [Is].EqualTo("O'Neil/覚書/19800315/12.5/1/1500.0"))
        Assert.That(Sql("kob7x000.mdb", "SELECT [qClpStrNme] FROM TblHed"), [Is].EqualTo("旧名前"))
        Dim qGrp As String() = File.ReadAllLines(qFol & "kob7x.grp", Text.Encoding.GetEncoding("shift_jis"))
        Assert.That(qGrp(0), [Is].EqualTo("0" & vbTab & vbTab & "得意先" & vbTab & "1" & vbTab))
    End Sub

    <Test>
    Public Sub Version6LedgerIsConverted()
        Dim qOld As String = qFol & "old/"
        Directory.CreateDirectory(qOld)
        ' Version 6 data is made from the current template: settings and group 1 are copied under
        ' old names, with group 1 as old group 2.
        File.Copy(qFol & "kob7x000.mdb", qOld & "kob6x000.mdb")
        File.Copy(qFol & "kob7x001.mdb", qOld & "kob6x002.mdb")
        File.WriteAllText(qOld & "kob6x.grp", "0" & vbTab & vbTab & "旧" & vbTab & "0" & vbTab & vbCrLf, Text.Encoding.GetEncoding("shift_jis"))
        ' Old-only columns are added, along with two kind 1003 master rows that differ only in
        ' nCla.
        OldFolder("kob6x000.mdb", "ALTER TABLE TblHed ADD nCla INT DEFAULT 1; ALTER TABLE TblMas ADD nCla INT; UPDATE TblHed SET qUpd='旧更新日';" &
                  "INSERT INTO TblMas (nKnd, nCla, nRowS, qClp) VALUES (1003, 1, 1, '1' || char(9) || '東京'), (1003, 2, 1, '1' || char(9) || '大阪')",
                  "kob6x002.mdb", "INSERT INTO TblAax (qIdz, qStr08, qClpObo1, dAahSum) VALUES ('1000000000000007', 'O''Neil', '覚書', 3), ('1000000000000008', '伊藤', '', 0)")
        ' Group 2 already holds a customer, so converted records must be added alongside it.
        AddCustomer(2, "1000000000000001", "既存")
        Convert(6, qOld)
        ' The existing row stays, and the converted rows follow with new ids in their original
        ' order.
        Assert.That(Sql("kob7x002.mdb", "SELECT group_concat([qIdz] || [qStr08] || [qClpObo1], ',') FROM TblAax"), [Is].EqualTo("1000000000000001既存,1000000000000003O'Neil覚書,1000000000000004伊藤"))
        Assert.That(Sql("kob7x000.mdb", "SELECT [qUpd] FROM TblHed"), [Is].EqualTo("旧更新日"))
        ' Both nCla variants of kind 1003 end up in the converted master.
        Assert.That(Sql("kob7x000.mdb", "SELECT [qClp] FROM TblMas WHERE [nKnd]=1003"), Does.Contain("東京").And.Contain("大阪"))
        Assert.That(File.ReadAllText(qFol & "kob7x.grp", Text.Encoding.GetEncoding("shift_jis")), Does.StartWith("0" & vbTab & vbTab & "旧"))
    End Sub

End Class
