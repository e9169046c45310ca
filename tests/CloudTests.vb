Imports System.Net
Imports System.Windows.Forms

' The cloud jobs against the stand-in servers that stubs/servers.sh starts (tests/run starts it).
<TestFixture>
Public Class CloudTests
    Inherits TestBase

    ''' <summary>
    ''' Customer folder name used by every test; Dat is that folder's URL under the FTP data root,
    ''' ending in a slash so file names can be appended straight on.
    ''' </summary>
    Const Nbx = "cloudtest"
    Const Dat = AppConfig.FtpEvrDataUrl & Nbx & "/"
    ''' <summary>
    ''' Per-test local folder path, ending in "/" so tests build file paths by plain concatenation.
    ''' </summary>
    Private qTmp As String

    <SetUp>
    Public Sub SetUp()
        nModMs = 150 : bModCls = True
        ' The GUID in "N" format adds 32 hex digits with no hyphens, so each test gets a new,
        ' empty folder and cannot see another test's leftovers.
        qTmp = Path.Combine(Path.GetTempPath(), "cloudtest" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(qTmp)
        With FormUtil.o0App
            ' o0App is shared, global state that the edition tests below change (nKndPay, nKndEdi,
            ' the data folders), so it is reset before every test; qNbx ties the cloud calls to
            ' the test folder.
            .nKndPay = 0 : .nKndEdi = 0 : .nSvrNbr = 0 : .nSvrS = 0 : .qNbx = Nbx : .qUsrMal = "" : .qFolDatF = qTmp
        End With
        SetUpCloud(qTmp)
        ' Any WebException, such as the folder already existing from an earlier test, is swallowed
        ' so setup goes on; other exception types still propagate.
        Try : Ftp(Dat, , WebRequestMethods.Ftp.MakeDirectory) : Catch ex As WebException : End Try
    End Sub

    <TearDown>
    Public Sub TearDown()
        ' The clear call removes every lock in the folder
        ' (ExclusiveClearRemovesEveryLockAndTheNoticeMailIsAccepted checks this), so a group a
        ' test left held does not show as held in the next test.
        CloudSync.bSky_UseCls(Nbx, "", 0, "")
        ' Recursive delete, which also removes files the tests downloaded or the program fetched
        ' into the folder.
        Directory.Delete(qTmp, True)
    End Sub

    ' FTP as the vendor uses it: get (default), put qPut, or another method (delete, make folder)
    Private Function Ftp(qUrl As String, Optional qPut As String = Nothing, Optional qMth As String = Nothing) As String
        Dim oCrd As New NetworkCredential(AppConfig.FtpLogin, AppConfig.FtpPassword)
        ' With qMth set, a bare FtpWebRequest runs that command and closes the response at once;
        ' no content is read, and a failed command surfaces as a WebException from GetResponse.
        If qMth IsNot Nothing Then
            Dim oReq = CType(WebRequest.Create(qUrl), FtpWebRequest)
            oReq.Credentials = oCrd : oReq.Method = qMth
            oReq.GetResponse().Close()
            Return ""
        End If
        Using oWeb As New WebClient With {.Credentials = oCrd}
            ' Without qPut the URL is downloaded as a string; a missing file throws WebException,
            ' which several tests use to prove a lock file was removed.
            If qPut Is Nothing Then Return oWeb.DownloadString(qUrl)
            ' The text is sent as Shift_JIS bytes, the same encoding the tests use to read
            ' kob7x.grp; uploading "" leaves an empty file on the server rather than deleting it.
            oWeb.UploadData(qUrl, Text.Encoding.GetEncoding("shift_jis").GetBytes(qPut))
        End Using
        Return ""
    End Function

    ' --- the start ---

    <Test>
    Public Sub MaintenanceCheckHidesTheLabelWhenTheNoticeIsEmpty()
        ' No notice is uploaded here, and the other maintenance test writes an empty notice back
        ' when it finishes, so a label that starts visible must end hidden.
        Using oLbl As New Label With {.Visible = True}, oTmr As New System.Windows.Forms.Timer
            ActionHelpers.CheckMaintenance(oLbl, oTmr)
            Assert.That(oLbl.Visible, [Is].False)
        End Using
    End Sub

    <Test>
    Public Sub MaintenanceCheckShowsTheLabelAndTheNoticeWhileANoticeIsServed()
        ' The notice is uploaded before the check, and Finally writes an empty notice back even if
        ' the assertion fails, leaving the state the hiding test expects.
        Ftp(AppConfig.FtpBaseUrl & "kob7mnt.dat", "定期メンテナンス中")
        Try
            Using oLbl As New Label With {.Visible = False}, oTmr As New System.Windows.Forms.Timer With {.Enabled = True}, oCls = Answer()
                ActionHelpers.CheckMaintenance(oLbl, oTmr)
                ' Both conditions must hold: the label is now shown, and the timer, which starts
                ' enabled, is still enabled after the check.
                Assert.That(oLbl.Visible And oTmr.Enabled, [Is].True)
            End Using
        Finally
            Ftp(AppConfig.FtpBaseUrl & "kob7mnt.dat", "")
        End Try
    End Sub

    <Test>
    Public Sub UpdateCheckFindsNoNewerVersionAndTheStartGoesOn()
        ' The current version passed in is the first 8 characters of z1AppVer; False means no
        ' newer version was found, so the start goes on.
        Assert.That(FormUtil.b_Upx2(AppConfig.UpdaterUrl, AppConfig.UpdaterFileName, Left(AppConfig.z1AppVer, 8), "", FormUtil.o0Upx2, True), [Is].False)
    End Sub

    <Test>
    Public Sub AccessLogUploadAppendsALineForThisPc()
        Assert.That(CloudSync.bSky_AcsUpl2(AppConfig.z1AppId, 0, ""), [Is].True)
        ' The log file name is the app id, an underscore and a year-month stamp from Now, so the
        ' test reads the current month's log.
        Dim qLog = Ftp(AppConfig.z1Ftpkob7EvrLog & AppConfig.z1AppId & "_" & Format(Now, "yyyyMM") & ".log")
        ' A line holds the customer folder name and this machine's name separated by a tab.
        Assert.That(qLog, Does.Contain(Nbx & vbTab & Environment.MachineName))
    End Sub

    <Test>
    Public Sub PostalDictionaryUpdateFetchesTheNamedDictionaryOnce()
        ' Both files sit in an upy folder beside kob7 on the server, reached by replacing the
        ' "kob7/" segment of the base URL; zip.upy holds the name of the dictionary file to fetch.
        Ftp(AppConfig.FtpBaseUrl.Replace("kob7/", "upy/zip45.mde"), "dictionary")
        Ftp(AppConfig.FtpBaseUrl.Replace("kob7/", "upy/zip.upy"), "zip45.mde")
        Try
            ' The first call fetches the named file into qTmp and returns 21; the second call,
            ' with the file already present, returns 0, which is what "once" means in the test
            ' name.
            Assert.That(FormUtil.n_ZipAdrUpd(AppConfig.z1UpyUrl, AppConfig.ZipUpdateFileName, qTmp, 0, ""), [Is].EqualTo(21))
            Assert.That(File.ReadAllText(qTmp & "zip45.mde"), [Is].EqualTo("dictionary"))
            Assert.That(FormUtil.n_ZipAdrUpd(AppConfig.z1UpyUrl, AppConfig.ZipUpdateFileName, qTmp, 0, ""), [Is].EqualTo(0))
        Finally
            ' The list file is emptied and the dictionary is deleted, so later runs start without
            ' a dictionary on offer.
            Ftp(AppConfig.FtpBaseUrl.Replace("kob7/", "upy/zip.upy"), "")
            Ftp(AppConfig.FtpBaseUrl.Replace("kob7/", "upy/zip45.mde"), , WebRequestMethods.Ftp.DeleteFile)
        End Try
    End Sub

    ' --- the menu ---

    <Test>
    Public Sub StartOfTheLedgerAcquiresAFreeGroup()
        ' TearDown clears all locks after each test, so group 1 is free here and acquiring it must
        ' succeed.
        Assert.That(ActionHelpers.TryAcquireGroup(1), [Is].True)
    End Sub

    <Test>
    Public Sub AGroupHeldByAnotherPcIsReportedWithThatPcsName()
        ' Plants a lock for group 1 owned by another PC: three tab-separated fields, which are the
        ' machine name, a second identifier and a time.
        Ftp(Dat & "kob7x001.use", "OTHER-PC" & vbTab & "66-77-88-99-AA-BB" & vbTab & "2026/01/01 10:00:00")
        Dim qUse As String = ""
        ' A group held elsewhere gives -1, and the holder's name is put into qUse; the start call
        ' (first argument 1) then refuses the group, and its error text names the holder.
        Assert.That(CloudSync.nSky_UseCnf(Nbx, 1, qUse, 0, ""), [Is].EqualTo(-1))
        Assert.That(qUse, [Is].EqualTo("OTHER-PC"))
        Dim nErr As Integer, qErr As String = ""
        Assert.That(CloudSync.bSky_UseSttEnd(1, Nbx, 1, 0, "", nErr, qErr), [Is].False)
        Assert.That(qErr, Does.Contain("OTHER-PC"))
    End Sub

    <Test>
    Public Sub UseStartHoldsGroupsAndUseEndReleasesAllButTheCurrentOne()
        Dim qUse As String = ""
        ' The start call with 2 as its fourth argument writes kob7x002.use, and the file's content
        ' begins with this machine's name and a tab.
        Assert.That(CloudSync.bSky_UseSttEnd(1, Nbx, 1, 2, "", 0, ""), [Is].True)
        Assert.That(Ftp(Dat & "kob7x002.use"), Does.StartWith(Environment.MachineName & vbTab))
        Assert.That(CloudSync.bSky_UseSttEnd(2, Nbx, 1, 0, "", 0, ""), [Is].True)
        ' After the end call (first argument 2) with current group 1, group 2 reads back as 1, the
        ' same value seen after every lock is cleared, while group 1's lock still belongs to this
        ' machine.
        Assert.That(CloudSync.nSky_UseCnf(Nbx, 2, qUse, 0, ""), [Is].EqualTo(1))
        Assert.That(Ftp(Dat & "kob7x001.use"), Does.StartWith(Environment.MachineName & vbTab))
    End Sub

    <Test>
    Public Sub ExclusiveClearRemovesEveryLockAndTheNoticeMailIsAccepted()
        ' A lock by another PC on group 3 must also go, so the clear covers locks this machine
        ' does not own.
        Ftp(Dat & "kob7x003.use", "OTHER-PC" & vbTab & "66-77-88-99-AA-BB" & vbTab & "2026/01/01 10:00:00")
        Assert.That(CloudSync.bSky_UseCls(Nbx, "", 0, ""), [Is].True)
        Assert.That(CloudSync.nSky_UseCnf(Nbx, 3, "", 0, ""), [Is].EqualTo(1))
        Dim nErr As Integer, qErr As String = ""
        ' qErr is passed as the assertion message, so a failed send shows the reason.
        Assert.That(CloudSync.bSky_MalSnd("排他管理クリアされました。", nErr, qErr), [Is].True, qErr)
    End Sub

    <Test>
    Public Sub SharedMessageIsReadFromTheCustomersFolder()
        Ftp(Dat & "kob7x.mes", "本日は午後から点検です")
        Dim qMes As String = ""
        Assert.That(CloudSync.bSky_MesDtx(ActionHelpers.GetFileName("etc", -21), Nbx, qMes, 0, ""), [Is].True)
        ' The Japanese message uploaded as Shift_JIS comes back unchanged.
        Assert.That(qMes, [Is].EqualTo("本日は午後から点検です"))
        Ftp(Dat & "kob7x.mes", , WebRequestMethods.Ftp.DeleteFile)
    End Sub

    <Test>
    Public Sub SpeedTestTimesATransferBothWays()
        Dim jUpl As Double, jDwl As Double
        Assert.That(CloudSync.bSky_Spd(AppConfig.z1AppId, jUpl, jDwl, 0, ""), [Is].True)
        ' Both out-parameters are timings, and each must be positive.
        Assert.That(jUpl > 0 And jDwl > 0, [Is].True)
    End Sub

    <Test>
    Public Sub LicenceRegistrationIsRefused()
        Dim nErr As Integer, qErr As String = ""
        ' The registration is refused with error number 501 and some error text.
        Assert.That(CloudSync.bSky_Reg(Nbx, "newpass", "user@example.com", nErr, qErr), [Is].False)
        Assert.That(nErr, [Is].EqualTo(501))
        Assert.That(qErr, [Is].Not.Empty)
    End Sub

    ' --- the cloud edition ---

    <Test>
    Public Sub EverEditionHoldsItsGroupWhileInUseAndBacksUpToTheCloudAtTheEnd()
        ' The settings and feature flag are set before the start routine runs, since the start and
        ' end routines read them.
        ActionHelpers.o1Max.GroupLimit = 1
        With FormUtil.o0App : .nKndPay = 1 : .nKndEdi = 1 : .qFolDatE = qTmp : .nGrpNow = 1 : .qCldBak = "" : End With
        ActionHelpers.Features.CalendarBackup = True
        ' Known content for the local group 1 file, compared with the cloud backup copy
        ' afterwards.
        File.WriteAllText(qTmp & "kob7x001.mdb", "group 1")
        Try
            Run("aZza_EvrFst")
            Assert.That(Ftp(Dat & "kob7x001.use"), Does.StartWith(Environment.MachineName & vbTab))
            Using oCls = Answer()
                Run("aZza_EvrEnd")
            End Using
            ' After the end routine: the lock download fails, the backup URL holds the same
            ' content as the local file, and b0CldBak is set with qCldBak filled in.
            Assert.Throws(Of WebException)(Sub() Ftp(Dat & "kob7x001.use"))
            Assert.That(Ftp(AppConfig.FtpEvrBackupUrl & Nbx & "/kob7x001.mdb"), [Is].EqualTo("group 1"))
            Assert.That(FormUtil.b0CldBak And FormUtil.o0App.qCldBak <> "", [Is].True)
        Finally
            ' b0CldBak is shared, so Finally resets it and later tests start with it False.
            FormUtil.b0CldBak = False
        End Try
    End Sub

    <Test>
    Public Sub SkyEditionUploadsItsFilesAtTheEndAndFetchesThemAtTheStart()
        ' Keeps the LocalData reference so Finally can assign it back after the test turns its Sky
        ' checks off.
        Dim oLcl = AaxRecordLoader.LocalData
        ActionHelpers.o1Max.GroupLimit = 1
        AaxRecordLoader.LocalData.CheckSkyMdb = False : AaxRecordLoader.LocalData.CheckSkyTemplate = False
        With FormUtil.o0App : .nKndPay = 1 : .nKndEdi = 2 : .qFolDatS = qTmp : .nGrpNow = 1 : End With
        File.WriteAllText(qTmp & "kob7x001.mdb", "group 1")
        Try
            Using oCls = Answer()
                ' The end routine leaves kob7x001.mdx locally in place of the .mdb; the start
                ' routine then restores the .mdb with its original content and locks group 1 under
                ' the Sky data URL.
                AppConfig.aZza_SkyEnd()
                Assert.That(File.Exists(qTmp & "kob7x001.mdx") And Not File.Exists(qTmp & "kob7x001.mdb"), [Is].True)
                Run("aZza_SkyFst")
            End Using
            Assert.That(File.ReadAllText(qTmp & "kob7x001.mdb"), [Is].EqualTo("group 1"))
            Assert.That(Ftp(AppConfig.FtpSkyDataUrl & Nbx & "/kob7x001.use"), Does.StartWith(Environment.MachineName & vbTab))
        Finally
            AaxRecordLoader.LocalData = oLcl
        End Try
    End Sub

    ' The Sky edition's main window (set by the test's own call) on a data folder made from the
    ' template, the server holding an empty group 2 that the local folder lacks
    Private Sub OpenSkyWindow()
        ' Copies every template file into the temp folder to form a fresh data folder.
        For Each f In Directory.GetFiles(qTpl) : File.Copy(f, qTmp & Path.GetFileName(f)) : Next
        Run("aZza_Ini")
        With FormUtil.o0App : .nKndPay = 1 : .nKndEdi = 2 : .qNbx = Nbx : .qFolDatS = qTmp : .qFolTmp = qTmp : .nGrpNow = 1 : End With
        AppConfig.aZza_Set()
        AaxRecordLoader.LoadFile("ini") : AaxRecordLoader.LoadFile("hed")
        ' Group 2 is uploaded from the template before the window opens and deleted locally only
        ' after it opens, so the server has the group and the local folder does not.
        Assert.That(CloudSync.bSky_UplFilEch(0, AppConfig.FtpSkyDataUrl & Nbx & "/", qTmp, "kob7x002.mdb", 0, ""), [Is].True)
        Using oAns = Answer(Yes)
            ShowMainWindow()
        End Using
        File.Delete(qTmp & "kob7x002.mdb")
    End Sub

    <Test>
    Public Sub SkyCopyToAnotherGroupFetchesThatGroupAndUploadsItWithTheCopy()
        Try
            OpenSkyWindow()
            Using oAns = Answer(Sub(f)
                                    ' The dialog callback picks list index 1, which the assertions
                                    ' show is group 2, and clicks OK.
                                    CType(f, GroupSelectDialog).LstGrp1.SelectedIndex = 1
                                    CType(f, GroupSelectDialog).BtnOk1.PerformClick()
                                End Sub, Yes, Yes, Yes)
                ActionHelpers.CopyCustomerFile()
            End Using
            Using oWeb As New WebClient With {.Credentials = New NetworkCredential(AppConfig.FtpLogin, AppConfig.FtpPassword)}
                ' Downloaded under a separate name so it cannot clash with a local kob7x002.mdb.
                oWeb.DownloadFile(AppConfig.FtpSkyDataUrl & Nbx & "/kob7x002.mdb", qTmp & "srv002.mdb")
            End Using
            ' The .mdb file is read as SQLite; exactly one TblAax row shows the copied record
            ' reached group 2 on the server, which started empty.
            Using oCon As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & qTmp & "srv002.mdb"), oCmd = oCon.CreateCommand()
                oCon.Open() : oCmd.CommandText = "SELECT COUNT(*) FROM TblAax"
                Assert.That(CInt(oCmd.ExecuteScalar()), [Is].EqualTo(1))
            End Using
        Finally
            ' The window is closed in Finally so a failed assertion does not leave it open for the
            ' next test.
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub SkyGroupChangeUploadsTheGroupLeftAndDownloadsTheGroupChosen()
        Try
            OpenSkyWindow()
            Using oAns = Answer(Sub(f)
                                    CType(f, GroupSelectDialog).LstGrp1.SelectedIndex = 1
                                    CType(f, GroupSelectDialog).BtnOk1.PerformClick()
                                End Sub, Yes)
                ActionHelpers.ChangeGroup()
            End Using
            ' After the change: group 2 is current and now exists locally, its lock belongs to
            ' this machine, the group list is on the server, and group 1's lock is gone.
            Assert.That(FormUtil.o0App.nGrpNow, [Is].EqualTo(2))
            Assert.That(File.Exists(qTmp & "kob7x002.mdb"), [Is].True)
            Assert.That(Ftp(AppConfig.FtpSkyDataUrl & Nbx & "/kob7x002.use"), Does.StartWith(Environment.MachineName & vbTab))
            Assert.That(Ftp(AppConfig.FtpSkyDataUrl & Nbx & "/kob7x.grp"), [Is].Not.Empty)
            Assert.Throws(Of WebException)(Sub() Ftp(AppConfig.FtpSkyDataUrl & Nbx & "/kob7x001.use"))
        Finally
            CloseMainWindow()
        End Try
    End Sub

    <Test>
    Public Sub AFailedTransferReportsItsErrorNumberAndText()
        Dim nErr As Integer, qErr As String = ""
        ' The remote file does not exist, so the FTP reply code 550 is returned both as the number
        ' and at the start of the text.
        Assert.That(CloudSync.bSky_DwlFilEch(0, Dat, qTmp, "kob7x999.mdb", nErr, qErr), [Is].False)
        Assert.That(nErr, [Is].EqualTo(550))
        Assert.That(qErr, Does.StartWith("550"))
        ' 応答のないサーバー：例外の番号と説明のまま（プログラムは続く）
        Assert.That(CloudSync.bSky_DwlFilEch(0, "ftp://127.0.0.1:1/", qTmp, "kob7x999.mdb", nErr, qErr), [Is].False)
        Assert.That(qErr, [Is].Not.Empty)
    End Sub

End Class
