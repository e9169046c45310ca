Imports System.Reflection
Imports System.Windows.Forms

<TestFixture>
Public Class DialogTests

    Private oApp As FormUtil.AppStr
    Private oGrpA As FormUtil.GrpStr()
    Private oMax As ActionHelpers.MaxStr

    <SetUp>
    Public Sub SaveState()
        oApp = FormUtil.o0App : oGrpA = FormUtil.o0GrpA : oMax = ActionHelpers.o1Max
    End Sub

    <TearDown>
    Public Sub RestoreState()
        FormUtil.o0App = oApp : FormUtil.o0GrpA = oGrpA : ActionHelpers.o1Max = oMax
        AppForms.o1FrmAas1 = Nothing
    End Sub

    Private Shared Sub RunPrivate(oObj As Object, qNme As String)
        oObj.GetType().GetMethod(qNme, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oObj, Nothing)
    End Sub

    <Test>
    Public Sub MsgBoxReturnsOneOnlyForOkOrYes()
        OnShow(Of MessageForm)(Sub(m) m.BtnAns1.PerformClick())
        Assert.That(AaxDatabase.My.MyProject.Forms.MessageForm.n_MsgBox(2, "q", "t", 30, False), [Is].EqualTo(1))
        OnShow(Of MessageForm)(Sub(m) m.BtnAns2.PerformClick())
        Assert.That(AaxDatabase.My.MyProject.Forms.MessageForm.n_MsgBox(2, "q", "t", 30, False), [Is].EqualTo(2))
        ' Closed by its seconds: the answer that does nothing.
        Assert.That(AaxDatabase.My.MyProject.Forms.MessageForm.n_MsgBox(2, "q", "t", 1, False), [Is].EqualTo(2))
        Assert.That(AaxDatabase.My.MyProject.Forms.MessageForm.n_MsgBox(-2, "q", "t", 1, False), [Is].EqualTo(3))
        OnShow(Of MessageForm)(Sub(m) m.BtnAns1.PerformClick())
        Assert.That(AaxDatabase.My.MyProject.Forms.MessageForm.b_ErrRetry(5, "ファイルエラー", "x"), [Is].True)
        OnShow(Of MessageForm)(Sub(m) m.Close())
        Assert.That(AaxDatabase.My.MyProject.Forms.MessageForm.b_ErrRetry(5, "ファイルエラー", "x"), [Is].False)
    End Sub

    <Test>
    Public Sub MessageShowsEveryLineOfAWrappedQuestion()
        Dim bFit As Boolean = False
        OnShow(Of MessageForm)(Sub(m)
                                   Dim nHgt = TextRenderer.MeasureText(m.LblMsg1.Text, m.LblMsg1.Font, New Drawing.Size(m.LblMsg1.Width, 0), TextFormatFlags.WordBreak).Height
                                   bFit = m.LblMsg1.Height >= nHgt AndAlso m.LblMsg1.Bottom <= m.BtnAns1.Top
                                   m.BtnAns2.PerformClick()
                               End Sub)
        Using oMnu As New MainMenuForm
            RunPrivate(oMnu, "aFst_Bak")    ' バックアップの確認：長い行が折り返し、最後に「よろしいですか？」
        End Using
        Assert.That(bFit, [Is].True)
    End Sub

    <Test>
    Public Sub LicenceInformationShowsTheLicenceText()
        FormUtil.o0App.qLicInf = "▼ライセンス 123"
        Dim qShown As String = ""
        OnShow(Of MessageForm)(Sub(m)
                                   qShown = m.LblMsg1.Text
                                   m.BtnAns1.PerformClick()
                               End Sub)
        Using oMnu As New MainMenuForm
            RunPrivate(oMnu, "BtnInf1_Click", New Object() {Nothing, EventArgs.Empty})
        End Using
        Assert.That(qShown, [Is].EqualTo("▼ライセンス 123"))
    End Sub

    Private Shared Sub RunPrivate(oObj As Object, qNme As String, oArgA As Object())
        oObj.GetType().GetMethod(qNme, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oObj, oArgA)
    End Sub

    <Test>
    Public Sub StartWindowSetsTheFlowStateMainReads()
        OnShow(Of StartDialog)(Sub(d) d.BtnFst1.PerformClick())
        AppForms.aZzb_Aaa("fst0")
        Assert.That(AppConfig.FlowState, [Is].EqualTo("fst"))
        OnShow(Of StartDialog)(Sub(d) d.BtnStt1.PerformClick())
        AppForms.aZzb_Aaa("fst0")
        Assert.That(AppConfig.FlowState, [Is].EqualTo(""))
        OnShow(Of StartDialog)(Sub(d) d.Close())
        AppForms.aZzb_Aaa("fst0")
        Assert.That(AppConfig.FlowState, [Is].EqualTo("end"))
    End Sub

    <Test>
    Public Sub GroupSelectOnTheMenuTakesTheGroupFromTheTable()
        ReDim FormUtil.o0GrpA(1000)
        FormUtil.o0GrpA(2).qGrp = "得意先"
        ActionHelpers.o1Max.GroupLimit = 3
        FormUtil.o0App.nGrpNow = 1
        Using oMnu As New MainMenuForm
            OnShow(Of GroupSelectDialog)(Sub(d)
                                             d.LstGrp1.SelectedIndex = 1
                                             d.BtnOk1.PerformClick()
                                         End Sub)
            RunPrivate(oMnu, "aFst_GrpSel")
            Assert.That(FormUtil.o0App.nGrpNow, [Is].EqualTo(2))
            Assert.That(oMnu.PreviousGroupLabel.Text, [Is].EqualTo("得意先"))
            ' Cancelled: nothing changes.
            OnShow(Of GroupSelectDialog)(Sub(d) d.BtnCan1.PerformClick())
            RunPrivate(oMnu, "aFst_GrpSel")
            Assert.That(ActionHelpers.CurrentSelection.IsEntered, [Is].False)
            Assert.That(FormUtil.o0App.nGrpNow, [Is].EqualTo(2))
        End Using
    End Sub

    <Test>
    Public Sub ConditionDialogGivesTheMonthCodeAndNothingOnCancel()
        With ActionHelpers.SearchData
            .bTmpEnt = False : .nTmpHed = 77 : .qTmpCon1 = "" : .qTmpCon2 = "" : .nTmpNbr = 0 : .qTmpConDsp = ""
        End With
        OnShow(Of ConditionDialog)(Sub(d)
                                       d.RadCon5.Checked = True
                                       d.CboMon1.SelectedIndex = 3
                                       d.BtnOk1.PerformClick()
                                   End Sub)
        AppForms.aZzb_Aaa("sch2")
        With ActionHelpers.SearchData
            Assert.That({ .bTmpEnt, .nTmpNbr, .qTmpConDsp}, [Is].EqualTo({CObj(True), 214, "4月"}))
            .bTmpEnt = False
        End With
        OnShow(Of ConditionDialog)(Sub(d) d.BtnCan1.PerformClick())
        AppForms.aZzb_Aaa("sch2")
        Assert.That(ActionHelpers.SearchData.bTmpEnt, [Is].False)
    End Sub

    <Test>
    Public Sub PickListsReturnWhatTheCallersRead()
        ' sel1 from ClipText (postal code candidates)
        ActionHelpers.ResetSelectState()
        With ActionHelpers.CurrentSelection
            .Kind = "zip" : .Selection = 1 : .SelectionCount = 2 : .ClipText = "東京都A" & vbCrLf & "東京都B" & vbCrLf
        End With
        OnShow(Of ItemSelectDialog)(Sub(d)
                                        d.LstSel1.SelectedIndex = 1
                                        d.BtnOk1.PerformClick()
                                    End Sub)
        AppForms.aZzb_Aaa("sel1")
        With ActionHelpers.CurrentSelection
            Assert.That({ .IsEntered, .Selection, .SelectionText}, [Is].EqualTo({CObj(True), 2, "東京都B"}))
        End With
        ' flx1: checked list rows, ascending and 1-based
        AppForms.o1FrmAas1 = New CustomerListForm
        AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount = 3
        ActionHelpers.ResetSlaState()
        ActionHelpers.Operation.Kind = "del"
        OnShow(Of RowSelectDialog)(Sub(d)
                                       d.LstRow1.SetItemChecked(2, True)
                                       d.LstRow1.SetItemChecked(0, True)
                                       d.BtnOk1.PerformClick()
                                   End Sub)
        AppForms.aZzb_Aaa("flx1")
        With ActionHelpers.Operation
            Assert.That({ .IsEntered, .SelectionCount, .SelectionArray(1), .SelectionArray(2)}, [Is].EqualTo({CObj(True), 2, 1, 3}))
        End With
    End Sub

    <Test>
    Public Sub FindDialogKeepsThePreviousTextAsHistory()
        ActionHelpers.Find = Nothing
        ActionHelpers.Find.FindText1 = "前回"
        OnShow(Of FindDialog)(Sub(d)
                                  d.CboFnd1.Text = "山田"
                                  d.BtnOk1.PerformClick()
                              End Sub)
        AppForms.aZzb_Aaa("fnd1")
        With ActionHelpers.Find
            Assert.That({ .IsEntered, .FindText1, .FindText2}, [Is].EqualTo({CObj(True), "山田", "前回"}))
        End With
    End Sub

    <Test>
    Public Sub WrongPasswordIsRefusedWithItsMessage()
        FormUtil.o0App.qPwd = "right"
        Dim qShown As String = ""
        OnShow(Of PasswordDialog)(Sub(d)
                                      Assert.That(d.TxtPwd1.PasswordChar, [Is].EqualTo("*"c))
                                      d.TxtPwd1.Text = "wrong"
                                      d.BtnOk1.PerformClick()
                                  End Sub)
        OnShow(Of MessageForm)(Sub(m)
                                   qShown = m.LblMsg1.Text
                                   m.BtnAns1.PerformClick()
                               End Sub)
        Using oMnu As New MainMenuForm
            RunPrivate(oMnu, "aFst_Pwd")
        End Using
        Assert.That(qShown, [Is].EqualTo("パスワードが異なります。"))
        ' Cancelled: "" and nothing else happens.
        Dim bChk As Boolean = True
        OnShow(Of PasswordDialog)(Sub(d) d.BtnCan1.PerformClick())
        Assert.That(AaxDatabase.My.MyProject.Forms.PasswordDialog.q_Pwd("m", "t", "", bChk), [Is].EqualTo(""))
        Assert.That(bChk, [Is].False)
    End Sub

    <Test>
    Public Sub GroupSettingsSaveTheNamesToTheGroupFile()
        Dim qTmp As String = Path.Combine(Path.GetTempPath(), "dlg" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(qTmp)
        ReDim FormUtil.o0GrpA(1000)
        ActionHelpers.o1Max.GroupLimit = 2
        With FormUtil.o0App : .nKndPay = 0 : .nKndEdi = 1 : .qFolDatF = qTmp : .nGrpNow = 1 : End With
        Try
            OnShow(Of GroupSettingsDialog)(Sub(d)
                                               d.DgvGrp1.Rows(1).Cells(1).Value = "得意先"
                                               d.BtnSve1.PerformClick()
                                           End Sub)
            OnShow(Of MessageForm)(Sub(m) m.BtnAns1.PerformClick())
            Using oMnu As New MainMenuForm
                RunPrivate(oMnu, "BtnGrx1_Click", New Object() {Nothing, EventArgs.Empty})
            End Using
            FormUtil.o0GrpA(2).qGrp = ""
            Assert.That(FormUtil.b_GrpLod(qTmp & "kob7x.grp", False, 0, ""), [Is].True)
            Assert.That(FormUtil.o0GrpA(2).qGrp, [Is].EqualTo("得意先"))
        Finally
            Directory.Delete(qTmp, True)
        End Try
    End Sub

    <Test>
    Public Sub ConditionSearchPicksAnItemOfTheEightySixAndItsCondition()
        Dim nItmS As Integer = 0
        Using oSch As New ConditionSearchForm
            OnShow(Of ItemSelectDialog)(Sub(d)
                                            nItmS = d.LstSel1.Items.Count
                                            d.LstSel1.SelectedIndex = 77
                                            d.BtnOk1.PerformClick()
                                        End Sub)
            RunPrivate(oSch, "aSch_Btn", New Object() {3, 1})
            OnShow(Of ConditionDialog)(Sub(d)
                                           d.TxtCon1.Text = "山田"
                                           d.BtnOk1.PerformClick()
                                       End Sub)
            RunPrivate(oSch, "aSch_Btn", New Object() {5, 1})
            Assert.That(nItmS, [Is].EqualTo(86))
            Assert.That(SpreadReader.qXss_GetTxt(oSch.ResultSpread, 2, 1), [Is].EqualTo("覚書入力"))
            Assert.That(SpreadReader.qXss_GetTxt(oSch.ResultSpread, 4, 1), Does.Contain("山田"))
            Assert.That(SpreadReader.qXss_GetTxt(oSch.ResultSpread, 9, 1), [Is].EqualTo("101"))
        End Using
    End Sub

    <Test>
    Public Sub TheWindowBehindADialogKeepsItsButtonsEnabled()
        ' The list's filter button is read while the condition search is open (LoadAasSheet).
        Dim bEnb As Boolean = False
        Using oWin As New CustomerListForm
            oWin.Show()
            oWin.BtnFlt1.Enabled = True
            OnShow(Of VersionDialog)(Sub(d)
                                         bEnb = oWin.BtnFlt1.Enabled
                                         d.Close()
                                     End Sub)
            AppForms.aZzb_Aaa("ver1")
        End Using
        Assert.That(bEnb, [Is].True)
    End Sub

End Class
