Imports System.Text

' Files, group file and password zips (FormUtil.Files.vb) through the code that uses them.
' Folders are joined with "\" as the program joins them.
<TestFixture>
Public Class FileHelperTests
    Inherits TestBase

    ''' <summary>
    ''' A temporary root made fresh for each test holds the datf data folder. TearDown deletes it
    ''' with everything under it.
    ''' </summary>
    Private qDir As String

    <SetUp>
    Public Sub SetUp()
        qDir = Path.Combine(Path.GetTempPath(), "kob7ft" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(qDir, "datf"))
        FormUtil.o0App.nKndPay = 0
        FormUtil.o0App.nKndEdi = 1
        FormUtil.o0App.qFolDatF = qDir & "\datf\"
        FormUtil.o0App.qFolTmp = qDir & "\tmp\"
        ActionHelpers.o1Max.GroupLimit = 3
        ' Entries 0 to 1000 are allocated so group numbers index o0GrpA directly.
        ReDim FormUtil.o0GrpA(1000)
    End Sub

    <TearDown>
    Public Sub TearDown()
        Directory.Delete(qDir, True)
    End Sub

    Private Function Dat(qFil As String) As String
        Return Path.Combine(qDir, "datf", qFil)
    End Function

    <Test>
    Public Sub GetMdbFileNamesCountsTheGroupFilesPresent()
        ' Files for groups 0, 1 and 3 exist beside the group file. Group 2 is missing, and
        ' GroupLimit is 3.
        For Each q In {"kob7x.grp", "kob7x000.mdb", "kob7x001.mdb", "kob7x003.mdb"}
            File.WriteAllText(Dat(q), q)
        Next
        Dim qMdbA(4) As String, qMdxA(4) As String
        ' Counting starts at group 1, so 000 is left out and the missing 002 is skipped. The count
        ' is 2, filled from index 1 with 001 and 003, and each .mdx name matches its .mdb.
        Assert.That(ActionHelpers.GetMdbFileNames(qMdbA, qMdxA), [Is].EqualTo(2))
        Assert.That({qMdbA(1), qMdbA(2), qMdxA(2)}, [Is].EqualTo({"kob7x001.mdb", "kob7x003.mdb", "kob7x003.mdx"}))
    End Sub

    <Test>
    Public Sub SaveThenLoadGroupKeepsTheGroupList()
        With FormUtil.o0GrpA(2) : .nCla = 3 : .qCla = "法人" : .qGrp = "得意先" : .nFilS = 5 : End With
        FormUtil.o0GrpA(999).qGrp = "最後"
        ' Saving group 2 with 17 as the last argument stores 17 as its nFilS, in place of the 5
        ' set above. The empty return string means no error.
        Assert.That(ActionHelpers.SaveOrLoadGroup("sve", 2, 17), [Is].EqualTo(""))
        ' The line format the converter also writes (nCla⇥qCla⇥qGrp⇥nFilS⇥), one line per group 1-999.
        Dim qRowA = File.ReadAllLines(Dat("kob7x.grp"))
        ' 999 lines are written, one per group 1-999, so index 1 is the line for group 2.
        Assert.That({qRowA.Length, qRowA(1)}, [Is].EqualTo({999, "3" & vbTab & "法人" & vbTab & "得意先" & vbTab & "17" & vbTab}))

        ' The array is re-created before loading, so every value checked below comes from the
        ' file.
        ReDim FormUtil.o0GrpA(1000)
        Assert.That(ActionHelpers.SaveOrLoadGroup("lod", 0, 0), [Is].EqualTo(""))
        With FormUtil.o0GrpA(2)
            Assert.That({.nCla, .nFilS}, [Is].EqualTo({3, 17}))
            Assert.That({.qCla, .qGrp, FormUtil.o0GrpA(999).qGrp}, [Is].EqualTo({"法人", "得意先", "最後"}))
        End With
    End Sub

    <Test>
    Public Sub GroupFileOfTheOldVersionLoadsInShiftJis()
        ' Version 6 conversion copies kob6x.grp unchanged to kob7x.grp (ConvertVersion6Groups).
        File.WriteAllBytes(Dat("kob7x.grp"), Encoding.GetEncoding("shift_jis").GetBytes("1" & vbTab & "個人" & vbTab & "会員" & vbTab & "8" & vbTab & vbCrLf))
        Assert.That(ActionHelpers.SaveOrLoadGroup("lod", 0, 0), [Is].EqualTo(""))
        Assert.That({FormUtil.o0GrpA(1).qCla, FormUtil.o0GrpA(1).qGrp}, [Is].EqualTo({"個人", "会員"}))
    End Sub

    <Test>
    Public Sub SavedSearchPatternLoadsBackAsSaved()
        Dim qFil = FormUtil.q_AppPth(True) & FormUtil.q_FilNmePtn(1), qClp = "1" & vbTab & "氏名" & vbCrLf & "2" & vbTab & "＝", qRet = ""
        Try
            ' "shr" saves the pattern, and the file must not show the plain text "氏名". "shc" then
            ' reads it back into qRet, which must equal what was saved.
            Assert.That(AaxRecordLoader.ProcessData("shr", 1, FormUtil.n0DmyA, 0, qClp), [Is].True)
            Assert.That(File.ReadAllText(qFil), [Does].Not.Contain("氏名"))
            Assert.That(AaxRecordLoader.ProcessData("shc", 1, FormUtil.n0DmyA, 0, qRet), [Is].True)
            Assert.That(qRet, [Is].EqualTo(qClp))
        Finally
            ' The pattern file sits under the app path, outside qDir, so it is deleted here.
            File.Delete(qFil)
        End Try
    End Sub

    <Test>
    Public Sub BackupZipsExpandBackAsRestoreExpandsThem()
        ' MainMenuForm.aFst_Bak / aFst_Res start with dialogs; their file steps are replayed here as written.
        ActionHelpers.o1Max.GroupLimit = 1
        ' With GroupLimit 1, GetFileName for n from -2 to 1 gives these four files: the group
        ' file, the template and groups 0 and 1.
        Dim qFilA = {"kob7x.grp", "kob7xtpl.mdb", "kob7x000.mdb", "kob7x001.mdb"}
        For Each q In qFilA
            File.WriteAllText(Dat(q), "元データ " & q)
        Next
        Dim nErr As Integer, qErr As String = "", oFrm As System.Windows.Forms.Form = Nothing, qZipPth(2) As String
        Dim qTmp = FormUtil.o0App.qFolTmp, qRefPth = qDir & "\usb\", qToFolNme = qRefPth & "20261215123456\"

        ' Backup
        FormUtil.a_FolDelMak(qTmp)
        Assert.That(ActionHelpers.bZzc_FolTmp1(oFrm, nErr, qErr), [Is].True)
        For n = -2 To 1
            Dim qFilNme = ActionHelpers.GetFileName("bas", n, 0)
            qZipPth(1) = qTmp & qFilNme
            ' Each file is zipped alone with the password "kob7pwd". The wildcard copy then takes
            ' every zip to the backup folder.
            Assert.That(FormUtil.bXc1_ZipFilPak(1, qZipPth, qTmp, "kob7pwd", qFilNme, "", nErr, qErr), [Is].True, qErr)
        Next
        Assert.That(FormUtil.b_FolMak(qToFolNme, 0, ""), [Is].True)
        Assert.That(FormUtil.b_FilCpyWil(True, qTmp, "kob7x*.*.zip", qToFolNme, nErr, qErr), [Is].True, qErr)
        FormUtil.a_FolDelMak(qTmp)
        ' The data files are overwritten so the restore has to bring the first contents back.
        For Each q In qFilA
            File.WriteAllText(Dat(q), "壊れた")
        Next

        ' Restore
        Dim nCnt As Integer, bExs As Boolean
        Assert.That(FormUtil.b_Dir2(qToFolNme & "kob7x*.*", nCnt, nErr, qErr) AndAlso nCnt = 4, [Is].True)
        qZipPth(1) = qToFolNme & "kob7x001.mdb.zip"
        ' Expanding with the wrong password fails and leaves an error text in qErr.
        Assert.That(FormUtil.bXc1_ZipFilExp(1, qZipPth, qTmp, "other", nErr, qErr), [Is].False)
        Assert.That(qErr, [Is].Not.Empty)
        For n = -2 To 1
            qZipPth(1) = qToFolNme & ActionHelpers.GetFileName("bas", n, 0) & ".zip"
            Assert.That(FormUtil.b_Dir1(qZipPth(1), bExs, 0, "") AndAlso bExs, [Is].True)
            Assert.That(FormUtil.bXc1_ZipFilExp(1, qZipPth, qTmp, "kob7pwd", nErr, qErr), [Is].True, qErr)
        Next
        ' bZzc_FolTmp2 brings the expanded files from the temp folder back, after which each file
        ' must read its original text.
        Assert.That(ActionHelpers.bZzc_FolTmp2(oFrm, nErr, qErr), [Is].True)
        For Each q In qFilA
            Assert.That(File.ReadAllText(Dat(q)), [Is].EqualTo("元データ " & q))
        Next
    End Sub

End Class
