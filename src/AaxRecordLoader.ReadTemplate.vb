' Loads one TblAax row, chosen by its qIdz key, from an Access database read through OleDb, and
' copies it into an AaxStr record. The database path is built from ActionHelpers, the connection
' is opened and closed through AccessDatabase.bMdb_Open and bMdb_Close, and between them a single
' parameterised query fills the record column by column. The Boolean result reports success, while
' the error number and text go back through the optional ByRef arguments. Any exception raised
' during the read is caught and turned into a False result.
Imports System.Data.OleDb

 
Partial Module AaxRecordLoader

    ''' <summary>
    ''' Fills oRetAax from the row whose qIdz equals the given id. oRetAax is ByRef, so the copied
    ''' values reach the caller even if AaxStr is a value type. It returns True when open, query and
    ''' close all succeed, and also when no row matches; in that case oRetAax keeps whatever the
    ''' caller passed in.
    ''' </summary>
    Private Function bZzf_NewTpl1(ByVal qIdz As String, ByRef oRetAax As AaxStr, Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        ' Starting at False means every early Exit Function below reports failure without setting
        ' the result again.
        bZzf_NewTpl1 = False

        Dim qMdb1Fln As String = ""
        Dim qSqlStr As String = ""


        ' The folder and the file name are joined as they are, with no separator added between
        ' them.
        qMdb1Fln = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", -1, 0)
        ' OleDb binds "?" placeholders by position, not by name, so this single placeholder takes
        ' the first and only parameter added below.
        qSqlStr = "SELECT * FROM TblAax WHERE [qIdz]=?;"

        Dim cn As New OleDbConnection
        Try
            Dim cmd As New OleDbCommand
            Dim rd As OleDbDataReader = Nothing

            ' When opening fails, the function returns False and nRetErr and qRetErr are left as
            ' bMdb_Open set them.
            If AccessDatabase.bMdb_Open(cn, qMdb1Fln, "YOUR_DATABASE_PASSWORD", nRetErr, qRetErr) = False Then Exit Function

            With cmd
                .Connection = cn
                .CommandText = qSqlStr
                .CommandType = CommandType.Text
                ' If turns a Nothing id into an empty string, so the parameter is never null. A
                ' Nothing id therefore matches only rows whose qIdz is an empty string.
                .Parameters.AddWithValue("?", If(qIdz, ""))
                rd = .ExecuteReader()

                ' Only the first matching row is read; if several rows share the id, the others
                ' are ignored. CStr on a NULL column throws, which sends control to the Catch and
                ' gives a False result.
                If rd.Read Then
                    ' TrimEnd strips trailing blanks, so a stored "abc   " comes back as "abc".
                    oRetAax.qStr01 = CStr(rd("qStr01")).TrimEnd
                    oRetAax.qStr02 = CStr(rd("qStr02")).TrimEnd
                    oRetAax.qStr03 = CStr(rd("qStr03")).TrimEnd
                    oRetAax.qStr04 = CStr(rd("qStr04")).TrimEnd
                    oRetAax.qStr05 = CStr(rd("qStr05")).TrimEnd
                    oRetAax.qStr06 = CStr(rd("qStr06")).TrimEnd
                    oRetAax.qStr07 = CStr(rd("qStr07")).TrimEnd
                    oRetAax.qStr08 = CStr(rd("qStr08")).TrimEnd
                    oRetAax.qStr09 = CStr(rd("qStr09")).TrimEnd
                    oRetAax.qStr10 = CStr(rd("qStr10")).TrimEnd
                    oRetAax.qStr11 = CStr(rd("qStr11")).TrimEnd
                    oRetAax.qStr12 = CStr(rd("qStr12")).TrimEnd
                    oRetAax.qStr13 = CStr(rd("qStr13")).TrimEnd
                    oRetAax.qStr14 = CStr(rd("qStr14")).TrimEnd
                    oRetAax.qStr15 = CStr(rd("qStr15")).TrimEnd
                    oRetAax.qStr16 = CStr(rd("qStr16")).TrimEnd
                    oRetAax.qStr17 = CStr(rd("qStr17")).TrimEnd
                    oRetAax.qStr18 = CStr(rd("qStr18")).TrimEnd
                    oRetAax.qStr19 = CStr(rd("qStr19")).TrimEnd
                    oRetAax.qStr20 = CStr(rd("qStr20")).TrimEnd
                    oRetAax.qStr21 = CStr(rd("qStr21")).TrimEnd
                    oRetAax.qStr22 = CStr(rd("qStr22")).TrimEnd
                    oRetAax.qStr23 = CStr(rd("qStr23")).TrimEnd
                    oRetAax.qStr24 = CStr(rd("qStr24")).TrimEnd
                    oRetAax.qStr25 = CStr(rd("qStr25")).TrimEnd
                    oRetAax.qStr26 = CStr(rd("qStr26")).TrimEnd
                    oRetAax.qStr27 = CStr(rd("qStr27")).TrimEnd
                    oRetAax.qStr28 = CStr(rd("qStr28")).TrimEnd
                    oRetAax.qStr29 = CStr(rd("qStr29")).TrimEnd
                    oRetAax.qStr30 = CStr(rd("qStr30")).TrimEnd
                    oRetAax.qStr31 = CStr(rd("qStr31")).TrimEnd
                    oRetAax.qStr32 = CStr(rd("qStr32")).TrimEnd
                    oRetAax.qStr33 = CStr(rd("qStr33")).TrimEnd
                    oRetAax.qStr34 = CStr(rd("qStr34")).TrimEnd
                    oRetAax.qStr35 = CStr(rd("qStr35")).TrimEnd
                    oRetAax.qStr36 = CStr(rd("qStr36")).TrimEnd

                    oRetAax.qClpStr = CStr(rd("qClpStr")).TrimEnd
                    oRetAax.qStrX = CStr(rd("qStrX")).TrimEnd

                    ' These fields and the dNum, bChk and count fields below are assigned straight
                    ' from the reader's Object values. They rely on implicit conversion, which
                    ' compiles only with Option Strict off, and a NULL value fails the conversion
                    ' and reaches the Catch.
                    oRetAax.DateNumber01 = rd("nDte01")
                    oRetAax.DateNumber02 = rd("nDte02")
                    oRetAax.DateNumber03 = rd("nDte03")
                    oRetAax.DateNumber04 = rd("nDte04")
                    oRetAax.DateNumber05 = rd("nDte05")
                    oRetAax.DateNumber06 = rd("nDte06")
                    oRetAax.DateNumber07 = rd("nDte07")
                    oRetAax.DateNumber08 = rd("nDte08")
                    oRetAax.DateNumber09 = rd("nDte09")
                    oRetAax.DateNumber10 = rd("nDte10")
                    oRetAax.DateNumber11 = rd("nDte11")
                    oRetAax.DateNumber12 = rd("nDte12")

                    oRetAax.DateText01 = CStr(rd("qDte01")).TrimEnd
                    oRetAax.DateText02 = CStr(rd("qDte02")).TrimEnd
                    oRetAax.DateText03 = CStr(rd("qDte03")).TrimEnd
                    oRetAax.DateText04 = CStr(rd("qDte04")).TrimEnd
                    oRetAax.DateText05 = CStr(rd("qDte05")).TrimEnd
                    oRetAax.DateText06 = CStr(rd("qDte06")).TrimEnd
                    oRetAax.DateText07 = CStr(rd("qDte07")).TrimEnd
                    oRetAax.DateText08 = CStr(rd("qDte08")).TrimEnd
                    oRetAax.DateText09 = CStr(rd("qDte09")).TrimEnd
                    oRetAax.DateText10 = CStr(rd("qDte10")).TrimEnd
                    oRetAax.DateText11 = CStr(rd("qDte11")).TrimEnd
                    oRetAax.DateText12 = CStr(rd("qDte12")).TrimEnd

                    ' The date, amount, flag and option groups each end with a Clipboard text
                    ' column and a Spare text column, read in the same trimmed way as the string
                    ' columns.
                    oRetAax.ClipboardDate = CStr(rd("qClpDte")).TrimEnd
                    oRetAax.SpareDate = CStr(rd("qDteX")).TrimEnd

                    oRetAax.dNum01 = rd("dNum01")
                    oRetAax.dNum02 = rd("dNum02")
                    oRetAax.dNum03 = rd("dNum03")
                    oRetAax.dNum04 = rd("dNum04")
                    oRetAax.dNum05 = rd("dNum05")
                    oRetAax.dNum06 = rd("dNum06")
                    oRetAax.dNum07 = rd("dNum07")
                    oRetAax.dNum08 = rd("dNum08")
                    oRetAax.dNum09 = rd("dNum09")
                    oRetAax.dNum10 = rd("dNum10")
                    oRetAax.dNum11 = rd("dNum11")
                    oRetAax.dNum12 = rd("dNum12")

                    oRetAax.ClipboardAmount = CStr(rd("qClpNum")).TrimEnd
                    oRetAax.SpareAmount = CStr(rd("qNumX")).TrimEnd

                    oRetAax.Flag01 = rd("bChk01")
                    oRetAax.Flag02 = rd("bChk02")
                    oRetAax.Flag03 = rd("bChk03")
                    oRetAax.Flag04 = rd("bChk04")
                    oRetAax.Flag05 = rd("bChk05")
                    oRetAax.Flag06 = rd("bChk06")
                    oRetAax.Flag07 = rd("bChk07")
                    oRetAax.Flag08 = rd("bChk08")
                    oRetAax.Flag09 = rd("bChk09")
                    oRetAax.Flag10 = rd("bChk10")
                    oRetAax.Flag11 = rd("bChk11")
                    oRetAax.Flag12 = rd("bChk12")

                    oRetAax.ClipboardFlag = CStr(rd("qClpChk")).TrimEnd
                    oRetAax.SpareFlag = CStr(rd("qChkX")).TrimEnd

                    oRetAax.ClipboardOption1 = CStr(rd("qClpObo1")).TrimEnd
                    oRetAax.ClipboardOption2 = CStr(rd("qClpObo2")).TrimEnd
                    oRetAax.SpareOption = CStr(rd("qOboX")).TrimEnd

                    ' nXpdRowS is a numeric column copied without conversion; the Xpd text columns
                    ' that follow are trimmed.
                    oRetAax.nXpdRowS = rd("nXpdRowS")
                    oRetAax.qClpXpdStr = CStr(rd("qClpXpdStr")).TrimEnd
                    oRetAax.ClipboardExpandDate = CStr(rd("qClpXpdDte")).TrimEnd
                    oRetAax.ClipboardExpandAmount = CStr(rd("qClpXpdNum")).TrimEnd
                    oRetAax.ClipboardExpandFlag = CStr(rd("qClpXpdChk")).TrimEnd
                    oRetAax.SpareExpand = CStr(rd("qXpdX")).TrimEnd

                    oRetAax.SpareAab = CStr(rd("qAabX")).TrimEnd

                    ' nAahRowS, nAahChkS, nAahDteLast and dAahSum are numeric values copied as
                    ' they are; qAahDteLast is the text column of this group.
                    oRetAax.nAahRowS = rd("nAahRowS")
                    oRetAax.SummaryFlagCount = rd("nAahChkS")
                    oRetAax.nAahDteLast = rd("nAahDteLast")
                    oRetAax.qAahDteLast = CStr(rd("qAahDteLast")).TrimEnd
                    oRetAax.dAahSum = rd("dAahSum")

                    oRetAax.ClipboardSummaryFlag = CStr(rd("qClpAahChk")).TrimEnd
                    oRetAax.ClipboardSummaryDate = CStr(rd("qClpAahDte")).TrimEnd
                    oRetAax.qClpAahStr1 = CStr(rd("qClpAahStr1")).TrimEnd
                    oRetAax.qClpAahStr2 = CStr(rd("qClpAahStr2")).TrimEnd
                    oRetAax.qClpAahStr3 = CStr(rd("qClpAahStr3")).TrimEnd
                    oRetAax.qClpAahStr4 = CStr(rd("qClpAahStr4")).TrimEnd
                    oRetAax.ClipboardSummaryAmount = CStr(rd("qClpAahNum")).TrimEnd
                    oRetAax.ClipboardSummaryTotal = CStr(rd("qClpAahSum")).TrimEnd
                    oRetAax.SpareClipboardSummary = CStr(rd("qClpAahX")).TrimEnd
                    oRetAax.SpareSummary = CStr(rd("qAahX")).TrimEnd
                End If

                ' The reader must be closed before the command is disposed and the connection is
                ' closed. Inside the With block, .Dispose applies to cmd.
                rd.Close()
                .Dispose()
            End With

            ' If closing fails, the result is False even though oRetAax may already hold the
            ' copied values.
            If AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) = False Then Exit Function
        Catch x As Exception
            ' Inside a Catch, the Err object carries the number and message of the caught
            ' exception, so the caller gets them through the same out-parameters that bMdb_Open
            ' and bMdb_Close use.
            nRetErr = Err.Number
            qRetErr = Err.Description
            ' cn.Close is called whether or not the connection had been opened when the exception
            ' occurred.
            cn.Close()
            Exit Function
        End Try
        ' This line is reached only after a successful close, so True means the query ran, whether
        ' or not a row was found.
        bZzf_NewTpl1 = True
    End Function

End Module
