' Persists record data and settings: it inserts a new TblAax row from an AaxStr, checks whether a
' field value is already held by another record, updates one record or the checked rows of a
' spreadsheet, replaces the fixed-key rows of TblHed and TblIni, and writes local options to a
' text file. Each database method follows the same path: it builds the file path, opens it with
' AccessDatabase.bMdb_Open, runs its statements inside one OleDb transaction, commits and closes.
' Only after all of that does it set its result to True. On any exception the Err number and
' description go back through the ByRef nRetErr/qRetErr pair, and a second Try rolls back whatever
' was not committed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module AaxRecordLoader
    ''' <summary>
    ''' Inserts one new TblAax row keyed by qIdz, with every other column copied from oAax into the
    ''' current group's data file. Two strings grow in step, qFldNme holding the column list and
    ''' qFldTxt the matching values. Text values become "?" placeholders whose parameters are added
    ''' to cm in the same order. Numbers and flags are written into the SQL as literal text. Returns
    ''' True only when open, insert, commit and close all succeed.
    ''' </summary>
    Private Function CreateTemplateRecord(ByVal qIdz As String, ByVal oAax As AaxStr, _
                   Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        '-------------------------------------------------------------------------------
        '       連番→最新テンプレートファイル
        '       return bSts
        '-------------------------------------------------------------------------------
        CreateTemplateRecord = False
        Dim qFilOld As String = ""
        Dim sql As String = ""
        Dim qFldNme As String = ""
        Dim qFldTxt As String = ""
        Dim tr As OleDb.OleDbTransaction
        ' The path is the data folder plus the "bas" file name for the current group nGrpNow, the
        ' same file that CheckDuplicateValue, UpdateRecord and SaveChangedRows use.
        qFilOld = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)
        ' tr stays Nothing until the transaction is begun, and the cleanup block after the main
        ' Try depends on that.
        tr = Nothing
        '***************************************************************************
        Dim cn As New OleDb.OleDbConnection
        Try
            Dim cm As New OleDb.OleDbCommand
            With cn
                ' On an open failure bMdb_Open has already filled nRetErr/qRetErr, and Exit Try
                ' leaves the result False.
                If Not AccessDatabase.bMdb_Open(cn, qFilOld, "<db-password>", nRetErr, qRetErr) Then Exit Try
                With cm
                    .Connection = cn
                    '-----------------------------------------------------------------------
                    '   Aax
                    '-----------------------------------------------------------------------
                    qFldNme = "[qIdz]" : qFldTxt = AddTextParameter(cm, qIdz)
                    '
                    qFldNme += ",[qStr01]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr01) : qFldNme += ",[qStr02]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr02) : qFldNme += ",[qStr03]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr03) : qFldNme += ",[qStr04]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr04) : qFldNme += ",[qStr05]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr05) : qFldNme += ",[qStr06]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr06) : qFldNme += ",[qStr07]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr07) : qFldNme += ",[qStr08]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr08) : qFldNme += ",[qStr09]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr09) : qFldNme += ",[qStr10]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr10) : qFldNme += ",[qStr11]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr11) : qFldNme += ",[qStr12]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr12) : qFldNme += ",[qStr13]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr13) : qFldNme += ",[qStr14]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr14) : qFldNme += ",[qStr15]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr15) : qFldNme += ",[qStr16]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr16) : qFldNme += ",[qStr17]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr17) : qFldNme += ",[qStr18]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr18) : qFldNme += ",[qStr19]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr19) : qFldNme += ",[qStr20]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr20) : qFldNme += ",[qStr21]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr21) : qFldNme += ",[qStr22]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr22) : qFldNme += ",[qStr23]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr23) : qFldNme += ",[qStr24]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr24) : qFldNme += ",[qStr25]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr25) : qFldNme += ",[qStr26]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr26) : qFldNme += ",[qStr27]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr27) : qFldNme += ",[qStr28]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr28) : qFldNme += ",[qStr29]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr29) : qFldNme += ",[qStr30]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr30) : qFldNme += ",[qStr31]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr31) : qFldNme += ",[qStr32]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr32) : qFldNme += ",[qStr33]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr33) : qFldNme += ",[qStr34]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr34) : qFldNme += ",[qStr35]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr35) : qFldNme += ",[qStr36]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStr36)
                    '
                    qFldNme += ",[qClpStr]" : qFldTxt += "," & AddTextParameter(cm, oAax.qClpStr)
                    ' OleDb parameters are bound by position, not name, so the order of the
                    ' AddTextParameter calls is the order in which the "?" markers receive values.
                    ' Moving a text column without moving its call along with it would shift every
                    ' later text value into the wrong column.
                    qFldNme += ",[qStrX]" : qFldTxt += "," & AddTextParameter(cm, oAax.qStrX)
                    ' Numeric values are inlined through ToString and add no parameter, so they
                    ' can sit between text columns without disturbing the placeholder order.
                    qFldNme += ",[nDte01]" : qFldTxt += "," & oAax.DateNumber01.ToString
                    '
                    qFldNme += ",[nDte02]" : qFldTxt += "," & oAax.DateNumber02.ToString
                    qFldNme += ",[nDte03]" : qFldTxt += "," & oAax.DateNumber03.ToString
                    qFldNme += ",[nDte04]" : qFldTxt += "," & oAax.DateNumber04.ToString
                    qFldNme += ",[nDte05]" : qFldTxt += "," & oAax.DateNumber05.ToString
                    qFldNme += ",[nDte06]" : qFldTxt += "," & oAax.DateNumber06.ToString
                    qFldNme += ",[nDte07]" : qFldTxt += "," & oAax.DateNumber07.ToString
                    qFldNme += ",[nDte08]" : qFldTxt += "," & oAax.DateNumber08.ToString
                    qFldNme += ",[nDte09]" : qFldTxt += "," & oAax.DateNumber09.ToString
                    qFldNme += ",[nDte10]" : qFldTxt += "," & oAax.DateNumber10.ToString
                    qFldNme += ",[nDte11]" : qFldTxt += "," & oAax.DateNumber11.ToString
                    qFldNme += ",[nDte12]" : qFldTxt += "," & oAax.DateNumber12.ToString
                    '
                    qFldNme += ",[qDte01]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText01)
                    qFldNme += ",[qDte02]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText02)
                    qFldNme += ",[qDte03]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText03)
                    qFldNme += ",[qDte04]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText04)
                    qFldNme += ",[qDte05]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText05)
                    qFldNme += ",[qDte06]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText06)
                    qFldNme += ",[qDte07]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText07)
                    qFldNme += ",[qDte08]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText08)
                    qFldNme += ",[qDte09]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText09)
                    qFldNme += ",[qDte10]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText10)
                    qFldNme += ",[qDte11]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText11)
                    qFldNme += ",[qDte12]" : qFldTxt += "," & AddTextParameter(cm, oAax.DateText12)
                    '
                    qFldNme += ",[qClpDte]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardDate)
                    qFldNme += ",[qDteX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareDate)
                    '
                    qFldNme += ",[dNum01]" : qFldTxt += "," & oAax.dNum01.ToString
                    '
                    qFldNme += ",[dNum02]" : qFldTxt += "," & oAax.dNum02.ToString
                    ' Each dNum value's ToString text goes into the SQL as is, so it must read as
                    ' a number the database accepts: a value of 1234.5 appends ",1234.5".
                    qFldNme += ",[dNum03]" : qFldTxt += "," & oAax.dNum03.ToString
                    qFldNme += ",[dNum04]" : qFldTxt += "," & oAax.dNum04.ToString
                    qFldNme += ",[dNum05]" : qFldTxt += "," & oAax.dNum05.ToString
                    qFldNme += ",[dNum06]" : qFldTxt += "," & oAax.dNum06.ToString
                    qFldNme += ",[dNum07]" : qFldTxt += "," & oAax.dNum07.ToString
                    qFldNme += ",[dNum08]" : qFldTxt += "," & oAax.dNum08.ToString
                    qFldNme += ",[dNum09]" : qFldTxt += "," & oAax.dNum09.ToString
                    qFldNme += ",[dNum10]" : qFldTxt += "," & oAax.dNum10.ToString
                    qFldNme += ",[dNum11]" : qFldTxt += "," & oAax.dNum11.ToString
                    qFldNme += ",[dNum12]" : qFldTxt += "," & oAax.dNum12.ToString
                    '
                    qFldNme += ",[qClpNum]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardAmount)
                    qFldNme += ",[qNumX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareAmount)
                    '
                    qFldNme += ",[bChk01]" : qFldTxt += "," & oAax.Flag01.ToString
                    '
                    qFldNme += ",[bChk02]" : qFldTxt += "," & oAax.Flag02.ToString
                    ' Flag text is also inlined; a Boolean True appends ",True" to the values
                    ' list.
                    qFldNme += ",[bChk03]" : qFldTxt += "," & oAax.Flag03.ToString
                    qFldNme += ",[bChk04]" : qFldTxt += "," & oAax.Flag04.ToString
                    qFldNme += ",[bChk05]" : qFldTxt += "," & oAax.Flag05.ToString
                    qFldNme += ",[bChk06]" : qFldTxt += "," & oAax.Flag06.ToString
                    qFldNme += ",[bChk07]" : qFldTxt += "," & oAax.Flag07.ToString
                    qFldNme += ",[bChk08]" : qFldTxt += "," & oAax.Flag08.ToString
                    qFldNme += ",[bChk09]" : qFldTxt += "," & oAax.Flag09.ToString
                    qFldNme += ",[bChk10]" : qFldTxt += "," & oAax.Flag10.ToString
                    qFldNme += ",[bChk11]" : qFldTxt += "," & oAax.Flag11.ToString
                    qFldNme += ",[bChk12]" : qFldTxt += "," & oAax.Flag12.ToString
                    '
                    qFldNme += ",[qClpChk]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardFlag)
                    qFldNme += ",[qChkX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareFlag)
                    '
                    qFldNme += ",[qClpObo1]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardOption1)
                    qFldNme += ",[qClpObo2]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardOption2)
                    qFldNme += ",[qOboX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareOption)
                    '
                    qFldNme += ",[nXpdRowS]" : qFldTxt += "," & oAax.nXpdRowS.ToString
                    qFldNme += ",[qClpXpdStr]" : qFldTxt += "," & AddTextParameter(cm, oAax.qClpXpdStr)
                    qFldNme += ",[qClpXpdDte]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardExpandDate)
                    qFldNme += ",[qClpXpdNum]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardExpandAmount)
                    qFldNme += ",[qClpXpdChk]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardExpandFlag)
                    qFldNme += ",[qXpdX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareExpand)
                    '
                    qFldNme += ",[qAabX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareAab)
                    ' Column nAahChkS is filled from SummaryFlagCount, whose name differs from the
                    ' column's, so this pairing must be kept if either side is renamed.
                    qFldNme += ",[nAahRowS]" : qFldTxt += "," & oAax.nAahRowS.ToString
                    qFldNme += ",[nAahChkS]" : qFldTxt += "," & oAax.SummaryFlagCount.ToString
                    qFldNme += ",[nAahDteLast]" : qFldTxt += "," & oAax.nAahDteLast.ToString
                    qFldNme += ",[qAahDteLast]" : qFldTxt += "," & AddTextParameter(cm, oAax.qAahDteLast)
                    qFldNme += ",[dAahSum]" : qFldTxt += "," & oAax.dAahSum.ToString
                    '
                    qFldNme += ",[qClpAahChk]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardSummaryFlag)
                    qFldNme += ",[qClpAahDte]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardSummaryDate)
                    qFldNme += ",[qClpAahStr1]" : qFldTxt += "," & AddTextParameter(cm, oAax.qClpAahStr1)
                    qFldNme += ",[qClpAahStr2]" : qFldTxt += "," & AddTextParameter(cm, oAax.qClpAahStr2)
                    qFldNme += ",[qClpAahStr3]" : qFldTxt += "," & AddTextParameter(cm, oAax.qClpAahStr3)
                    qFldNme += ",[qClpAahStr4]" : qFldTxt += "," & AddTextParameter(cm, oAax.qClpAahStr4)
                    qFldNme += ",[qClpAahNum]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardSummaryAmount)
                    qFldNme += ",[qClpAahSum]" : qFldTxt += "," & AddTextParameter(cm, oAax.ClipboardSummaryTotal)
                    qFldNme += ",[qClpAahX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareClipboardSummary)
                    qFldNme += ",[qAahX]" : qFldTxt += "," & AddTextParameter(cm, oAax.SpareSummary)
                    '
                    qFldNme += ",[bExtX]" : qFldTxt += ",False"
                    qFldNme += ",[nExtX]" : qFldTxt += ",0"
                    qFldNme += ",[jExtX]" : qFldTxt += ",0"
                    qFldNme += ",[qExt]" : qFldTxt += ",''"
                    qFldNme += ",[qExtX]" : qFldTxt += ",''"
                    '
                    qFldNme += ",[nUpdDte]" : qFldTxt += "," & FormUtil.n_Dte("now").ToString
                    qFldNme += ",[nUpdTme]" : qFldTxt += "," & FormUtil.n_Tme("now").ToString
                    qFldNme += ",[qUpdDte]" : qFldTxt += ",'" & FormUtil.q_Dte(-1, False, 11) & "'"
                    '
                    sql = "(" & qFldNme & ") VALUES (" & qFldTxt & ")"
                    '
                    .CommandText = "INSERT INTO TblAax " & sql & ";"
                    ' The finished statement has the shape INSERT INTO TblAax
                    ' ([qIdz],[qStr01],...,[qUpdDte]) VALUES (?,?,...,'...'); with one parameter
                    ' per "?".
                    .CommandType = CommandType.Text
                    '
                    tr = cn.BeginTransaction
                    ' The transaction begins only after the SQL is fully built, so an exception
                    ' while building leaves tr Nothing.
                    .Transaction = tr
                    .ExecuteNonQuery()
                    ' Commit happens before bMdb_Close. If the close then fails, the inserted row
                    ' stays committed even though the function returns False.
                    tr.Commit()
                    .Dispose()
                End With
                If Not AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) Then Exit Try
            End With
            CreateTemplateRecord = True
        Catch ex As Exception
            ' Inside a VB Catch the Err object reflects the caught exception, so its number and
            ' description are what the caller receives.
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
        ' Rolls back unless the function succeeded, then disposes. When tr is Nothing or already
        ' committed, the call throws and the empty Catch absorbs it, so this cleanup never raises.
        Try
            With tr
                If Not CreateTemplateRecord Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        ' Runs on every path, including after a failed open; Close on an OleDbConnection that is
        ' not open does nothing.
        cn.Close()
    End Function
    ''' <summary>
    ''' Adds one positional parameter to cm and returns the "?" marker that the caller splices into
    ''' its SQL at the matching position. A Nothing string is stored as "", so the column gets empty
    ''' text. For example, qStr03 = Nothing adds "" and returns "?".
    ''' </summary>
    Private Function AddTextParameter(ByVal cm As OleDb.OleDbCommand, ByVal qVal As String) As String
        cm.Parameters.AddWithValue("?", If(qVal, ""))
        Return "?"
    End Function
    ''' <summary>
    ''' Checks whether any other TblAax record already holds, in the qStr column chosen by nHedNot,
    ''' the value shown in row nHedNot-1 of the XssAab1 sheet. The header and value texts read from
    ''' that row are handed back through qRetHed and qRetSme, and bRetSme becomes True on a match.
    ''' The return value reports only that the query ran, not whether a duplicate was found.
    ''' </summary>
    Private Function CheckDuplicateValue(ByVal nHedNot As Integer, _
                    ByRef bRetSme As Boolean, ByRef qRetHed As String, ByRef qRetSme As String, _
                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '-------------------------------------------------------------------------------
        '       検索設定チェック
        '       return bSts
        '-------------------------------------------------------------------------------
        CheckDuplicateValue = False
        Dim qIdz As String = ""
        Dim qFilSrc As String = ""
        Dim sql As String = ""
        '---------------------------------------
        qFilSrc = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)
        With AppForms.o1FrmAas1
            ' The current record's key is read from cell 0,0 of XssAas1. The query later excludes
            ' it so the record is never counted as its own duplicate.
            qIdz = SpreadReader.qXss_Idz(.XssAas1, 0, 0)
        End With
        With AppForms.o1FrmAab1.XssAab1.ActiveSheet
            ' Adding 100 turns nHedNot into a three-digit text (5 gives "105") before q_StrRit is
            ' applied with length 2, so the name lines up with the two-digit qStr01..qStr36
            ' columns written by CreateTemplateRecord, e.g. [qStr05].
            Dim qFldNot As String = "[qStr" & FormUtil.q_StrRit((nHedNot + 100).ToString, 2, 0) & "]"
            ' nHedNot counts from 1 while GetValue rows count from 0, hence the -1. Column 0
            ' supplies qRetHed and column 1 supplies qRetSme, both passed through q_Trim(3, ...).
            qRetHed = FormUtil.q_Trim(3, CStr(.GetValue(nHedNot - 1, 0)))
            qRetSme = FormUtil.q_Trim(3, CStr(.GetValue(nHedNot - 1, 1)))
            sql = qFldNot & "=?"
        End With
        ' For nHedNot = 5 this gives SELECT [qIdz] FROM TblAax WHERE [qStr05]=? AND [qIdz]<>?;
        ' with two markers bound in order.
        sql = "SELECT [qIdz] FROM TblAax WHERE " & sql & " AND [qIdz]<>?;"
        '---------------------------------------
        Dim cn As New OleDb.OleDbConnection
        Try
            Dim cm As New OleDb.OleDbCommand
            Dim rd As OleDb.OleDbDataReader
            With cn
                If Not AccessDatabase.bMdb_Open(cn, qFilSrc, "<db-password>", nRetErr, qRetErr) Then Exit Try
                '
                With cm
                    '
                    .Connection = cn
                    .CommandText = sql
                    .CommandType = CommandType.Text
                    ' Binding order matches the markers: qRetSme fills the value test and qIdz
                    ' fills the exclusion, each with Nothing turned into "".
                    .Parameters.AddWithValue("?", If(qRetSme, ""))
                    .Parameters.AddWithValue("?", If(qIdz, ""))
                    '
                    With cm
                        rd = .ExecuteReader()
                        ' One returned row is enough. bRetSme is only ever set to True here, never
                        ' reset to False, so the caller's starting value stands when nothing
                        ' matches.
                        If rd.Read() Then bRetSme = True
                        rd.Close()
                        .Dispose()
                    End With
                    If Not AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) Then Exit Try
                    '
                End With
            End With
            ' Reached only when open, query and close have all succeeded.
            CheckDuplicateValue = True
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
        cn.Close()
    End Function
    ''' <summary>
    ''' Rewrites one TblAax record in the current group's data file. The SET clause comes from
    ''' qZzf_SetSqlAax, and the key is whatever qIdz holds after that call. The key is the only
    ''' parameter on the command, so everything in the SET text must be literal SQL. Transaction and
    ''' cleanup follow CreateTemplateRecord.
    ''' </summary>
    Private Function UpdateRecord(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        '-------------------------------------------------------------------------------
        '       更新登録
        '       return bSts
        '-------------------------------------------------------------------------------
        UpdateRecord = False
        Dim qIdz As String = ""
        Dim qFilTbl As String = ""
        Dim sql As String = ""
        Dim tr As OleDb.OleDbTransaction
        qFilTbl = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)
        tr = Nothing
        '***************************************************************************
        Dim cn As New OleDb.OleDbConnection
        Try
            Dim cm As New OleDb.OleDbCommand
            With cn
                If Not AccessDatabase.bMdb_Open(cn, qFilTbl, "<db-password>", nRetErr, qRetErr) Then Exit Try
                '
                With cm
                    '
                    .Connection = cn
                    '
                    AppForms.o1FrmAaa1.Focus()
                    ' qIdz is empty before this call and is used unchanged afterwards as the WHERE
                    ' value.
                    sql = qZzf_SetSqlAax(qIdz)
                    .CommandText = "UPDATE TblAax SET " & sql & " WHERE [qIdz]=?;"
                    ' Added after the SQL is built, as the single parameter bound to the WHERE
                    ' marker.
                    .Parameters.AddWithValue("?", If(qIdz, ""))
                    .CommandType = CommandType.Text
                    tr = cn.BeginTransaction
                    .Transaction = tr
                    .ExecuteNonQuery()
                    tr.Commit()
                    .Dispose()
                    '
                End With
                ' As in CreateTemplateRecord, a close failure here comes after the commit, so the
                ' update stays even though the result is False.
                If Not AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) Then Exit Try
            End With
            UpdateRecord = True
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
        Try
            With tr
                ' Rolls back unless the function succeeded; the empty Catch absorbs the exception
                ' raised when tr is Nothing or already committed.
                If Not UpdateRecord Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        cn.Close()
    End Function
    ''' <summary>
    ''' Saves every sheet row marked by the check read with nColChk, each as its own UPDATE keyed by
    ''' the text read from that row with qXss_GetTxt.
    ''' </summary>
    Private Function SaveChangedRows(ByRef oXss As FarPoint.Win.Spread.FpSpread, _
                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '-------------------------------------------------------------------------------
        '       更新対象に登録
        '       return bSts
        '-------------------------------------------------------------------------------
        SaveChangedRows = False
        ' Sheet rows are visited by this counter from 1, the numbering that the SpreadReader calls
        ' below receive.
        Dim nRow As Integer = 0
        Dim qFilTbl As String = "", sql As String = ""
        Dim nColChk As Integer = 86
        Dim tr As OleDb.OleDbTransaction
        qFilTbl = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)
        tr = Nothing
        '***************************************************************************
        Dim cn As New OleDb.OleDbConnection
        Try
            Dim cm As New OleDb.OleDbCommand
            With cn
                If Not AccessDatabase.bMdb_Open(cn, qFilTbl, "<db-password>", nRetErr, qRetErr) Then Exit Try
                '
                With cm
                    .Connection = cn
                    '
                    tr = cn.BeginTransaction
                    .Transaction = tr
                    Dim nRowS As Integer = oXss.ActiveSheet.RowCount
                    ' Example: RowCount 3 with rows 1 and 3 checked runs two UPDATEs and one
                    ' commit. With no row checked, an empty transaction commits and the function
                    ' returns True.
                    For nRow = 1 To nRowS
                        If SpreadReader.bXss_GetChk(oXss, nColChk, nRow) Then
                            ' qZzf_SetSqlChg receives the sheet and row but not cm, so its SET
                            ' text adds no parameters and the row key remains the only one.
                            sql = qZzf_SetSqlChg(oXss, nRow)
                            .CommandText = "UPDATE TblAax SET " & sql & " WHERE [qIdz]=?;"
                            ' The same command object is reused for each row. Clearing the
                            ' parameters stops earlier rows' keys from piling up ahead of this
                            ' row's key, which would otherwise bind the wrong value to the single
                            ' marker.
                            .Parameters.Clear()
                            ' The key comes from column z1ColAasIdz of the same row, with Nothing
                            ' turned into "".
                            .Parameters.AddWithValue("?", If(SpreadReader.qXss_GetTxt(oXss, z1ColAasIdz, nRow), ""))
                            .CommandType = CommandType.Text
                            .ExecuteNonQuery()
                        End If
                    Next
                    ' Commits once, after every checked row has run.
                    tr.Commit()
                    .Dispose()
                    '
                End With
                If Not AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) Then Exit Try
            End With
            SaveChangedRows = True
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
        Try
            With tr
                If Not SaveChangedRows Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        cn.Close()
    End Function
    ''' <summary>
    ''' Replaces the TblHed row that has a fixed qIdz with a new one built from oHed by
    ''' qZzf_SetSqlHed. bCnv picks the file: True uses the temporary folder qFolTmp, otherwise the
    ''' data folder. Both paths use group index 0 rather than the current group.
    ''' </summary>
    Private Function SaveHeader(ByVal oHed As HedStr, ByVal bCnv As Boolean, _
                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '-------------------------------------------------------------------------------
        '       Hed更新登録
        '       return bSts
        '-------------------------------------------------------------------------------
        SaveHeader = False
        Dim qFilSrc As String = ""
        Dim tr As OleDb.OleDbTransaction
        Select Case bCnv
            Case True : qFilSrc = FormUtil.o0App.qFolTmp & ActionHelpers.GetFileName("bas", 0, 0)
            Case Else : qFilSrc = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", 0, 0)
        End Select
        tr = Nothing
        '***************************************************************************
        Try
            Dim cn As New OleDb.OleDbConnection
            Dim cm As New OleDb.OleDbCommand
            With cn
                ' As in the other methods, a failed open leaves nRetErr/qRetErr from bMdb_Open and
                ' the result False.
                If Not AccessDatabase.bMdb_Open(cn, qFilSrc, "<db-password>", nRetErr, qRetErr) Then Exit Try
                '
                With cm
                    .Connection = cn
                    tr = cn.BeginTransaction
                    .Transaction = tr
                    .CommandType = Data.CommandType.Text
                    '
                    Dim sql As String = qZzf_SetSqlHed(oHed)
                    ' The DELETE and the INSERT share one transaction. The inner empty Catch lets
                    ' the INSERT be tried even if the DELETE fails. If the INSERT fails after a
                    ' successful DELETE, the rollback below restores the old row.
                    Try
                        .CommandText = "DELETE FROM TblHed WHERE [qIdz]='1000000000000000';"
                        .ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                    .CommandText = "INSERT INTO TblHed" & sql & ";"
                    .ExecuteNonQuery()
                    '
                    tr.Commit()
                    .Dispose()
                    '
                End With
                ' Close comes after the commit, so a close failure leaves the new row in place but
                ' returns False.
                If Not AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) Then Exit Try
            End With
            SaveHeader = True
            '
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
        Try
            With tr
                ' Rolls back unless the function succeeded; the empty Catch absorbs the exception
                ' raised when tr is Nothing or already committed.
                If Not SaveHeader Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same delete-then-insert replacement as SaveHeader, applied to TblIni, with bCnv choosing
    ''' between the temporary folder and the data folder for group 0. The row values come from
    ''' qZzf_SetSqlIni, which takes no argument.
    ''' </summary>
    Private Function SaveIniData(ByVal bCnv As Boolean, _
                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '-------------------------------------------------------------------------------
        '       Ini更新登録
        '       return bSts
        '-------------------------------------------------------------------------------
        SaveIniData = False
        Dim qFilSrc As String = ""
        Dim tr As OleDb.OleDbTransaction
        Select Case bCnv
            Case True : qFilSrc = FormUtil.o0App.qFolTmp & ActionHelpers.GetFileName("bas", 0, 0)
            Case Else : qFilSrc = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", 0, 0)
        End Select
        tr = Nothing
        '***************************************************************************
        Try
            Dim cn As New OleDb.OleDbConnection
            Dim cm As New OleDb.OleDbCommand
            With cn
                If Not AccessDatabase.bMdb_Open(cn, qFilSrc, "<db-password>", nRetErr, qRetErr) Then Exit Try
                '
                With cm
                    .Connection = cn
                    tr = cn.BeginTransaction
                    .Transaction = tr
                    .CommandType = Data.CommandType.Text
                    '
                    Dim sql As String = qZzf_SetSqlIni()
                    ' A failing DELETE is ignored so the INSERT is still tried. A failing INSERT
                    ' makes the rollback below undo the DELETE as well.
                    Try
                        .CommandText = "DELETE FROM TblIni WHERE [qIdz]='1000000000000000';"
                        .ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                    .CommandText = "INSERT INTO TblIni" & sql & ";"
                    .ExecuteNonQuery()
                    '
                    tr.Commit()
                    .Dispose()
                    '
                End With
                If Not AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) Then Exit Try
            End With
            SaveIniData = True
            '
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
        Try
            With tr
                ' Cleanup as in SaveHeader: roll back on failure, dispose, and absorb any
                ' exception from a Nothing or committed transaction.
                If Not SaveIniData Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Writes local options to a text file in the application path, one value per line in a fixed
    ''' order, 37 lines in all, with no database or transaction involved. Anything that reads the
    ''' file back must take the lines in this same order, so adding, removing or moving a WriteLine
    ''' shifts every later value.
    ''' </summary>
    Private Function SaveLocalSettings(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        '-------------------------------------------------------------------------------
        '       Local更新登録
        '       return bSts
        '-------------------------------------------------------------------------------
        Const csb_Encod As String = "shift_jis"
        SaveLocalSettings = False
        Dim qFilTxt As String = ""
        ' The file name comes from ActionHelpers.GetFileName with "etc" and -1, placed under the
        ' path returned by q_AppPth(True).
        qFilTxt = FormUtil.q_AppPth(True) & ActionHelpers.GetFileName("etc", -1, 0)
        Try
            ' The second argument False makes the writer overwrite the file instead of appending.
            ' Text is encoded as Shift_JIS through the constant above.
            With New System.IO.StreamWriter(qFilTxt, False, System.Text.Encoding.GetEncoding(csb_Encod))

                ' Each WriteLine writes a value's text form followed by a line break. A value that
                ' itself contained a line break would move every later setting down one line.
                .WriteLine(LocalData.FolderPath)               'AaaCsvFolder
                .WriteLine(LocalData.FilePath)                 'AaaCsvFile
                '
                .WriteLine(LocalData.CheckInvoiceCopy)         'AaaChkSirCop
                .WriteLine(LocalData.bChkPaper)                'AaaChkPaper
                .WriteLine(LocalData.bChkPassive)              'AaaChkPassive
                .WriteLine(LocalData.ComboBackup)              'AaaCboBak
                .WriteLine(LocalData.CheckSkyMdb)              'AaaChkSky
                .WriteLine(LocalData.CheckSkyTemplate)         'bChkSkyTpl
                '
                .WriteLine(LocalData.ClipboardAasWidth)
                .WriteLine(LocalData.ClipboardAabWidth)
                .WriteLine(LocalData.ClipboardAahWidth)
                .WriteLine(LocalData.ClipboardExpandWidth)
                .WriteLine(LocalData.ClipboardMasWidth)
                '
                .WriteLine(LocalData.ImportHeader)
                .WriteLine(LocalData.PrefixKind)
                .WriteLine(LocalData.MasterFuzzy)
                .WriteLine(LocalData.MasterLearn)
                .WriteLine(LocalData.bMasDel)
                .WriteLine(LocalData.ComboMarkField)
                .WriteLine(LocalData.ComboMarkDate)
                .WriteLine(LocalData.bAddHed)
                .WriteLine(LocalData.bExpHst)
                .WriteLine(LocalData.bExpUpd)
                .WriteLine(LocalData.SortField1)
                .WriteLine(LocalData.SortOrder1)
                .WriteLine(LocalData.SortField2)
                .WriteLine(LocalData.SortOrder2)
                .WriteLine(LocalData.SortField3)
                .WriteLine(LocalData.SortOrder3)
                .WriteLine(LocalData.SortFieldHeader)
                .WriteLine(LocalData.SortOrderHeader)
                '
                .WriteLine(LocalData.PrintChanged)
                .WriteLine(LocalData.bPrnMono)
                .WriteLine(LocalData.bPrvCustom)
                .WriteLine(LocalData.dPrvZoom)
                .WriteLine(LocalData.PreviewSmooth)
                .WriteLine(LocalData.bPrvMono)
                '
                .Close() : .Dispose()
            End With
            SaveLocalSettings = True
        Catch ex As Exception
            ' If creating the writer or any WriteLine throws, the function returns False with the
            ' Err number and description.
            nRetErr = Err.Number : qRetErr = Err.Description
            Exit Try
        End Try
    End Function
End Module
