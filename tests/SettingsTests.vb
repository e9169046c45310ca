Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms

' The main window's remaining jobs: header settings and item move, colours, data folder, local data,
' other programs, title and status, ribbon gates. Each runs on a data folder made from the template.
<TestFixture>
Public Class SettingsTests
    Inherits TestBase
    ''' <summary>
    ''' The background colour, saved in setup and restored in teardown because tests change it.
    ''' </summary>
    Private oClr As Color

    <SetUp>
    Public Sub MakeDataFolder()
        oClr = AppConfig.BackgroundColor
        ' The group table gets slots 0 to 1000 before the folder is made.
        ReDim FormUtil.o0GrpA(1000)
        NewDataFolder()
        With FormUtil.o0App
            ' Edition kind 1 on the free tier, with both data folders on the test folder and tmp
            ' under it.
            .nKndPay = 0 : .nKndEdi = 1 : .qFolDatF = qFol : .qFolDatE = qFol : .qFolTmp = qFol & "tmp/" : .nGrpNow = 1
        End With
        ActionHelpers.o1Max.GroupLimit = 1 : ActionHelpers.o1Max.nAasRowS = 10 : ActionHelpers.o1Max.nAahRowS = 10
        ' One customer with text items 1 and 2 (法人, A01) and clip text holding both joined by CR
        ' LF. The move test trades these two.
        Sql("kob7x001.mdb", "INSERT INTO TblAax([qIdz],[qStr01],[qStr02],[qClpStr]) VALUES ('1000000000000001','法人','A01','法人' || char(13,10) || 'A01')")
        ' Header and settings are loaded before any test reads them through AaxRecordLoader.
        AaxRecordLoader.LoadFile("hed") : AaxRecordLoader.LoadFile("ini")
    End Sub

    <TearDown>
    Public Sub DropDataFolder()
        If AppForms.o1FrmAaa1 IsNot Nothing Then
            ' FlowState is set to "abt" before Dispose. Every form reference is then cleared, so
            ' the next test's window starts fresh.
            AppConfig.FlowState = "abt" : AppForms.o1FrmAaa1.Dispose() : AppForms.o1FrmAaa1 = Nothing
        End If
        AppForms.o1FrmAas1 = Nothing : AppForms.o1FrmAab1 = Nothing : AppForms.o1FrmAah1 = Nothing
        AppConfig.BackgroundColor = oClr : AppConfig.FlowState = "" : AppConfig.AaaKind = "" : AppConfig.IsChanged = False
    End Sub

    ' The main window as the program shows it, on the list screen.
    Private Function oMain() As MainWindowForm
        ' The answer is set before showing the window because showing it may ask.
        Answer(1)
        ShowMainWindow()
        Return AppForms.o1FrmAaa1
    End Function

    '--- 項目設定・項目移動 --------------------------------------------------------------------------

    <Test>
    Public Sub HeaderSettingsAreSavedAndAppliedToTheGrids()
        Dim oWin = oMain()
        ' Runs while the dialog is open: edits the window's XssHed1 sheet (row 0 column 3 renames
        ' text item 1, row 2 column 2 turns text item 3 off) and then saves.
        OnShow(Of HeaderSettingsDialog)(Sub(d)
                                            With oWin.XssHed1.ActiveSheet
                                                .SetValue(0, 3, "会員区分")    ' 文字01 の項目名
                                                .SetValue(2, 2, "False")       ' 文字03 を使わない
                                            End With
                                            d.BtnSve1.PerformClick()
                                        End Sub)
        oWin.aAaa_Cmd("hed")
        ' Item names are stored CR LF separated in qClpStrNme, item 1 first.
        Assert.That(Sql("kob7x000.mdb", "SELECT qClpStrNme FROM TblHed"), Does.StartWith("会員区分" & vbCrLf))
        With AppForms.o1FrmAas1.XssAas1.ActiveSheet
            Assert.That(.ColumnHeader.Cells(0, 1).Text, [Is].EqualTo("会員区分 "))
            ' The list heading carries a trailing space; column 3, for the item turned off, is
            ' hidden.
            Assert.That({.Columns(2).Visible, .Columns(3).Visible}, [Is].EqualTo({True, False}))
        End With
        Assert.That(SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, 1, 1), [Is].EqualTo("会員区分"))
        Assert.That(AppForms.o1FrmAah1.XssTop1.ActiveSheet.ColumnHeader.Cells(0, 0).Text, [Is].EqualTo("会員区分 "))
        ' The work sheet goes back, hidden, to the main window.
        Assert.That({oWin.XssHed1.Parent Is oWin.PnlLft1, oWin.XssHed1.Visible}, [Is].EqualTo({True, False}))
    End Sub

    <Test>
    Public Sub ItemMoveSwapsDataHeadersAndMastersOnlyWhenSomethingMoved()
        ' Moves need the paid edition and MoveEnabled, both set before the window opens.
        FormUtil.o0App.nKndPay = 1 : ActionHelpers.Features.MoveEnabled = True
        Dim oWin = oMain()
        With AaxRecordLoader.MasterData
            ' A master of kind 1001 holding 法人. Its kind must become 1002 when item 1 moves to
            ' item 2.
            .Kind = 1001 : .nRowS = 1 : .Clipboard = "法人"
        End With
        AaxRecordLoader.SaveFile("mas", Nothing)
        ' Nothing moved: a notice, and no file changes.
        OnShow(Of ItemMoveDialog)(Sub(d)
                                      d.BtnExe1.PerformClick()
                                      d.Close()
                                  End Sub)
        oWin.aAaa_Cmd("mvh")
        Assert.That(qMsgL.Last(), Does.StartWith("移動した項目がありません。"))
        Assert.That(Sql("kob7x001.mdb", "SELECT qStr01 FROM TblAax"), [Is].EqualTo("法人"))

        ' 文字01 down one: 文字01 and 文字02 trade places in the data, the settings and the masters.
        OnShow(Of ItemMoveDialog)(Sub(d)
                                      d.aItm_Mve(1)
                                      d.BtnExe1.PerformClick()
                                  End Sub)
        oWin.aAaa_Cmd("mvh")
        ' The data, the header names and the master kind all follow the move, and the completion
        ' notice is the last message.
        Assert.That({Sql("kob7x001.mdb", "SELECT qStr01 FROM TblAax"), Sql("kob7x001.mdb", "SELECT qStr02 FROM TblAax")}, [Is].EqualTo({"A01", "法人"}))
        Assert.That(AaxRecordLoader.Header.qClpStrNme, Does.StartWith("顧客コード" & vbCrLf & "顧客分類" & vbCrLf))
        Assert.That(Sql("kob7x000.mdb", "SELECT nKnd FROM TblMas WHERE qClp='法人'"), [Is].EqualTo(1002))
        Assert.That(qMsgL.Last(), [Is].EqualTo("項目移動を完了しました。"))
    End Sub

    '--- 表示 --------------------------------------------------------------------------------------

    <Test>
    Public Sub ColoursRepaintEveryScreenAndFormStyleTitlesTheForm()
        Dim oWin = oMain()
        AppConfig.BackgroundColor = Color.LightPink
        ActionHelpers.aZzc_ClrBakPaint()
        ' LightPink reaches the window, its left panel, and the gray area of all three sheets.
        Assert.That({oWin.BackColor, oWin.PnlLft1.BackColor, AppForms.o1FrmAas1.XssAas1.ActiveSheet.GrayAreaBackColor,
                     AppForms.o1FrmAab1.XssAab1.ActiveSheet.GrayAreaBackColor, AppForms.o1FrmAah1.XssAah1.ActiveSheet.GrayAreaBackColor},
                    [Is].All.EqualTo(Color.LightPink))
        ActionHelpers.ApplySpreadColors(AppForms.o1FrmAah1.XssAah1)
        ' ApplySpreadColors sets the selection colour to SteelBlue whatever the background is.
        Assert.That(AppForms.o1FrmAah1.XssAah1.ActiveSheet.SelectionBackColor, [Is].EqualTo(Color.SteelBlue))
        Dim oLbl As New ToolStripStatusLabel
        ' The title becomes the program name with the screen name in brackets, and the second text
        ' goes to the status label.
        ActionHelpers.ApplyFormStyle(oWin, oLbl, "一覧選択", "選んでください")
        Assert.That({oWin.Text, oLbl.Text}, [Is].EqualTo({"『顧客番７』－「一覧選択」", "選んでください"}))
    End Sub

    <Test>
    Public Sub TitleNamesEditionAndStatusShowsWaitCursor()
        ' Free edition with edition kind 1 reads as the free version. Kind 2 with "hyp" and 3
        ' gives the three-install name.
        Assert.That(ActionHelpers.qZzc_AppNme(False, "", 0), [Is].EqualTo("『顧客番７エバー・無料版 』"))
        FormUtil.o0App.nKndEdi = 2
        Assert.That(ActionHelpers.qZzc_AppNme(True, "hyp", 3), [Is].EqualTo("『顧客番７スカイハイパ・3インストール 』"))
        Dim oWin = oMain()
        ActionHelpers.aZzc_Msg(True, "保存中")
        ' aZzc_Msg(True, …) shows the text with a wait cursor. False clears the text and returns
        ' the default cursor.
        Assert.That({oWin.StaLbl1.Text, oWin.Cursor Is Cursors.WaitCursor}, [Is].EqualTo({"保存中", True}))
        ActionHelpers.aZzc_Msg(False)
        Assert.That({oWin.StaLbl1.Text, oWin.Cursor Is Cursors.Default}, [Is].EqualTo({"", True}))
    End Sub

    <Test>
    Public Sub RibbonGatesFollowEditionAndLimits()
        Dim oBtn As New C1.Win.C1Ribbon.RibbonButton("x")
        ' Gate applies one kind to the same button and returns its Enabled, so each call reads
        ' only its own outcome.
        Dim Gate = Function(qKnd As String, bEna As Boolean) As Boolean
                       ActionHelpers.SetRibbonEnabled(qKnd, Nothing, oBtn, Nothing, bEna)
                       Return oBtn.Enabled
                   End Function
        ' Free edition: the paid commands stay off whatever the screen allows.
        ActionHelpers.Features = Nothing
        ActionHelpers.o1Max.nImgS = 0 : ActionHelpers.o1Max.nPdfS = 0
        Assert.That({"mvh", "mvm", "brw", "mal", "bcd", "img", "pdf", "tln", "skd", "chg"}.Select(Function(q) Gate(q, True)), [Is].All.False)
        ' Paid with the features and limits: the screen decides.
        FormUtil.o0App.nKndPay = 1
        ActionHelpers.Features.MoveEnabled = True : ActionHelpers.Features.BrowseEnabled = True
        ActionHelpers.o1Max.nImgS = 4
        Assert.That({Gate("mvh", True), Gate("brw", True), Gate("img", True), Gate("mvh", False)}, [Is].EqualTo({True, True, True, False}))
        ' The folder command is off for the cloud edition only; kinds with no gate change nothing.
        Assert.That({Gate("fol", True), Gate("zzz", False)}, [Is].EqualTo({True, True}))
        FormUtil.o0App.nKndEdi = 2
        Assert.That(Gate("fol", True), [Is].False)
        ' "zip" acts on the group.
        Dim oGrp As New C1.Win.C1Ribbon.RibbonGroup("z")
        ' "zip" with True still leaves the group off.
        ActionHelpers.SetRibbonEnabled("zip", oGrp, Nothing, Nothing, True)
        Assert.That(oGrp.Enabled, [Is].False)
    End Sub

    '--- フォルダー・ローカルデータ・他のプログラム -------------------------------------------------

    ' Runs act on each Mono common dialog (folder browser, print) shown from now on, once each,
    ' until act returns True.
    Private Shared Sub OnDialog(act As Func(Of Form, Boolean))
        ' Polls every 50 ms for a visible form whose type name contains CommonDialog and hands
        ' each new one to act once. oDoneL keeps forms already handled.
        Dim tmr As New Timer With {.Interval = 50}
        Dim oDoneL As New List(Of Form)
        AddHandler tmr.Tick, Sub()
                                 Dim oFrm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso Not oDoneL.Contains(f) AndAlso f.GetType().FullName.Contains("CommonDialog"))
                                 If oFrm Is Nothing Then Exit Sub
                                 oDoneL.Add(oFrm)
                                 ' The timer stops only when act returns True.
                                 If act(oFrm) Then tmr.Stop() : tmr.Dispose()
                             End Sub
        tmr.Start()
    End Sub

    <Test>
    Public Sub ReservedFoldersAreRefusedAsDataFolder()
        Dim nPck As Integer = 0
        ' The folder dialog: first the program's own tmp folder, then cancel.
        OnDialog(Function(oFrm)
                     ' First dialog: picks the program's tmp folder and OK. Second dialog: Cancel,
                     ' and the polling stops.
                     nPck += 1
                     If nPck = 1 Then
                         ' Mono's dialog form keeps its FolderBrowserDialog in a field of a base type.
                         Dim t As Type = oFrm.GetType(), f As FieldInfo = Nothing
                         While f Is Nothing
                             f = t.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).FirstOrDefault(Function(x) GetType(CommonDialog).IsAssignableFrom(x.FieldType))
                             t = t.BaseType
                         End While
                         CType(f.GetValue(oFrm), FolderBrowserDialog).SelectedPath = FormUtil.q_AppPth(True) & "tmp"
                     End If
                     oFrm.DialogResult = If(nPck = 1, DialogResult.OK, DialogResult.Cancel)
                     Return nPck = 2
                 End Function)
        Answer(1)
        ' The reserved folder is refused with a message and the dialog comes back. Cancelling it
        ' makes the call return False and leaves qFolDatE unchanged.
        Assert.That(ActionHelpers.bZzc_FolSet(False), [Is].False)
        Assert.That(nPck, [Is].EqualTo(2))
        Assert.That(qMsgL, Has.Some.StartsWith("ご指定のデータフォルダーは、（ソフト予約済みで）使用できません。"))
        Assert.That(FormUtil.o0App.qFolDatE, [Is].EqualTo(qFol))
    End Sub

    <Test>
    Public Sub PrintPresetSetsPaperAndCopiesOfTheC1Print()
        ' A preset as the program builds it, renamed and turned to B5 landscape; its name comes from line 2.
        Dim qPrs As String = ""
        ' BuildPrintSettings fills qPrs with preset 1, which is then renamed and turned to B5
        ' landscape in Clipboard01.
        ActionHelpers.BuildPrintSettings(1, qPrs)
        AaxRecordLoader.LoadFile("prs")
        AaxRecordLoader.Preset.Clipboard01 = qPrs.Replace("＜印刷書式－1＞", "案内状").Replace("A4縦", "B5横")
        ' ProfileNames gets slots 0 to 20 before LoadClipboardNames fills them, and one profile is
        ' allowed.
        ReDim AppConfig.ProfileNames(20)
        ActionHelpers.LoadClipboardNames()
        ActionHelpers.o1Max.ProfileLimit = 1
        Dim oWin = oMain()
        oWin.aAaa_Aaa("aab")
        Dim oPrv As PrintPreviewForm = Nothing
        Dim bDia As Boolean = False
        ' Inside the preview, copies are set to 2 and the dialog handler is armed before Print is
        ' pressed, so the print dialog is cancelled as soon as it appears.
        OnShow(Of PrintPreviewForm)(Sub(f)
                                        oPrv = f
                                        OnDialog(Function(d)
                                                     bDia = True
                                                     d.DialogResult = DialogResult.Cancel
                                                     Return True
                                                 End Function)
                                        f.NudCpy1.Value = 2
                                        f.BtnPrn1.PerformClick()
                                        f.Close()
                                    End Sub)
        oWin.aAaa_Cmd("prv")
        ' The preset box lists "1：案内状", number and new name. The body's second child is the
        ' customer's item heading and value.
        Assert.That(oPrv.CboPrs1.Items(0), [Is].EqualTo("1：案内状"))
        Assert.That(oPrv.XpdXpd1.Body.Children(1).Text, [Is].EqualTo("顧客分類：法人"))
        ' The print dialog came up on the preview's printer settings, with the preset's paper and the copies.
        Dim oSet = oPrv.XpvXpv1.PreviewPane.PrinterSettings
        ' Even with the print dialog cancelled, the preview pane's printer settings carry
        ' landscape and 2 copies.
        Assert.That({bDia, oSet.DefaultPageSettings.Landscape}, [Is].EqualTo({True, True}))
        Assert.That(oSet.Copies, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub ClearLocalDataEmptiesTheTempFolderAfterYes()
        File.WriteAllText(qFol & "tmp/kob7x001.mdb", "x")
        Answer(2)
        ActionHelpers.ClearLocalData()
        Assert.That(File.Exists(qFol & "tmp/kob7x001.mdb"), [Is].True)
        Answer(1)
        ActionHelpers.ClearLocalData()
        Assert.That(Directory.Exists(qFol & "tmp") AndAlso Directory.GetFiles(qFol & "tmp").Length = 0, [Is].True)
    End Sub

    <Test>
    Public Sub OtherProgramsAreStartedOnlyAfterYes()
        ' The web site: declining returns False; after yes the call is made (no browser here: a message).
        NoOtherPrograms()
        Answer(2)
        ' Declining the question returns False.
        Assert.That(ActionHelpers.OpenWebSite(True, "about:blank"), [Is].False)
        Answer(1)
        Assert.That(ActionHelpers.OpenWebSite(True, "about:blank"), [Is].True)
        ' The data folder: declining keeps the window; after yes Explorer is called (none here: a message).
        Dim oWin = oMain()
        Answer(2)
        ' Declining at the data-folder question stops there. Accepting tries to open the folder
        ' and, with nothing to open it, ends in the failure message.
        oWin.aAaa_Cmd("fol")
        Assert.That(qMsgL.Last(), Does.Contain("データフォルダーを開きます"))
        Answer(1)
        oWin.aAaa_Cmd("fol")
        Assert.That(qMsgL.Last(), Does.StartWith("フォルダーを開けませんでした。"))
    End Sub

    ' 独自メーラーは設定（Ini）の SMTP サーバーで送る：stubs/servers.sh の SMTP が stubs/mail へ
    <Test>
    Public Sub OwnMailerSendsThroughTheMailSettings()
        Dim oWin = oMain()
        ' A unique To address lets the test find its own mail among earlier ones.
        Dim qTo As String = "aoki-" & Guid.NewGuid.ToString("N") & "@example.com"
        With AaxRecordLoader.IniData
            ' Server, port, sender, and BCC to the sender are set on the loaded settings before
            ' sending.
            .MailSmtpServer = "smtp.vendor.example" : .qMlxPort = "587" : .MailAddress = "shop@example.com" : .MailName = "Shop" : .CheckMailBcc = True
        End With
        OnShow(Of MailDialog)(Sub(d)
                                  d.TxtTo1.Text = qTo : d.TxtSub1.Text = "Notice" : d.TxtBdy1.Text = "本文です"
                                  d.BtnSnd1.PerformClick()
                              End Sub)
        ' Opens the mail dialog by its key; the OnShow handler fills it in and sends.
        AppForms.aZzb_Aaa("mlx1")
        Dim qNew As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../stubs/mail/new")
        ' Single fails unless exactly one delivered mail carries this To address.
        Dim qMal As String = Directory.GetFiles(qNew).Select(Function(f) File.ReadAllText(f)).Single(Function(m) m.Contains("To: " & qTo))
        ' The BCC to the sender shows as its address in X-RcptTo. The body appears as base64 of
        ' its UTF-8 bytes.
        Assert.That(qMal, Does.Contain("From: ""Shop"" <shop@example.com>").And.Contain("X-RcptTo: " & qTo & ", shop@example.com").And.Contain("Notice"))
        Assert.That(qMal, Does.Contain(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("本文です"))))
    End Sub

End Class
