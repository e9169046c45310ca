' Reorders slot values within rows of the TblAax table in an Access database, then refreshes the
' four qClp text columns of each row. SaveRecordChanges opens the database and starts one
' transaction. For every requested qIdz it reads the row, asks ReadColumnValue for each moved
' slot's target column name and source value, and sends one parameterised UPDATE. It then reads
' the row again inside the same transaction, passes it to TryBuildRecordText and writes the four
' resulting strings back. All rows commit together, a failure rolls every row back, and both
' methods report failure by returning False with the VB error number and description in their
' ByRef error arguments.
Partial Friend Module AaxRecordLoader
    ''' <summary>
    ''' Turns one slot move into SQL column names and source values. nRow1 picks the column to write
    ''' and nRow2 the column to read from the current reader row, both counted within the kind
    ''' chosen by nKnd (2 date, 3 number, 4 check, anything else string). Values come back as
    ''' strings for the caller to convert back to their types. For example, nKnd=3, nRow1=2, nRow2=5
    ''' gives qRetFld1 "[dNum02]" and qRetDat1 as the text of dNum05. The reader must already be
    ''' positioned on a row by Read.
    ''' </summary>
    Private Function ReadColumnValue(ByRef oRdr As OleDb.OleDbDataReader,
                                    ByVal nKnd As Integer, ByVal nRow1 As Integer, ByVal nRow2 As Integer,
                                    ByRef qRetFld1 As String, ByRef qRetFld2 As String,
                                    ByRef qRetDat1 As String, ByRef qRetDat2 As String,
                                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        ReadColumnValue = False
        Try
            ' This first Select only builds bracketed names for a SET clause and touches no data;
            ' an nRow1 outside a kind's range, including 0, 1 or a negative, falls to Case Else
            ' and yields slot 01.
            Select Case nKnd
                ' A date slot spans two columns, a number column nDte and a text column qDte, so
                ' both names are returned and the caller writes both.
                Case 2
                    Select Case nRow1
                        Case 2
                            qRetFld1 = "[nDte02]" : qRetFld2 = "[qDte02]"
                        Case 3
                            qRetFld1 = "[nDte03]" : qRetFld2 = "[qDte03]"
                        Case 4
                            qRetFld1 = "[nDte04]" : qRetFld2 = "[qDte04]"
                        Case 5
                            qRetFld1 = "[nDte05]" : qRetFld2 = "[qDte05]"
                        Case 6
                            qRetFld1 = "[nDte06]" : qRetFld2 = "[qDte06]"
                        Case 7
                            qRetFld1 = "[nDte07]" : qRetFld2 = "[qDte07]"
                        Case 8
                            qRetFld1 = "[nDte08]" : qRetFld2 = "[qDte08]"
                        Case 9
                            qRetFld1 = "[nDte09]" : qRetFld2 = "[qDte09]"
                        Case 10
                            qRetFld1 = "[nDte10]" : qRetFld2 = "[qDte10]"
                        Case 11
                            qRetFld1 = "[nDte11]" : qRetFld2 = "[qDte11]"
                        Case 12
                            qRetFld1 = "[nDte12]" : qRetFld2 = "[qDte12]"
                        Case Else
                            qRetFld1 = "[nDte01]" : qRetFld2 = "[qDte01]"
                    End Select
                Case 3
                    Select Case nRow1
                        Case 2
                            qRetFld1 = "[dNum02]"
                        Case 3
                            qRetFld1 = "[dNum03]"
                        Case 4
                            qRetFld1 = "[dNum04]"
                        Case 5
                            qRetFld1 = "[dNum05]"
                        Case 6
                            qRetFld1 = "[dNum06]"
                        Case 7
                            qRetFld1 = "[dNum07]"
                        Case 8
                            qRetFld1 = "[dNum08]"
                        Case 9
                            qRetFld1 = "[dNum09]"
                        Case 10
                            qRetFld1 = "[dNum10]"
                        Case 11
                            qRetFld1 = "[dNum11]"
                        Case 12
                            qRetFld1 = "[dNum12]"
                        Case Else
                            qRetFld1 = "[dNum01]"
                    End Select
                Case 4
                    Select Case nRow1
                        Case 2
                            qRetFld1 = "[bChk02]"
                        Case 3
                            qRetFld1 = "[bChk03]"
                        Case 4
                            qRetFld1 = "[bChk04]"
                        Case 5
                            qRetFld1 = "[bChk05]"
                        Case 6
                            qRetFld1 = "[bChk06]"
                        Case 7
                            qRetFld1 = "[bChk07]"
                        Case 8
                            qRetFld1 = "[bChk08]"
                        Case 9
                            qRetFld1 = "[bChk09]"
                        Case 10
                            qRetFld1 = "[bChk10]"
                        Case 11
                            qRetFld1 = "[bChk11]"
                        Case 12
                            qRetFld1 = "[bChk12]"
                        Case Else
                            qRetFld1 = "[bChk01]"
                    End Select
                ' Strings are the only kind with 36 slots; every other kind stops at 12.
                Case Else
                    Select Case nRow1
                        Case 2
                            qRetFld1 = "[qStr02]"
                        Case 3
                            qRetFld1 = "[qStr03]"
                        Case 4
                            qRetFld1 = "[qStr04]"
                        Case 5
                            qRetFld1 = "[qStr05]"
                        Case 6
                            qRetFld1 = "[qStr06]"
                        Case 7
                            qRetFld1 = "[qStr07]"
                        Case 8
                            qRetFld1 = "[qStr08]"
                        Case 9
                            qRetFld1 = "[qStr09]"
                        Case 10
                            qRetFld1 = "[qStr10]"
                        Case 11
                            qRetFld1 = "[qStr11]"
                        Case 12
                            qRetFld1 = "[qStr12]"
                        Case 13
                            qRetFld1 = "[qStr13]"
                        Case 14
                            qRetFld1 = "[qStr14]"
                        Case 15
                            qRetFld1 = "[qStr15]"
                        Case 16
                            qRetFld1 = "[qStr16]"
                        Case 17
                            qRetFld1 = "[qStr17]"
                        Case 18
                            qRetFld1 = "[qStr18]"
                        Case 19
                            qRetFld1 = "[qStr19]"
                        Case 20
                            qRetFld1 = "[qStr20]"
                        Case 21
                            qRetFld1 = "[qStr21]"
                        Case 22
                            qRetFld1 = "[qStr22]"
                        Case 23
                            qRetFld1 = "[qStr23]"
                        Case 24
                            qRetFld1 = "[qStr24]"
                        Case 25
                            qRetFld1 = "[qStr25]"
                        Case 26
                            qRetFld1 = "[qStr26]"
                        Case 27
                            qRetFld1 = "[qStr27]"
                        Case 28
                            qRetFld1 = "[qStr28]"
                        Case 29
                            qRetFld1 = "[qStr29]"
                        Case 30
                            qRetFld1 = "[qStr30]"
                        Case 31
                            qRetFld1 = "[qStr31]"
                        Case 32
                            qRetFld1 = "[qStr32]"
                        Case 33
                            qRetFld1 = "[qStr33]"
                        Case 34
                            qRetFld1 = "[qStr34]"
                        Case 35
                            qRetFld1 = "[qStr35]"
                        Case 36
                            qRetFld1 = "[qStr36]"
                        Case Else
                            qRetFld1 = "[qStr01]"
                    End Select
            End Select
            ' This second Select reads from the open reader, so it is keyed on nRow2 and uses
            ' plain column names without brackets; as above, an unmatched index reads slot 01.
            Select Case nKnd
                Case 2
                    Select Case nRow2
                        Case 2
                            qRetDat1 = oRdr("nDte02") : qRetDat2 = oRdr("qDte02")
                        Case 3
                            qRetDat1 = oRdr("nDte03") : qRetDat2 = oRdr("qDte03")
                        Case 4
                            qRetDat1 = oRdr("nDte04") : qRetDat2 = oRdr("qDte04")
                        Case 5
                            qRetDat1 = oRdr("nDte05") : qRetDat2 = oRdr("qDte05")
                        Case 6
                            qRetDat1 = oRdr("nDte06") : qRetDat2 = oRdr("qDte06")
                        Case 7
                            qRetDat1 = oRdr("nDte07") : qRetDat2 = oRdr("qDte07")
                        Case 8
                            qRetDat1 = oRdr("nDte08") : qRetDat2 = oRdr("qDte08")
                        Case 9
                            qRetDat1 = oRdr("nDte09") : qRetDat2 = oRdr("qDte09")
                        Case 10
                            qRetDat1 = oRdr("nDte10") : qRetDat2 = oRdr("qDte10")
                        Case 11
                            qRetDat1 = oRdr("nDte11") : qRetDat2 = oRdr("qDte11")
                        Case 12
                            qRetDat1 = oRdr("nDte12") : qRetDat2 = oRdr("qDte12")
                        Case Else
                            qRetDat1 = oRdr("nDte01") : qRetDat2 = oRdr("qDte01")
                    End Select
                Case 3
                    Select Case nRow2
                        Case 2
                            qRetDat1 = oRdr("dNum02")
                        Case 3
                            qRetDat1 = oRdr("dNum03")
                        Case 4
                            qRetDat1 = oRdr("dNum04")
                        Case 5
                            qRetDat1 = oRdr("dNum05")
                        Case 6
                            qRetDat1 = oRdr("dNum06")
                        Case 7
                            qRetDat1 = oRdr("dNum07")
                        Case 8
                            qRetDat1 = oRdr("dNum08")
                        Case 9
                            qRetDat1 = oRdr("dNum09")
                        Case 10
                            qRetDat1 = oRdr("dNum10")
                        Case 11
                            qRetDat1 = oRdr("dNum11")
                        Case 12
                            qRetDat1 = oRdr("dNum12")
                        Case Else
                            qRetDat1 = oRdr("dNum01")
                    End Select
                Case 4
                    Select Case nRow2
                        Case 2
                            qRetDat1 = oRdr("bChk02")
                        Case 3
                            qRetDat1 = oRdr("bChk03")
                        Case 4
                            qRetDat1 = oRdr("bChk04")
                        Case 5
                            qRetDat1 = oRdr("bChk05")
                        Case 6
                            qRetDat1 = oRdr("bChk06")
                        Case 7
                            qRetDat1 = oRdr("bChk07")
                        Case 8
                            qRetDat1 = oRdr("bChk08")
                        Case 9
                            qRetDat1 = oRdr("bChk09")
                        Case 10
                            qRetDat1 = oRdr("bChk10")
                        Case 11
                            qRetDat1 = oRdr("bChk11")
                        Case 12
                            qRetDat1 = oRdr("bChk12")
                        Case Else
                            qRetDat1 = oRdr("bChk01")
                    End Select
                ' Trailing spaces are trimmed from string values so padded text moves without its
                ' padding; the other kinds keep the default string conversion.
                Case Else
                    Select Case nRow2
                        Case 2
                            qRetDat1 = CStr(oRdr("qStr02")).TrimEnd()
                        Case 3
                            qRetDat1 = CStr(oRdr("qStr03")).TrimEnd()
                        Case 4
                            qRetDat1 = CStr(oRdr("qStr04")).TrimEnd()
                        Case 5
                            qRetDat1 = CStr(oRdr("qStr05")).TrimEnd()
                        Case 6
                            qRetDat1 = CStr(oRdr("qStr06")).TrimEnd()
                        Case 7
                            qRetDat1 = CStr(oRdr("qStr07")).TrimEnd()
                        Case 8
                            qRetDat1 = CStr(oRdr("qStr08")).TrimEnd()
                        Case 9
                            qRetDat1 = CStr(oRdr("qStr09")).TrimEnd()
                        Case 10
                            qRetDat1 = CStr(oRdr("qStr10")).TrimEnd()
                        Case 11
                            qRetDat1 = CStr(oRdr("qStr11")).TrimEnd()
                        Case 12
                            qRetDat1 = CStr(oRdr("qStr12")).TrimEnd()
                        Case 13
                            qRetDat1 = CStr(oRdr("qStr13")).TrimEnd()
                        Case 14
                            qRetDat1 = CStr(oRdr("qStr14")).TrimEnd()
                        Case 15
                            qRetDat1 = CStr(oRdr("qStr15")).TrimEnd()
                        Case 16
                            qRetDat1 = CStr(oRdr("qStr16")).TrimEnd()
                        Case 17
                            qRetDat1 = CStr(oRdr("qStr17")).TrimEnd()
                        Case 18
                            qRetDat1 = CStr(oRdr("qStr18")).TrimEnd()
                        Case 19
                            qRetDat1 = CStr(oRdr("qStr19")).TrimEnd()
                        Case 20
                            qRetDat1 = CStr(oRdr("qStr20")).TrimEnd()
                        Case 21
                            qRetDat1 = CStr(oRdr("qStr21")).TrimEnd()
                        Case 22
                            qRetDat1 = CStr(oRdr("qStr22")).TrimEnd()
                        Case 23
                            qRetDat1 = CStr(oRdr("qStr23")).TrimEnd()
                        Case 24
                            qRetDat1 = CStr(oRdr("qStr24")).TrimEnd()
                        Case 25
                            qRetDat1 = CStr(oRdr("qStr25")).TrimEnd()
                        Case 26
                            qRetDat1 = CStr(oRdr("qStr26")).TrimEnd()
                        Case 27
                            qRetDat1 = CStr(oRdr("qStr27")).TrimEnd()
                        Case 28
                            qRetDat1 = CStr(oRdr("qStr28")).TrimEnd()
                        Case 29
                            qRetDat1 = CStr(oRdr("qStr29")).TrimEnd()
                        Case 30
                            qRetDat1 = CStr(oRdr("qStr30")).TrimEnd()
                        Case 31
                            qRetDat1 = CStr(oRdr("qStr31")).TrimEnd()
                        Case 32
                            qRetDat1 = CStr(oRdr("qStr32")).TrimEnd()
                        Case 33
                            qRetDat1 = CStr(oRdr("qStr33")).TrimEnd()
                        Case 34
                            qRetDat1 = CStr(oRdr("qStr34")).TrimEnd()
                        Case 35
                            qRetDat1 = CStr(oRdr("qStr35")).TrimEnd()
                        Case 36
                            qRetDat1 = CStr(oRdr("qStr36")).TrimEnd()
                        Case Else
                            qRetDat1 = CStr(oRdr("qStr01")).TrimEnd()
                    End Select
            End Select
        Catch ex As System.Exception
            ' Any exception, such as an unknown column or a value that cannot become a string,
            ' lands here; VB fills the Err object inside the Catch, so its number and description
            ' are copied out and False is returned with the out arguments possibly half set.
            Dim oErr As ErrObject : oErr = Err()
            nRetErr = oErr.Number : qRetErr = oErr.Description : oErr = Nothing
            Exit Function
        End Try
        ' Reached only when both the name lookup and the read succeeded.
        ReadColumnValue = True
    End Function
    ''' <summary>
    ''' Applies slot moves to each row listed in qIdzA(1..nIdzS) and rebuilds its qClp columns, all
    ''' in one transaction. nRowA is indexed 1..72 across every slot in order (1-36 strings, 37-48
    ''' dates, 49-60 numbers, 61-72 checks) and holds, for each position, the slot of the same kind
    ''' whose value should end up there. Returns True only after commit and close succeed.
    ''' </summary>
    Private Function SaveRecordChanges(ByVal qPthFil As String,
                                    ByVal nRowA() As Integer, ByVal nIdzS As Integer, ByVal qIdzA() As String,
                                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        SaveRecordChanges = False
        Dim nKnd As Integer = 0
        Dim nRow1 As Integer = 0
        Dim nRow2 As Integer = 0
        Dim nIdz As Integer = 0
        Dim qDat1 As String = "" : Dim qDat2 As String = ""
        Dim qFld1 As String = "" : Dim qFld2 As String = ""
        Dim qSQLS As String = ""
        ' TryBuildRecordText fills this array; only indices 1 to 4 are written back below.
        Dim qClpA(5) As String
        ' Holds the SET values in the same order as the ? placeholders, because OleDb binds
        ' parameters by position, not by name.
        Dim qPrmL As New List(Of Object)
        Dim oTrn As OleDb.OleDbTransaction = Nothing
        Dim oCnn As New OleDb.OleDbConnection : Dim oCmd As New OleDb.OleDbCommand : Dim oRdr As OleDb.OleDbDataReader = Nothing
        Try
            ' On a failed open nothing else runs, oTrn stays Nothing and the result stays False.
            If AccessDatabase.bMdb_Open(oCnn, qPthFil, "DATABASE_PASSWORD", nRetErr, qRetErr) = False Then
                Exit Try
            End If
            With oCmd
                .Connection = oCnn
                .CommandType = CommandType.Text
                ' Every read and write below carries this transaction so they all commit or roll
                ' back together.
                oTrn = oCnn.BeginTransaction
                .Transaction = oTrn
                For nIdz = 1 To nIdzS
                    .CommandText = "SELECT * FROM TblAax WHERE [qIdz]=?;"
                    .Parameters.Clear()
                    ' A Nothing entry is sent as an empty string.
                    .Parameters.AddWithValue("?", If(qIdzA(nIdz), ""))
                    oRdr = .ExecuteReader
                    If oRdr.Read = True Then ' update
                        qSQLS = ""
                        qPrmL.Clear()
                        ' Walks all 72 positions; the Select turns each global position into a
                        ' kind and a 1-based slot within that kind. Example: position 50 gives
                        ' nKnd=3 and nRow2=50-48=2, the second number slot.
                        For nRow1 = 1 To 72
                            Select Case nRow1
                                Case 37 To 48 : nKnd = 2 : nRow2 = nRow1 - (36)
                                Case 49 To 60 : nKnd = 3 : nRow2 = nRow1 - (36 + 12)
                                Case 61 To 72 : nKnd = 4 : nRow2 = nRow1 - (36 + 24)
                                Case Else : nKnd = 1 : nRow2 = nRow1
                            End Select
                            ' A position whose mapping already points at its own slot is left out
                            ' of the UPDATE; nRowA(50)=2 writes nothing, while nRowA(50)=5 writes
                            ' the value of dNum05 into dNum02.
                            If nRowA(nRow1) <> nRow2 Then
                                ' The separator is added before each new assignment, so the list
                                ' stays comma-joined with none at the start.
                                If qSQLS <> "" Then qSQLS = qSQLS & ","
                                ' The local slot nRow2 becomes the write target and nRowA(nRow1)
                                ' the read source; every value comes from the row as read before
                                ' this UPDATE, so two slots can swap without a temporary.
                                If ReadColumnValue(oRdr, nKnd, nRow2, nRowA(nRow1), qFld1, qFld2, qDat1, qDat2, nRetErr, qRetErr) = False Then
                                    Exit Try
                                End If
                                Select Case nRow1
                                    Case 37 To 48
                                        ' A date slot writes both of its columns, each as a
                                        ' parameter.
                                        qSQLS = qSQLS & qFld1 & "=?," & qFld2 & "=?"
                                        ' CInt, CDbl and CBool turn the string values back into
                                        ' typed parameters; a failed conversion jumps to the outer
                                        ' Catch.
                                        qPrmL.Add(CInt(qDat1)) : qPrmL.Add(qDat2)
                                    Case 49 To 60
                                        qSQLS = qSQLS & qFld1 & "=?" : qPrmL.Add(CDbl(qDat1))
                                    Case 61 To 72
                                        qSQLS = qSQLS & qFld1 & "=?" : qPrmL.Add(CBool(qDat1))
                                    Case Else
                                        qSQLS = qSQLS & qFld1 & "=?"
                                        qPrmL.Add(qDat1)
                                End Select
                            End If
                        Next nRow1
                        ' The reader is closed before ExecuteNonQuery, since the connection cannot
                        ' run another command while a reader is open.
                        oRdr.Close()
                        qSQLS = "UPDATE TblAax SET " & qSQLS & " WHERE [qIdz]=?;"
                        ' The row key goes last because the WHERE placeholder follows every SET
                        ' placeholder.
                        qPrmL.Add(qIdzA(nIdz))
                        .CommandText = qSQLS
                        .Parameters.Clear()
                        For Each qPrm As Object In qPrmL
                            ' Nothing values are sent as empty strings.
                            .Parameters.AddWithValue("?", If(qPrm, ""))
                        Next
                        .ExecuteNonQuery()
                    Else
                        ' A qIdz with no row is skipped without an UPDATE; errors from closing are
                        ' ignored so the loop goes on.
                        Try : oRdr.Close() : Catch exa As Exception : End Try
                    End If
                    ' update - clipboard
                    .CommandText = "SELECT * FROM TblAax WHERE [qIdz]=?;"
                    .Parameters.Clear()
                    .Parameters.AddWithValue("?", If(qIdzA(nIdz), ""))
                    oRdr = .ExecuteReader
                    If oRdr.Read = True Then
                        If TryBuildRecordText(oRdr, qClpA, nRetErr, qRetErr) = False Then
                            Exit Try
                        End If
                        qSQLS = "[qClpStr]=?,[qClpDte]=?,[qClpNum]=?,[qClpChk]=?"
                        oRdr.Close()
                        qSQLS = "UPDATE TblAax SET " & qSQLS & " WHERE [qIdz]=?;"
                        .CommandText = qSQLS
                        .Parameters.Clear()
                        ' Parameters follow the placeholder order: the string, date, number and
                        ' check texts, then the key.
                        .Parameters.AddWithValue("?", If(qClpA(1), ""))
                        .Parameters.AddWithValue("?", If(qClpA(2), ""))
                        .Parameters.AddWithValue("?", If(qClpA(3), ""))
                        .Parameters.AddWithValue("?", If(qClpA(4), ""))
                        .Parameters.AddWithValue("?", If(qIdzA(nIdz), ""))
                        .ExecuteNonQuery()
                    Else
                        ' No row means nothing to rebuild; the reader is just closed before the
                        ' next id.
                        oRdr.Close()
                    End If
                Next nIdz
                ' Commit happens once, after every row is processed, so a failure on any row
                ' leaves all earlier rows for the rollback below.
                oTrn.Commit()
                ' Disposes the command once all rows are done.
                .Dispose()
            End With
            ' A failed close still leaves the result False, with the error from bMdb_Close.
            If AccessDatabase.bMdb_Close(oCnn, nRetErr, qRetErr) = False Then
                Exit Try
            End If
            SaveRecordChanges = True
        Catch ex As System.Exception
            ' Captures the VB error details of whatever threw, whether the open, any command or a
            ' conversion; the result stays False, so the block below rolls back.
            Dim oErr As ErrObject : oErr = Err()
            nRetErr = oErr.Number : qRetErr = oErr.Description : oErr = Nothing
            Exit Try
        End Try
        ' Cleanup runs on every path: it rolls back unless the result was already set to True,
        ' then disposes the transaction. If the open failed, oTrn is Nothing and the resulting
        ' exception is swallowed by the empty Catch.
        Try
            With oTrn
                If SaveRecordChanges = False Then .Rollback()
                .Dispose()
            End With
        Catch exa As System.Exception : End Try
        ' The connection is closed on every path, including failures before the transaction began.
        oCnn.Close()
    End Function
End Module
