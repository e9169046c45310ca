Imports Mono.Data.Sqlite
Imports System.Reflection
Imports System.Windows.Forms

' Setup shared by the test files: a data folder made from the program's template, SQL on its
' files, and answering the forms a job shows in its modal loop.
Public Module TestData

    Public ReadOnly qTpl As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../src/bin/Debug/net48/tpl")) & "/"

    ' A new data folder (with tmp/) holding a copy of the template files; the caller deletes it.
    Public Function MakeDataFolder() As String
        Dim qFol As String = Path.Combine(Path.GetTempPath(), "kob7x-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(qFol & "tmp")
        For Each f In Directory.GetFiles(qTpl)
            File.Copy(f, qFol & Path.GetFileName(f))
        Next
        Return qFol
    End Function

    ' Runs SQL on a data file and returns the first value.
    Public Function Sql(qFil As String, qSql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & qFil & ";FailIfMissing=True")
            cn.Open()
            Using cm As New SqliteCommand(qSql, cn)
                Return cm.ExecuteScalar()
            End Using
        End Using
    End Function

    ' Runs act on the first shown form of type T once the modal loop of the code under test is running.
    Public Sub OnShow(Of T As Form)(act As Action(Of T), Optional bFit As Func(Of T, Boolean) = Nothing)
        Dim tmr As New Timer With {.Interval = 50}
        Dim nTck As Integer = 0
        AddHandler tmr.Tick, Sub()
                                 nTck += 1
                                 Dim oFrm = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso (bFit Is Nothing OrElse bFit(f)))
                                 If oFrm Is Nothing AndAlso nTck < 100 Then Exit Sub
                                 tmr.Stop() : tmr.Dispose()
                                 If oFrm IsNot Nothing Then act(oFrm)
                             End Sub
        tmr.Start()
    End Sub

    ' The cloud module as AppConfig.Main configures it (the exclusive-use files of every edition).
    Public Sub SetUpCloud(qFol As String)
        CloudSync.aSky_SetBas(AppConfig.FtpBaseUrl, AppConfig.FtpEvrAcoUrl, AppConfig.z1Ftpkob7EvrLog, AppConfig.FtpSkyAcoUrl, AppConfig.z1Ftpkob7SkyLog, AppConfig.FtpLogin, AppConfig.FtpPassword,
                              AppConfig.z1UrlKob7Rot, AppConfig.z1UrlKob7EvrAco, AppConfig.z1UrlKob7SkyAco, AppConfig.HeaderFileName, qFol)
        CloudSync.aSky_SetApp(False, AppConfig.HeaderFileName, 30, 1, AppConfig.z1AppNme, AppConfig.z1AppVer, AppConfig.DatabasePassword,
                              Environment.MachineName, "00-11-22-33-44-55", 1, AppConfig.z1AdrFrom, AppConfig.z1NmeFrom, AppConfig.SmtpServer, AppConfig.SmtpPort, AppConfig.CredentialUser, AppConfig.CredentialPassword)
        ReDim CloudSync.o0SksA(FormUtil.o0App.nSvrS + 1)
        CloudSync.aSky_SetEch(1, AppConfig.FtpEvrDataUrl, AppConfig.FtpEvrBackupUrl, AppConfig.FtpSkyDataUrl, AppConfig.FtpLogin2, AppConfig.FtpPassword2)
    End Sub

    ' Shows the main window as the program does (its Shown formats the grids and loads the list).
    Public Sub ShowMainWindow()
        AppForms.o1FrmAaa1 = New MainWindowForm
        AppForms.o1FrmAaa1.Show()
        Application.DoEvents()
    End Sub

    ' Closes the main window a test opened as the end closes it, and forgets its screens.
    Public Sub CloseMainWindow()
        If AppForms.o1FrmAaa1 IsNot Nothing Then
            AppConfig.IsChanged = False : AppConfig.FlowState = "end" : AppForms.o1FrmAaa1.Close() : AppForms.o1FrmAaa1.Dispose()
        End If
        AppForms.o1FrmAaa1 = Nothing : AppForms.o1FrmAas1 = Nothing : AppForms.o1FrmAab1 = Nothing : AppForms.o1FrmAah1 = Nothing
        AppConfig.FlowState = "" : AppConfig.AaaKind = "" : AppConfig.IsChanged = False
    End Sub

    ' Runs oObj's private method qNme.
    Public Sub RunPrivate(oObj As Object, qNme As String, ParamArray oArgA() As Object)
        oObj.GetType().GetMethod(qNme, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oObj, oArgA)
    End Sub

    ' Runs AppConfig's (private) sub qSub.
    Public Sub Run(qSub As String)
        GetType(AppConfig).GetMethod(qSub, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

End Module

' What every fixture puts back after each test (FormUtil.o0App, the limits and features, the groups,
' the cloud table), its data folder (NewDataFolder) and the message boxes answered by Answer.
Public MustInherit Class TestBase

    Protected qFol As String
    Protected ReadOnly qMsgL As New List(Of String)
    Protected nAns As Integer
    Private oApp As FormUtil.AppStr
    Private oMax As ActionHelpers.MaxStr
    Private oFnc As ActionHelpers.FncStr
    Private oGrpA As FormUtil.GrpStr()
    Private oSksA As CloudSync.SksStr()
    Private oTmr As Timer
    Private ReadOnly oTmrL As New List(Of Timer)
    Protected nModMs As Integer = 40, bModCls As Boolean
    Private qPath As String

    <SetUp>
    Public Sub SaveState()
        oApp = FormUtil.o0App : oMax = ActionHelpers.o1Max : oFnc = ActionHelpers.Features : oGrpA = FormUtil.o0GrpA : oSksA = CloudSync.o0SksA
        qMsgL.Clear()
    End Sub

    <TearDown>
    Public Sub RestoreState()
        If oTmr IsNot Nothing Then oTmr.Dispose() : oTmr = Nothing
        For Each t In oTmrL : t.Stop() : t.Dispose() : Next
        oTmrL.Clear()
        FormUtil.o0App = oApp : ActionHelpers.o1Max = oMax : ActionHelpers.Features = oFnc : FormUtil.o0GrpA = oGrpA : CloudSync.o0SksA = oSksA
        If qFol IsNot Nothing Then Directory.Delete(qFol, True) : qFol = Nothing
        If qPath IsNot Nothing Then Environment.SetEnvironmentVariable("PATH", qPath) : qPath = Nothing
    End Sub

    ' From now on no other program can be started (nothing on PATH), as on a machine without them.
    Protected Sub NoOtherPrograms()
        qPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", "/nonexistent")
    End Sub

    Protected Sub NewDataFolder()
        qFol = MakeDataFolder()
    End Sub

    ' The free edition's start on the data folder (AppConfig's aZza_Ini, then aZza_Set with nKndPay 0).
    Protected Sub StartFree()
        Run("aZza_Ini")
        With FormUtil.o0App
            .nKndPay = 0 : .nKndEdi = 1 : .qFolDatF = qFol : .qFolTmp = qFol & "tmp/" : .nGrpNow = 1
        End With
        AppConfig.aZza_Set()
        AaxRecordLoader.LoadFile("ini") : AaxRecordLoader.LoadFile("hed")
    End Sub

    ' Runs SQL on the folder's data file qFil (or group nGrp's) and returns the first value.
    Protected Function Sql(qFil As String, qSql As String) As Object
        Return TestData.Sql(qFol & qFil, qSql)
    End Function

    Protected Function Sql(qSql As String, Optional nGrp As Integer = 1) As Object
        Return Sql("kob7x" & nGrp.ToString("000") & ".mdb", qSql)
    End Function

    ' A customer of group nGrp with its name (text item 8) and phone (text item 12), in the list's
    ' columns and in the clip text the sheet shows a record from (qStr01..36 joined by line breaks).
    Protected Sub AddCustomer(nGrp As Integer, qIdz As String, qName As String, Optional qTel As String = "")
        Dim qClp As String = String.Join(vbCrLf, Enumerable.Range(1, 12).Select(Function(n) If(n = 8, qName, If(n = 12, qTel, ""))))
        Sql("INSERT INTO TblAax([qIdz],[qStr08],[qStr12],[qClpStr]) VALUES ('" & qIdz & "','" & qName & "','" & qTel & "','" & qClp & "')", nGrp)
    End Sub

    ' Answers every message box shown from now on with button nBtn (1 yes/OK, 2 no) and keeps its text.
    Protected Sub Answer(nBtn As Integer)
        nAns = nBtn
        If oTmr IsNot Nothing Then Exit Sub
        oTmr = New Timer With {.Interval = 50}
        AddHandler oTmr.Tick, Sub()
                                  For Each m In Application.OpenForms.OfType(Of MessageForm)().Where(Function(f) f.Visible).ToList()
                                      qMsgL.Add(m.LblMsg1.Text)
                                      If nAns = 1 OrElse Not m.BtnAns2.Visible Then m.BtnAns1.PerformClick() Else m.BtnAns2.PerformClick()
                                  Next
                              End Sub
        oTmr.Start()
    End Sub

    ' Answers the modal windows the code under test opens, in turn (a timer ticking in their modal
    ' loop): each act runs on the next one shown; after them bModCls closes the rest, else it stops.
    Protected Function Answer(ParamArray oActA() As Action(Of Form)) As Timer
        Dim nNxt As Integer = 0, nTck As Integer = 0
        Dim oTmr As New Timer With {.Interval = nModMs}
        AddHandler oTmr.Tick, Sub()
                                  nTck += 1
                                  If Not bModCls AndAlso (nNxt >= oActA.Length OrElse nTck > 400) Then oTmr.Stop() : Exit Sub
                                  Dim oFrm = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                  If oFrm Is Nothing Then Exit Sub
                                  nNxt += 1
                                  If nNxt <= oActA.Length Then oActA(nNxt - 1)(oFrm) Else oFrm.Close()
                              End Sub
        oTmrL.Add(oTmr)
        oTmr.Start()
        Return oTmr
    End Function

    ' Sets what oSet sets on the window, then presses its button qBtn.
    Protected Shared Function Press(qBtn As String, Optional oSet As Action(Of Form) = Nothing) As Action(Of Form)
        Return Sub(f)
                   If oSet IsNot Nothing Then oSet(f)
                   CType(f.GetType().GetProperty(qBtn, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), Button).PerformClick()
               End Sub
    End Function

    Protected Shared ReadOnly Yes As Action(Of Form) = Press("BtnAns1")
    Protected Shared ReadOnly No As Action(Of Form) = Press("BtnAns2")
    Protected Shared ReadOnly Cancel As Action(Of Form) = Sub(f) f.Close()

End Class
