''' <summary>
''' Checks FormUtil and AppConfig helpers against fixed values. These cover registry write, read and
''' removal, when the weekly backup falls due, header lists, date and time conversion, SQL text
''' escaping, search matching and the Windows version gate. Tests that change o0App, AaxRecordLoader
''' state or the registry put it back in Finally, so later tests start from the same values.
''' </summary>
<TestFixture>
Public Class FormUtilTests

    <Test>
    Public Sub RegSetIsReadBackAsItWasAndRegLixRemovesIt()
        Dim oSav As FormUtil.AppStr = FormUtil.o0App
        Dim qGet As String = ""
        Try
            With FormUtil.o0App
                .nKndPay = 1 : .nKndEdi = 2 : .qNbx = "N0123" : .qPwd = "pa'ss語" : .mCntS = 12345678901L : .nGrpNow = 7
            End With
            ' aZza_RegSet writes o0App. Each value read back below goes through q_PwdDec mode 2,
            ' except "grp", which is stored as the plain text "7".
            AppConfig.aZza_RegSet()

            Assert.That(FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "sbs", qGet, 0, ""), [Is].True)
            Assert.That(FormUtil.q_PwdDec(2, qGet, False), [Is].EqualTo("1"))
            FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "knd", qGet, 0, "")
            Assert.That(FormUtil.q_PwdDec(2, qGet, False), [Is].EqualTo("2"))
            FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "nbx", qGet, 0, "")
            Assert.That(FormUtil.q_PwdDec(2, qGet, False), [Is].EqualTo("N0123"))
            ' The password is stored encoded twice (mode 1, then mode 2).
            FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "pwd", qGet, 0, "")
            Assert.That(FormUtil.q_PwdDec(1, FormUtil.q_PwdDec(2, qGet, False), False), [Is].EqualTo("pa'ss語"))
            FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "cnt", qGet, 0, "")
            ' The 11-digit count is read back through m_Cchg, so it must survive beyond Integer
            ' range.
            Assert.That(FormUtil.m_Cchg(FormUtil.q_PwdDec(2, qGet, False)), [Is].EqualTo(12345678901L))
            FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "grp", qGet, 0, "")
            Assert.That(qGet, [Is].EqualTo("7"))

            ' bZza_RegLix removes the values. Finally calls it again so a failed assertion still
            ' leaves nothing behind.
            Assert.That(AppConfig.bZza_RegLix(0, ""), [Is].True)
            ' A read of a value that is gone clears the variable it is given.
            FormUtil.b_Reg(1, AppConfig.z1AppId, "app", "nbx", qGet, 0, "")
            Assert.That(qGet, [Is].EqualTo(""))
        Finally
            FormUtil.o0App = oSav
            AppConfig.bZza_RegLix(0, "")
        End Try
    End Sub

    <Test>
    Public Sub WeeklyBackupIsDueAfterSevenDaysNotSix()
        Dim oApp As FormUtil.AppStr = FormUtil.o0App
        Dim oLcl As AaxRecordLoader.LclStr = AaxRecordLoader.LocalData
        Try
            AaxRecordLoader.LocalData.ComboBackup = 4
            ' With ComboBackup 4, a last backup seven days ago is due and one six days ago is not.
            ' q_Dte mode 11 writes the date as "yyyy/MM/dd".
            FormUtil.o0App.qCldBak = FormUtil.q_Dte(CInt(Today.AddDays(-7).ToString("yyyyMMdd")), False, 11)
            Assert.That(ActionHelpers.IsBackupDue(), [Is].True)
            FormUtil.o0App.qCldBak = FormUtil.q_Dte(CInt(Today.AddDays(-6).ToString("yyyyMMdd")), False, 11)
            Assert.That(ActionHelpers.IsBackupDue(), [Is].False)
        Finally
            FormUtil.o0App = oApp
            AaxRecordLoader.LocalData = oLcl
        End Try
    End Sub

    <Test>
    Public Sub HeaderListsLoadIntoOneBasedArrays()
        Dim oHed As AaxRecordLoader.HedStr = AaxRecordLoader.Header
        Dim bUse() As Boolean = Nothing, qNme() As String = Nothing, bIme() As Boolean = Nothing
        Dim nKta() As Integer = Nothing, bCma() As Boolean = Nothing
        Try
            ' Each list has one CRLF-ended line per entry. "x" is not a number and loads as 0.
            AaxRecordLoader.Header.ClipboardAmountKind = "2" & vbCrLf & "x" & vbCrLf
            AaxRecordLoader.Header.ClipboardAmountComma = "True" & vbCrLf & "False" & vbCrLf
            ActionHelpers.LoadHeaderArrays(3, 45, bUse, qNme, bIme, nKta, bCma)
            ' The arrays are 1-based, so the first line lands in index 1.
            Assert.That({nKta(1), nKta(2)}, [Is].EqualTo({2, 0}))
            Assert.That({bCma(1), bCma(2)}, [Is].EqualTo({True, False}))
        Finally
            AaxRecordLoader.Header = oHed
        End Try
    End Sub

    <Test>
    Public Sub RecordDatesConvertBetweenNumberAndText()
        Assert.That(FormUtil.n_Dte("2024/02/29"), [Is].EqualTo(20240229))
        Assert.That(FormUtil.n_Dte("20240229"), [Is].EqualTo(20240229))
        Assert.That(FormUtil.n_Dte(""), [Is].EqualTo(0))
        ' "now" gives today as a yyyyMMdd number, and 0 formats to an empty string.
        Assert.That(FormUtil.n_Dte("now"), [Is].EqualTo(CInt(Today.ToString("yyyyMMdd"))))
        Assert.That(FormUtil.q_Dte(20240229, False, 11), [Is].EqualTo("2024/02/29"))
        Assert.That(FormUtil.q_Dte(0, False, 11), [Is].EqualTo(""))
        ' Adding 1000000 makes a seven-digit number, so the six right-hand digits keep their
        ' leading zeros: 93015 becomes 1093015 and then "093015".
        Assert.That(FormUtil.q_StrRit((FormUtil.n_Tme("now") + 1000000).ToString, 6, 0), [Does].Match("^[0-2][0-9][0-5][0-9][0-5][0-9]$"))
    End Sub

    <Test>
    Public Sub TextForSqlAndSearchRules()
        Assert.That(FormUtil.q_RplApoDQ("O'Neil"), [Is].EqualTo("O''Neil"))
        Assert.That(FormUtil.q_RplApoDQ(DBNull.Value), [Is].EqualTo(""))
        ' Each LIKE wildcard %, _ and [ is put in brackets, and the apostrophe is doubled.
        Assert.That(FormUtil.q_SqlWld("5%_['"), [Is].EqualTo("5[%][_][[]''"))
        ' With True the match ignores width, case and the hiragana/katakana difference. With False
        ' the full-width "ＡＢＣ" does not match "abc".
        Assert.That(FormUtil.n_Instr("ＡＢＣ　ｶﾀｶﾅ", "abc　かたかな", True, 1), [Is].GreaterThan(0))
        Assert.That(FormUtil.n_Instr("ＡＢＣ", "abc", False, 1), [Is].EqualTo(0))
        Assert.That(FormUtil.n_Cchg(DBNull.Value) + FormUtil.n_Cchg("") + FormUtil.n_Cchg("abc"), [Is].EqualTo(0))
        ' j_Cchg keeps all 16 digits exactly as a Decimal.
        Assert.That(FormUtil.j_Cchg("1000000000000001"), [Is].EqualTo(1000000000000001D))
    End Sub

    <Test>
    Public Sub WindowsVersionGateReadsTheSeededValues()
        Dim qSh As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..", "stubs", "windows-registry.sh")
        Try
            ' The script is run with 26100, above the 22632 given to the gate, and the gate says
            ' False. Run again without an argument in Finally, it leaves the gate saying True.
            Process.Start("bash", """" & qSh & """ 26100").WaitForExit()
            Assert.That(FormUtil.bSrt_WinVer(10D, 11D, 10240, 22632, "", "", False, ""), [Is].False)
        Finally
            Process.Start("bash", """" & qSh & """").WaitForExit()
        End Try
        Assert.That(FormUtil.bSrt_WinVer(10D, 11D, 10240, 22632, "", "", False, ""), [Is].True)
    End Sub

End Class
