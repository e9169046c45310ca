Imports System.Reflection
Imports System.Windows.Forms

' The initial menu's data jobs (backup, restore, conversion, data fill, optimisation), each started
' by its button's handler on MainMenuForm with the dialogs answered by a timer while they are open.
<TestFixture>
Public Class MenuDataTests
    Inherits TestBase

    ''' <summary>
    ''' The temporary root, its datf data folder, and the working directory that teardown restores.
    ''' </summary>
    Private qRoot, qDat, qCwd As String
    ''' <summary>
    ''' Answers not yet used, one taken for each visible form the timer looks at.
    ''' </summary>
    Private oAnsQ As Queue(Of String)
    ''' <summary>
    ''' The single timer answering dialogs. Each Answer call replaces it and teardown disposes it.
    ''' </summary>
    Private oTmr As Timer

    <SetUp>
    Public Sub MakeDataFolder()
        ' The working directory is saved first because setup changes it and teardown puts it back.
        qCwd = Environment.CurrentDirectory
        ' The group table gets slots 0 to 1000.
        ReDim FormUtil.o0GrpA(1000)
        ' A folder with a new GUID per test, so runs never share files. The trailing "/" lets
        ' later paths be joined by concatenation.
        qRoot = Path.Combine(Path.GetTempPath(), "kob7m-" & Guid.NewGuid().ToString("N")) & "/"
        qDat = qRoot & "datf/"
        Directory.CreateDirectory(qDat)
        ' Copies the four template files the data folder needs; File.Copy throws if any is
        ' missing.
        For Each q In {"kob7x.grp", "kob7xtpl.mdb", "kob7x000.mdb", "kob7x001.mdb"}
            File.Copy(qTpl & q, qDat & q)
        Next
        With FormUtil.o0App
            ' Free edition, group 1, with the data and tmp paths pointing into this test's root.
            .nKndPay = 0 : .nKndEdi = 0 : .qFolDatF = qDat : .qFolTmp = qRoot & "tmp\" : .qFolTpl = qTpl : .nGrpNow = 1 : .qPay = ""
        End With
        ActionHelpers.o1Max.GroupLimit = 1
        ActionHelpers.o1Max.nAasRowS = 10
        Environment.CurrentDirectory = qRoot      ' C:\ProgramWxTmp\ of the conversion lands here
    End Sub

    <TearDown>
    Public Sub DropDataFolder()
        ' Disposing the timer stops it answering after the test. The working directory is restored
        ' before the delete because the folder being deleted is the current one.
        If oTmr IsNot Nothing Then oTmr.Dispose()
        Environment.CurrentDirectory = qCwd
        Directory.Delete(qRoot, True)
    End Sub

    ' Queues the answers to the dialogs the job opens, in order: "1"/"2" press a message's first or
    ' second button, a path is chosen in the folder dialog, "cancel" cancels it. Messages are kept
    ' in qMsgL.
    Private Shadows Sub Answer(ParamArray qAnsA() As String)
        ' Clearing qMsgL leaves only this job's messages in it. A new 100 ms timer replaces any
        ' older one.
        oAnsQ = New Queue(Of String)(qAnsA) : qMsgL.Clear()
        If oTmr IsNot Nothing Then oTmr.Dispose()
        oTmr = New Timer With {.Interval = 100}
        AddHandler oTmr.Tick, AddressOf AnswerOpenDialog
        oTmr.Start()
    End Sub

    Private Sub AnswerOpenDialog(sender As Object, e As EventArgs)
        ' Answers at most one dialog per tick; once the queue is empty, the answer is "cancel".
        For Each oFrm In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
            Dim q As String = If(oAnsQ.Count > 0, oAnsQ.Dequeue(), "cancel")
            If TypeOf oFrm Is MessageForm Then
                Dim oMsg = DirectCast(oFrm, MessageForm)
                qMsgL.Add(oMsg.LblMsg1.Text)
                ' Any answer other than "1", "cancel" included, presses the second button.
                If q = "1" Then oMsg.BtnAns1.PerformClick() Else oMsg.BtnAns2.PerformClick()
                Exit Sub
            ElseIf oFrm.Text = "Browse For Folder" Then   ' Mono's FolderBrowserDialog
                Dim oDia = FolderDialogOf(oFrm)
                If q <> "cancel" Then oDia.SelectedPath = q
                ' The OK or Cancel button is found by its caption; First throws if it is absent.
                oFrm.Controls.OfType(Of Button)().First(Function(b) b.Text = If(q = "cancel", "Cancel", "OK")).PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks from the form's own type up through its base types and returns the first instance
    ''' field, public or not, holding a FolderBrowserDialog. Returns Nothing if there is none.
    ''' </summary>
    Private Shared Function FolderDialogOf(oFrm As Form) As FolderBrowserDialog
        Dim t As Type = oFrm.GetType()
        Do While t IsNot Nothing
            For Each f In t.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
                If TypeOf f.GetValue(oFrm) Is FolderBrowserDialog Then Return DirectCast(f.GetValue(oFrm), FolderBrowserDialog)
            Next
            t = t.BaseType
        Loop
        Return Nothing
    End Function

    ' Presses a menu button (its Click handler) on a new initial menu.
    Private Shared Sub Click(qBtn As String)
        ' Each click gets a new menu, disposed afterwards. The handler is reached by name through
        ' RunPrivate, with a Nothing sender.
        Using oMnu As New MainMenuForm
            RunPrivate(oMnu, qBtn & "_Click", Nothing, EventArgs.Empty)
        End Using
    End Sub

    Private Function Customers(qPth As String) As Long
        Return CLng(TestData.Sql(qPth, "SELECT COUNT(*) FROM TblAax"))
    End Function

    Private Shadows Sub Sql(qPth As String, ParamArray qSqlA() As String)
        For Each q In qSqlA : TestData.Sql(qPth, q) : Next
    End Sub

    '--- バックアップ・リストア ----------------------------------------------------------------------

    <Test>
    Public Sub BackupThenRestoreUndoesAChange()
        Dim qBak As String = qRoot & "bak"
        Directory.CreateDirectory(qBak)
        ' Queue order: first button, then the backup folder in the folder dialog, then first
        ' button again.
        Answer("1", qBak, "1")
        Click("BtnBak1")
        ' The backup must make exactly one subfolder, or Single fails.
        Dim qSet As String = Directory.GetDirectories(qBak).Single()
        ' Each data file is zipped on its own, and ordinal sorting keeps the comparison stable.
        Assert.That(Directory.GetFiles(qSet).Select(Function(q) Path.GetFileName(q)).OrderBy(Function(q) q, StringComparer.Ordinal),
                    [Is].EqualTo({"kob7x.grp.zip", "kob7x000.mdb.zip", "kob7x001.mdb.zip", "kob7xtpl.mdb.zip"}))
        Assert.That(qMsgL.Last(), Does.StartWith("バックアップを完了いたしました。"))

        ' A row added after the backup. The restore must remove it, leaving 0 customers.
        Sql(qDat & "kob7x001.mdb", "INSERT INTO TblAax (qIdz, qStr08) VALUES ('1000000000000001', '変更')")
        Answer("1", qSet, "1")
        Click("BtnRes1")
        Assert.That(qMsgL.Last(), Does.StartWith("リストアを完了いたしました。"))
        Assert.That(Customers(qDat & "kob7x001.mdb"), [Is].EqualTo(0))

        ' A network share (\\host\share) as the target, which DriveInfo does not take.
        Answer("1", "\" & qBak.Replace("/", "\"), "1")
        Click("BtnBak1")
        Assert.That(qMsgL.Last(), Does.StartWith("バックアップを完了いたしました。"))
    End Sub

    <Test>
    Public Sub BackupAndRestoreStopWithoutAFolderOrItsFiles()
        Dim qEmp As String = qRoot & "empty"
        Directory.CreateDirectory(qEmp)
        ' Cancelling the folder dialog stops the backup after its first message, with nothing
        ' written to tmp.
        Answer("1", "cancel")
        Click("BtnBak1")
        Assert.That(qMsgL.Count, [Is].EqualTo(1))
        Assert.That(Directory.GetFiles(qRoot & "tmp"), [Is].Empty)

        ' Restoring from an empty folder ends with the missing-files message, and the data folder
        ' still holds its four files.
        Answer("1", qEmp, "2")
        Click("BtnRes1")
        Assert.That(qMsgL.Last(), Does.StartWith("バックアップ元に 必要なファイルがないようです。"))
        Assert.That(Directory.GetFiles(qDat).Length, [Is].EqualTo(4))
    End Sub

    ' The free space is a drive's: a small disk image, filled up, stands in for a full USB stick
    ' (Mono's DriveInfo knows block-device mounts only).
    <Test>
    Public Sub BackupRefusesATargetWithTooLittleSpace()
        Dim qUsb As String = qRoot & "usb"
        Directory.CreateDirectory(qUsb)
        ' Builds a 256 KiB ext2 image and loop-mounts it on usb. Assume skips the test when the
        ' shell exits non-zero.
        Assume.That(Run("sh", "-c ""dd if=/dev/zero of=" & qRoot & "usb.img bs=1k count=256 && mkfs.ext2 -q -F " & qRoot & "usb.img && mount -o loop " & qRoot & "usb.img " & qUsb & """"),
                    [Is].EqualTo(0), "mounting a disk image needs root")
        Try
            ' dd without a count writes until the disk is full; its exit code is not checked.
            Run("dd", "if=/dev/zero of=" & qUsb & "/full bs=1k")
            Answer("1", qUsb, "1")
            Click("BtnBak1")
            Assert.That(qMsgL.Last(), Does.StartWith("バックアップ先の空き容量が、不足しています。"))
            ' No backup folder may appear; lost+found comes from mkfs.
            Assert.That(Directory.GetDirectories(qUsb).Where(Function(q) Not q.EndsWith("lost+found")), [Is].Empty)
        Finally
            ' Unmounts even after a failure, so teardown's Directory.Delete can remove the folder.
            Run("umount", qUsb)
        End Try
    End Sub

    Private Shared Function Run(qExe As String, qArg As String) As Integer
        Try
            ' Runs without a shell and waits for the exit code. A start failure such as a missing
            ' program gives -1.
            Using p = Process.Start(New ProcessStartInfo(qExe, qArg) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
                p.WaitForExit()
                Return p.ExitCode
            End Using
        Catch ex As Exception
            Return -1
        End Try
    End Function

    '--- コンバージョン ------------------------------------------------------------------------------

    <Test>
    Public Sub ConversionFromAVersion6ZipSet()
        Dim qOld As String = qRoot & "kob6/"
        Directory.CreateDirectory(qOld)
        File.Copy(qTpl & "kob7x000.mdb", qOld & "kob6x000.mdb")
        ' Turns template copies into old-version files: kob6 names, an extra nCla column in two
        ' tables, two customers, and one group line.
        Sql(qOld & "kob6x000.mdb", "ALTER TABLE TblHed ADD nCla INT DEFAULT 1", "ALTER TABLE TblMas ADD nCla INT DEFAULT 1")
        File.Copy(qTpl & "kob7x001.mdb", qOld & "kob6x001.mdb")
        Sql(qOld & "kob6x001.mdb", "INSERT INTO TblAax (qIdz, qStr08) VALUES ('1000000000000005', '高橋'), ('1000000000000006', '伊藤')")
        File.WriteAllText(qOld & "kob6x.grp", "0" & vbTab & vbTab & "旧" & vbTab & "2" & vbTab & vbCrLf)
        For Each q In {"kob6x.grp", "kob6x000.mdb", "kob6x001.mdb"}
            ' Each file is zipped with a password under its name without extension, then the plain
            ' file is deleted so only the zip set remains.
            Assert.That(FormUtil.bXc1_ZipFilPak(1, {"", qOld & q}, qOld, "kob6pwd", Path.GetFileNameWithoutExtension(q), "", 0, ""), [Is].True)
            File.Delete(qOld & q)
        Next

        ' Five answers: first button, the old folder, then first button three times. qMsgL(2)
        ' holds the counts and qMsgL(3) the closing notice.
        Answer("1", qOld, "1", "1", "1")
        Click("ConvertButton")
        Assert.That(qMsgL(2), Does.Contain("成功数： 4").And.Contain("失敗数： 0"))
        Assert.That(qMsgL(3), Does.StartWith("コンバージョンを終了しました。"))
        Assert.That(Customers(qDat & "kob7x001.mdb"), [Is].EqualTo(2))
        Assert.That(File.ReadAllText(qDat & "kob7x.grp"), Does.StartWith("0" & vbTab & vbTab & "旧"))
    End Sub

    <Test>
    Public Sub ConversionRefusesAFolderWithoutOldFiles()
        ' The template folder holds no old-version files, so the conversion refuses it.
        Answer("1", qTpl, "2")
        Click("ConvertButton")
        Assert.That(qMsgL.Last(), Does.Contain("旧『顧客番』のファイルが存在しません。"))
    End Sub

    '--- データ補充（エバー）・データベース最適化 ------------------------------------------------------

    <Test>
    Public Sub DataFillCopiesOnlyMissingFiles()
        With FormUtil.o0App
            ' A paid edition with qFolDatE on the same folder. One file is deleted and another
            ' changed; the fill must bring back the missing one and leave the changed one alone.
            .nKndPay = 1 : .nKndEdi = 1 : .qFolDatE = qDat
        End With
        File.Delete(qDat & "kob7x001.mdb")
        Sql(qDat & "kob7x000.mdb", "UPDATE TblHed SET qUpd='残す'")
        Answer("1", "1")
        Click("BtnDatF")
        Assert.That(qMsgL.Last(), Does.StartWith("データ補充を完了しました。"))
        Assert.That(File.Exists(qDat & "kob7x001.mdb"), [Is].True)
        Assert.That(TestData.Sql(qDat & "kob7x000.mdb", "SELECT qUpd FROM TblHed"), [Is].EqualTo("残す"))
    End Sub

    <Test>
    Public Sub OptimisationShrinksTheDatabasesAndTheyStillOpen()
        Dim qFil As String = qDat & "kob7x001.mdb"
        ' Adds 2000 rows of 400 hex characters each, then deletes all but 1000000000000000 + 2000.
        ' The freed pages let optimisation cut the file below a tenth of its size.
        Sql(qFil, "WITH RECURSIVE c(n) AS (SELECT 1 UNION ALL SELECT n+1 FROM c WHERE n<2000) INSERT INTO TblAax (qIdz, qClpObo1) SELECT 1000000000000000+n, hex(randomblob(200)) FROM c",
            "DELETE FROM TblAax WHERE qIdz<>'1000000000002000'")
        Dim nLen As Long = New FileInfo(qFil).Length
        Answer("1", "1")
        Click("BtnPak1")
        Assert.That(qMsgL.Last(), Does.StartWith("データベース最適化を終了しました。"))
        Assert.That(New FileInfo(qFil).Length, [Is].LessThan(nLen \ 10))
        Dim oCon As Object = Nothing
        ' And (not AndAlso) runs both Open and Close, and the result is True only when both
        ' succeed.
        Assert.That(AccessDatabase.bMdb_Open(oCon, qFil, "", 0, "") And AccessDatabase.bMdb_Close(oCon, 0, ""), [Is].True)
        Assert.That(TestData.Sql(qFil, "SELECT qIdz FROM TblAax"), [Is].EqualTo("1000000000002000"))
    End Sub

End Class
