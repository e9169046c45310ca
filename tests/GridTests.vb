Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

<TestFixture>
Public Class GridTests

    ''' <summary>開いた MessageForm に「はい」「ＯＫ」で答え続ける（テストの間だけ）</summary>
    Private Shared Function oAutoYes() As Timer
        ' A Windows Forms Timer ticks on the UI thread, so it still fires while a modal dialog's
        ' message loop runs.
        Dim oTmr As New Timer With {.Interval = 100}
        AddHandler oTmr.Tick,
            Sub()
                ' The forms are copied with ToList first, since pressing a button can close a form
                ' and change Application.OpenForms during the loop.
                For Each oFrm In Application.OpenForms.OfType(Of MessageForm).ToList
                    Dim oBtn = oFrm.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.StartsWith("はい") OrElse b.Text.StartsWith("ＯＫ"))
                    If oBtn IsNot Nothing AndAlso oFrm.Visible Then oBtn.PerformClick()
                Next
            End Sub
        oTmr.Start()
        Return oTmr
    End Function

    Private Shared Function oOpenSearch() As ConditionSearchForm
        ' Search state is reset before the form is made. DoEvents after Show lets the form finish
        ' loading before the test reads the grid.
        ActionHelpers.ResetSearchState()
        Dim oFrm As New ConditionSearchForm
        oFrm.Show()
        Application.DoEvents()
        Return oFrm
    End Function

    ''' <summary>条件の行（項目番号・内容1・内容2・条件番号）を 画面の隠し列に</summary>
    Private Shared Sub aSetRow(oFrm As ConditionSearchForm, nRow As Integer, qClp As String)
        SpreadReader.aXss_SetClp(oFrm.ResultSpread, 6, nRow, 9, nRow, qClp, False, True)
    End Sub

    Private Shared Sub aRunSetDat(oFrm As ConditionSearchForm)
        ' aSch_SetDat is private, so it is invoked on the instance by reflection.
        GetType(ConditionSearchForm).GetMethod("aSch_SetDat", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oFrm, Nothing)
    End Sub

    <Test>
    Public Sub ConditionSearchTurnsGridRowsIntoWhereClause()
        Dim oFrm = oOpenSearch()
        Try
            Assert.That(oFrm.ResultSpread.ActiveSheet.RowCount, [Is].EqualTo(16))
            aSetRow(oFrm, 1, "2" & vbTab & "山田" & vbTab & vbTab & "101")
            aSetRow(oFrm, 2, "38" & vbTab & vbTab & vbTab)      ' 条件のまだない日付の行は 条件にならない
            aSetRow(oFrm, 3, "37" & vbTab & "2018/01/01" & vbTab & "2018/12/31" & vbTab & "201")
            aSetRow(oFrm, 4, "49" & vbTab & "100" & vbTab & "5000.5" & vbTab & "301")
            aSetRow(oFrm, 5, "61" & vbTab & vbTab & vbTab & "401")
            aRunSetDat(oFrm)
            ' Row 1 gives a LIKE with % on both sides. Row 3 gives a BETWEEN of the dates as
            ' numbers, row 4 a numeric BETWEEN keeping 5000.5, and row 5 with code 401 a field
            ' equal to True. Row 2 adds nothing.
            Assert.That(ActionHelpers.SearchData.Sql, [Is].EqualTo(
                " WHERE [qStr02] LIKE'%山田%' AND [nDte01] BETWEEN 20180101 AND 20181231" &
                " AND [dNum01] BETWEEN 100 AND 5000.5 AND [bChk01]=True"))

            ' OR で結び、空の行は飛ばす。条件を消した行は 条件にならない
            oFrm.OrRadio.Checked = True
            ' Clearing columns 6 to 9 of rows 4 and 5 removes those two conditions.
            SpreadReader.aXss_Cls(oFrm.ResultSpread, 6, 4, 9, 5, True)
            aRunSetDat(oFrm)
            Assert.That(ActionHelpers.SearchData.Sql, [Is].EqualTo(
                " WHERE [qStr02] LIKE'%山田%' OR [nDte01] BETWEEN 20180101 AND 20181231"))
            ' The OR choice also shows in SearchData.bAnd as False.
            Assert.That(ActionHelpers.SearchData.bAnd, [Is].False)
        Finally
            oFrm.Close()
            ActionHelpers.ResetSearchState()
        End Try
    End Sub

    <Test>
    Public Sub ConditionSearchPatternSaveAndLoadRoundTripsTheGrid()
        Dim oFrm = oOpenSearch()
        Dim oTmr = oAutoYes()
        ' q_AppPth builds the path with "\", so the separator is replaced before deletion.
        Dim qPth = FormUtil.q_AppPth(True) & FormUtil.q_FilNmePtn(1)
        Try
            aSetRow(oFrm, 2, "2" & vbTab & "山田" & vbTab & vbTab & "101")
            SpreadReader.aXss_SetClp(oFrm.ResultSpread, 2, 2, 4, 2, "氏名" & vbTab & vbTab & "山田 を含む", False, True)
            ' The whole 9-by-16 grid is captured before saving, including the display text put in
            ' columns 2 to 4.
            Dim qClp = SpreadReader.qXss_GetClp(oFrm.ResultSpread, 1, 1, 9, 16, False)
            ' BtnReg1 saves and BtnCll1 loads. Their confirmations are answered by the timer.
            oFrm.BtnReg1.PerformClick()
            SpreadReader.aXss_Cls(oFrm.ResultSpread, 1, 1, 9, 16, True)
            Assert.That(SpreadReader.qXss_GetTxt(oFrm.ResultSpread, 4, 2), [Is].EqualTo(""))
            oFrm.BtnCll1.PerformClick()
            Assert.That(SpreadReader.qXss_GetClp(oFrm.ResultSpread, 1, 1, 9, 16, False), [Is].EqualTo(qClp))
            Assert.That(SpreadReader.qXss_GetTxt(oFrm.ResultSpread, 4, 2), [Is].EqualTo("山田 を含む"))
        Finally
            oTmr.Dispose()
            oFrm.Close()
            IO.File.Delete(qPth.Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Try
    End Sub

    <Test>
    Public Sub HistoryTotalsRunDownToTheLastAmount()
        AppForms.o1FrmAah1 = New HistoryForm
        Try
            With AppForms.o1FrmAah1
                .XssAah1.ActiveSheet.ColumnCount = 8
                .XssAah1.ActiveSheet.RowCount = 5
                ' Column 8 starts as 9 in all five rows so that cells left untouched can be seen.
                SpreadReader.aXss_SetClp(.XssAah1, 8, 1, 8, 5, "9" & vbCrLf & "9" & vbCrLf & "9" & vbCrLf & "9" & vbCrLf & "9", False, True)
                SpreadReader.aXss_SetClp(.XssAah1, 7, 1, 7, 5, "100" & vbCrLf & vbCrLf & "50", False, True)
                ' Amounts in column 7 run down into column 8: 100, then an empty amount keeps 100,
                ' then 50 gives 150. With False the rows after the last amount keep their 9; with
                ' True they are cleared.
                ActionHelpers.aZzc_AahSum(False)
                Assert.That(SpreadReader.qXss_GetClp(.XssAah1, 8, 1, 8, 5, False),
                            [Is].EqualTo("100" & vbCrLf & "100" & vbCrLf & "150" & vbCrLf & "9" & vbCrLf & "9"))
                ActionHelpers.aZzc_AahSum(True)
                Assert.That(SpreadReader.qXss_GetClp(.XssAah1, 8, 1, 8, 5, False),
                            [Is].EqualTo("100" & vbCrLf & "100" & vbCrLf & "150" & vbCrLf & vbCrLf))
            End With
        Finally
            ' The form is disposed and the shared reference cleared so no other test sees it.
            AppForms.o1FrmAah1.Dispose()
            AppForms.o1FrmAah1 = Nothing
        End Try
    End Sub

End Class
