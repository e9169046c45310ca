Partial Friend Module AaxRecordLoader

#Region "■八Str"

#End Region

#Region "■Dat処理"
    ''' <summary>
    ''' Rebuilds the header layout in XssHed1 from the Header clipboard strings, reorders its 72
    ''' slots according to nRowA, reads the result back into Header and saves it as "hed". nRowA(n)
    ''' gives the source slot for target slot n, so it needs indexes up to 72. Slots 1–36 hold their
    ''' source position directly, while slots 37–72 hold a position local to their block of twelve.
    ''' Returns True only when SaveFile succeeds; nRetErr and qRetErr are never set here.
    ''' </summary>
    Private Function SaveHeaderLayout(ByVal nRowA() As Integer, _
                               ByRef nRetErr As Integer, ByRef qRetErr As String) _
                               As Boolean

        Dim bRet As Boolean = False

        Dim nRow As Integer = 0
        Dim nClm As Integer = 0
        Dim nArr As Integer = 0
        ' Indexes 1–72 are used: 1–36 hold columns 3–5 and 37–72 hold columns 8–11 of grid rows
        ' 1–36. Indexes 0 and 73 stay unused.
        Dim qArr(73) As String

        With AppForms.o1FrmAaa1
            .XssHed1.SuspendLayout()

            ' Argument order is column, row, column, row: column 3 across rows 1–36. This first
            ' pass fills the grid from Header so that the current layout can be snapshotted below.
            SpreadReader.aXss_SetClp(.XssHed1, 3, 1, 3, 36, Header.qClpStrUse, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 4, 1, 4, 36, Header.qClpStrNme, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 5, 1, 5, 36, Header.qClpStrIme, False, True)

            SpreadReader.aXss_SetClp(.XssHed1, 8, 1, 8, 12, Header.qClpDteUse, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 9, 1, 9, 12, Header.ClipboardDateName, False, True)

            SpreadReader.aXss_SetClp(.XssHed1, 8, 13, 8, 24, Header.qClpNumUse, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 9, 13, 9, 24, Header.ClipboardAmountName, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 10, 13, 10, 24, Header.ClipboardAmountKind, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 11, 13, 11, 24, Header.ClipboardAmountComma, False, True)

            SpreadReader.aXss_SetClp(.XssHed1, 8, 25, 8, 36, Header.qClpChkUse, False, True)
            SpreadReader.aXss_SetClp(.XssHed1, 9, 25, 9, 36, Header.ClipboardFlagName, False, True)

            .XssHed1.ResumeLayout()

            ' Snapshots columns 3–5 of each grid row into qArr(1..36) before any rewriting. Every
            ' paste below reads from this copy, so moving one slot never overwrites the source of
            ' another.
            nRow = 1
            Do
                nArr += 1
                qArr(nArr) = SpreadReader.qXss_GetClp(.XssHed1, 3, nRow, 5, nRow, False)
                nRow += 1
                If nRow > 36 Then Exit Do
            Loop

            ' Snapshots columns 8–11 of each row into qArr(37..72). All four columns are taken
            ' even for the date and check rows, which use only columns 8–9.
            nRow = 1
            Do
                nArr += 1
                qArr(nArr) = SpreadReader.qXss_GetClp(.XssHed1, 8, nRow, 11, nRow, False)
                nRow += 1
                If nRow > 36 Then Exit Do
            Loop

            ' Walks every target slot, and pastes only where the source differs from the slot's
            ' own position. Here nClm is the grid row being written, despite its name.
            nArr = 1
            Do
                Select Case nArr
                    ' Date block, grid rows 1–12. For example, nArr=40 with nRowA(40)=2 gives
                    ' target row 4 and source qArr(38), which is grid row 2, pasted into columns
                    ' 8–9.
                    Case 37 To 48
                        nRow = nArr - 36
                        nClm = nRow
                        If nRowA(nArr) <> nRow Then
                            SpreadReader.aXss_SetClp(.XssHed1, 8, nClm, 9, nClm, qArr(36 + nRowA(nArr)), False, True)
                        End If
                    ' Numeric block, grid rows 13–24, columns 8–11. For example, nArr=50 with
                    ' nRowA(50)=3 writes grid row 14 from qArr(51), which is grid row 15.
                    Case 49 To 60
                        nRow = nArr - 36 - 12
                        nClm = 12 + nRow
                        If nRowA(nArr) <> nRow Then
                            SpreadReader.aXss_SetClp(.XssHed1, 8, nClm, 11, nClm, qArr(48 + nRowA(nArr)), False, True)
                        End If
                    ' Check block, grid rows 25–36, pasted into columns 8–9 from qArr(61..72).
                    Case 61 To 72
                        nRow = nArr - 36 - 24
                        nClm = 24 + nRow
                        If nRowA(nArr) <> nRow Then
                            SpreadReader.aXss_SetClp(.XssHed1, 8, nClm, 9, nClm, qArr(60 + nRowA(nArr)), False, True)
                        End If
                    ' String block, slots 1–36. Here nRowA holds the absolute source row, so qArr
                    ' is indexed by it directly.
                    Case Else
                        nRow = nArr
                        nClm = nRow
                        If nRowA(nArr) <> nRow Then
                            SpreadReader.aXss_SetClp(.XssHed1, 3, nClm, 5, nClm, qArr(nRowA(nArr)), False, True)
                        End If
                End Select

                nArr += 1
                If nArr > 72 Then Exit Do
            Loop

            ' Reads every region back with the same coordinates used for filling, so Header
            ' reflects the reordered grid before it is written to disk.
            Header.qClpStrUse = SpreadReader.qXss_GetClp(.XssHed1, 3, 1, 3, 36, False)
            Header.qClpStrNme = SpreadReader.qXss_GetClp(.XssHed1, 4, 1, 4, 36, False)
            Header.qClpStrIme = SpreadReader.qXss_GetClp(.XssHed1, 5, 1, 5, 36, False)

            Header.qClpDteUse = SpreadReader.qXss_GetClp(.XssHed1, 8, 1, 8, 12, False)
            Header.ClipboardDateName = SpreadReader.qXss_GetClp(.XssHed1, 9, 1, 9, 12, False)

            Header.qClpNumUse = SpreadReader.qXss_GetClp(.XssHed1, 8, 13, 8, 24, False)
            Header.ClipboardAmountName = SpreadReader.qXss_GetClp(.XssHed1, 9, 13, 9, 24, False)
            Header.ClipboardAmountKind = SpreadReader.qXss_GetClp(.XssHed1, 10, 13, 10, 24, False)
            Header.ClipboardAmountComma = SpreadReader.qXss_GetClp(.XssHed1, 11, 13, 11, 24, False)

            Header.qClpChkUse = SpreadReader.qXss_GetClp(.XssHed1, 8, 25, 8, 36, False)
            Header.ClipboardFlagName = SpreadReader.qXss_GetClp(.XssHed1, 9, 25, 9, 36, False)
        End With

        bRet = SaveFile("hed", Header, True, Nothing)
        If bRet Then
            SaveHeaderLayout = True
        End If
    End Function
    ''' <summary>
    ''' Renumbers the 36 TblMas entries with nKnd 1001–1036 in the temp-folder base file. Entry n
    ''' takes the stored nRowS and qClp of entry nRowA(n). For example, nRowA(3)=5 re-inserts the
    ''' data of nKnd 1005 as nKnd 1003. nRowA values must fall within 0–37 to index the work arrays.
    ''' </summary>
    Private Function ReorderMasterTable(ByVal nRowA() As Integer, _
                               ByRef nRetErr As Integer, ByRef qRetErr As String) _
                               As Boolean

        Dim bRet As Boolean = False
        Dim nRow As Integer = 0
        Dim nRowS As Integer = 0
        Dim qBasFilNme As String = ""
        Dim qSql As String = ""

        ' The work arrays are indexed 1–36 by nKnd minus 1000, and index 0 stays at 0 and "". As a
        ' result, an nRowA value of 0 skips the insert.
        Dim nRowW(37) As Integer
        Dim qClpW(37) As String

        ' Works on the base file in the temp folder, with group and index arguments of 0.
        qBasFilNme = FormUtil.o0App.qFolTmp + ActionHelpers.GetFileName("bas", 0, 0)

        '[tblMas]1001-1036 MAS＿毎
        Dim jTrn As OleDb.OleDbTransaction
        jTrn = Nothing
        Dim jCnn As New OleDb.OleDbConnection
        Try
            Dim jCmd As New OleDb.OleDbCommand
            Dim jSdr As OleDb.OleDbDataReader = Nothing

            ' If the open fails, jTrn is still Nothing. The cleanup block then throws on
            ' .Rollback, and that exception is swallowed there.
            Dim bOk As Boolean = AccessDatabase.bMdb_Open(jCnn, qBasFilNme, "<MDB_PASSWORD>", nRetErr, qRetErr)
            If Not bOk Then GoTo GotoEnd
            With jCmd
                .Connection = jCnn
                .CommandType = CommandType.Text

                ' All old values are read before the delete, because the inserts are built from
                ' these copies rather than from the table.
                For nRow = 1 To 36
                    qSql = "SELECT * FROM TblMas WHERE [nKnd]=" & CStr(1000 + nRow) & ";"
                    .CommandText = qSql
                    jSdr = .ExecuteReader
                    If jSdr.Read Then
                        nRowW(nRow) = CInt(jSdr.Item("nRowS"))
                        qClpW(nRow) = CStr(jSdr.Item("qClp")).TrimEnd
                    Else
                        ' An entry missing from the table is recorded as nRowS 0, so no target
                        ' slot is re-created from it.
                        nRowW(nRow) = 0
                        qClpW(nRow) = ""
                    End If
                    jSdr.Close()
                Next nRow

                'BEGIN TRANSACTION
                jTrn = jCnn.BeginTransaction()
                ' The delete and inserts share one transaction, so an error in any insert rolls
                ' back the delete as well.
                .Transaction = jTrn

                '[tblMas]1001-1036 MAS＿毎 DELETE
                .CommandText = "DELETE FROM TblMas WHERE [nKnd] BETWEEN 1001 AND 1036 ;"
                .ExecuteNonQuery()
                ' Called between the delete and the inserts, before MasterData is filled for each
                ' row.
                ActionHelpers.ResetMasterState()
                '[tblMas]1001-1036 MAS＿毎 INSERT
                For nRow = 1 To 36
                    nRowS = nRowA(nRow)
                    ' Only sources whose stored nRowS is above 0 are re-inserted. A target whose
                    ' source was missing, or stored 0, is left absent after the delete.
                    If nRowW(nRowS) > 0 Then
                        With MasterData
                            ' MasterData is shared state: qZzf_SetSqlMas builds the column and
                            ' value text from these fields, so they must be set before that call.
                            .Kind = 1000 + nRow
                            .nRowS = nRowW(nRowS)
                            .Clipboard = qClpW(nRowS)
                            qSql = qZzf_SetSqlMas()
                        End With
                        .CommandText = "INSERT INTO TblMas" & qSql & ";"
                        .ExecuteNonQuery()
                    End If
                Next nRow

                'COMMIT
                jTrn.Commit()
                ' Disposing the command after the commit does not close the connection; bMdb_Close
                ' below does that.
                .Dispose()
            End With

            bOk = AccessDatabase.bMdb_Close(jCnn, nRetErr, qRetErr)
            If Not bOk Then GoTo GotoEnd
        Catch ex As Exception
            ' The error number and text come from the VB Err object rather than from ex.
            With Err
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo GotoEnd
        End Try

        bRet = True
' Reached on success and on every failure path. bRet is True only after a clean commit and close,
' so the rollback runs only for failures.
GotoEnd:
        Try
            With jTrn
                ' ロールバック
                If Not bRet Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
            ' 例外
        End Try
        ' Closes the connection again on every path, including ones that jumped past bMdb_Close.
        jCnn.Close()

        ReorderMasterTable = bRet
    End Function

    ''' <summary>
    ''' Reads pattern file nPtn from the application folder and decrypts it into qRetClp. If b_Dir1
    ''' reports bRes False, a message box says no pattern is registered, and True is returned with
    ''' qRetClp unchanged. A caller therefore cannot tell a missing pattern from success by the
    ''' return value alone.
    ''' </summary>
    Public Function LoadPatternClip(ByVal nPtn As Integer, _
                                      ByRef qRetClp As String, _
                                      ByRef nRetErr As Integer, ByRef qRetErr As String) _
                                      As Boolean

        Dim bRet As Boolean = False
        Dim bRes As Boolean = False
        Dim qRes As String = ""
        Dim qPtnFilNme As String = ""

        qPtnFilNme = FormUtil.q_AppPth(True) & FormUtil.q_FilNmePtn(nPtn)
        ' A False return from b_Dir1 leaves bRet False and passes through the error that b_Dir1
        ' set.
        If FormUtil.b_Dir1(qPtnFilNme, bRes, nRetErr, qRetErr) Then
            If Not bRes Then
                FormUtil.q0Msg = "パターンが登録されていません。"
                FormUtil.q0Ttl = "■ パターン呼出 ■"
                FormUtil.n0Dmy = My.Forms.MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
                bRet = True
            Else
                If FormUtil.b_FilDioI(qPtnFilNme, qRes, nRetErr, qRetErr) Then
                    ' Here bRes is an error flag: True means decryption failed, and the function
                    ' returns False with nRetErr -1.
                    qRetClp = FormUtil.q_PwdDec(2, qRes, bRes)
                    If bRes Then
                        nRetErr = -1
                        qRetErr = "ファイル処理中にエラーが発生しました。"
                    Else
                        bRet = True
                    End If
                End If
            End If
        End If

        LoadPatternClip = bRet
    End Function
    ''' <summary>
    ''' Mirrors LoadPatternClip. It encrypts qClp with the same mode 2 and writes it to the same
    ''' per-pattern path, so a file saved here can be read back there.
    ''' </summary>
    Public Function SavePatternFile(ByVal nPtn As Integer, _
                                      ByVal qClp As String, _
                                      ByRef nRetErr As Integer, ByRef qRetErr As String) _
                                      As Boolean

        Dim bRet As Boolean = False
        Dim bRes As Boolean = False
        Dim qRes As String = ""
        Dim qPtnFilNme As String = ""

        qPtnFilNme = FormUtil.q_AppPth(True) & FormUtil.q_FilNmePtn(nPtn)
        ' A True bRes means encryption failed, and nothing is written.
        qRes = FormUtil.q_PwdEnc(2, qClp, bRes)
        If bRes Then
            nRetErr = -1
            qRetErr = "ファイル処理中にエラーが発生しました。"
        Else
            If FormUtil.b_FilDioO(qPtnFilNme, qRes, nRetErr, qRetErr) Then
                bRet = True
            End If
        End If

        SavePatternFile = bRet
    End Function

    ''' <summary>
    ''' For every row in the XssAas1 sheet, strips grid column nHedTel+1 down to its digits, writes
    ''' the result back to the grid, and updates the matching TblAax row by qIdz. The update sets
    ''' both the qStrNN field and qClpStr, all in one transaction.
    ''' </summary>
    Private Function NormalizeDigitColumn(ByVal nHedTel As Integer, _
                                      ByRef nRetErr As Integer, ByRef qRetErr As String) _
                                      As Boolean

        Dim bRet As Boolean = False
        Dim qBasFilNme As String = ""
        Dim jTrn As OleDb.OleDbTransaction

        Dim qCod As String = "<MDB_PASSWORD>"

        Dim nRowAas As Integer = 0
        Dim qIdz As String = ""
        Dim qClm As String = ""
        Dim qVal As String = ""
        Dim qValS As String = ""
        Dim qVali As String = ""
        Dim nRow As Integer = 0
        Dim nCol As Integer = 0
        Dim qStr As String = ""

        Dim qZen As String = ""

        ' The +100 makes the number three digits before it is cut to two. For example, nHedTel=5
        ' gives "105" and then [qStr05]; nHedTel=12 gives [qStr12].
        qClm = "[qStr" & FormUtil.q_StrRit(CStr(nHedTel + 100), 2, 0) & "]"
        ' Uses the base file of the current group in the data folder, not the temp copy used by
        ' ReorderMasterTable.
        qBasFilNme = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)

        'BEGIN TRANSACTION
        jTrn = Nothing
        Dim jCnn As New OleDb.OleDbConnection
        Try
            Dim jCmd As New OleDb.OleDbCommand
            ' 開く
            Dim bOk As Boolean = AccessDatabase.bMdb_Open(jCnn, qBasFilNme, qCod, nRetErr, qRetErr)
            If Not bOk Then GoTo GotoEnd
            With jCmd
                .Connection = jCnn

                ' TRANSACTION開始
                jTrn = jCnn.BeginTransaction()
                .Transaction = jTrn

                .CommandType = CommandType.Text

                ' 更新クエリー発行
                With AppForms.o1FrmAas1.XssAas1.ActiveSheet

                    ' Grid rows are 1-based in this loop and converted to 0-based for GetValue and
                    ' SetValue.
                    nRowAas = .RowCount

                    For nRow = 1 To nRowAas
                        ' z1ColAasIdz is a 1-based column number, hence the -1.
                        qIdz = CStr(.GetValue(nRow - 1, z1ColAasIdz - 1))

                        ' The 1-based column nHedTel+1 is 0-based index nHedTel. The +1-1 keeps
                        ' the same convention as the other column references.
                        qValS = CStr(.GetValue(nRow - 1, nHedTel + 1 - 1))
                        qVal = ""
                        ' Keeps only the characters 0–9, mapping full-width digits to ASCII and
                        ' dropping everything else. For example, "０３-12３4" becomes "031234", and a
                        ' cell with no digits becomes empty.
                        For nCol = 1 To Len(qValS)
                            qStr = FormUtil.q_StrMid(qValS, nCol, 1, 0)
                            Select Case qStr
                                Case "1", "１"
                                    qVal = qVal + "1"
                                Case "2", "２"
                                    qVal = qVal + "2"
                                Case "3", "３"
                                    qVal = qVal + "3"
                                Case "4", "４"
                                    qVal = qVal + "4"
                                Case "5", "５"
                                    qVal = qVal + "5"
                                Case "6", "６"
                                    qVal = qVal + "6"
                                Case "7", "７"
                                    qVal = qVal + "7"
                                Case "8", "８"
                                    qVal = qVal + "8"
                                Case "9", "９"
                                    qVal = qVal + "9"
                                Case "0", "０"
                                    qVal = qVal + "0"
                            End Select
                        Next nCol

                        ' The cleaned value is written to the grid before qZen is built, so the
                        ' concatenation below picks it up if the column lies in 2–37.
                        .SetValue(nRow - 1, nHedTel + 1 - 1, qVal)

                        '連続文字
                        qZen = ""
                        ' Joins 1-based columns 2–37 of the row, each followed by CRLF, into the
                        ' text stored in qClpStr.
                        For nCol = 2 To 37
                            qZen &= .GetValue(nRow - 1, nCol - 1) & vbCrLf
                        Next nCol

                        ' The OleDb ? placeholders are positional, so the parameters must be added
                        ' in this order; their names are not used for matching.
                        qVali = "UPDATE TblAax" & _
                                " SET " & qClm & "=?" & _
                                ",[qClpStr]=?" & _
                                " WHERE [qIdz]=?;"
                        jCmd.CommandText = qVali
                        jCmd.Parameters.Clear()
                        ' The collection is cleared first on each row, so each update carries
                        ' exactly three parameters.
                        jCmd.Parameters.AddWithValue("@qVal", qVal)
                        jCmd.Parameters.AddWithValue("@qClpStr", qZen)
                        jCmd.Parameters.AddWithValue("@qIdz", If(qIdz, ""))

                        jCmd.ExecuteNonQuery()
                    Next nRow
                End With

                'COMMIT
                jTrn.Commit()

                .Dispose()
            End With

            bOk = AccessDatabase.bMdb_Close(jCnn, nRetErr, qRetErr)
            If Not bOk Then GoTo GotoEnd
        Catch ex As Exception
            With Err
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo GotoEnd
        End Try

        bRet = True
GotoEnd:
        ' The rollback on failure undoes the database updates. It does not restore grid cells
        ' already rewritten by SetValue.
        Try
            With jTrn
                ' ロールバック
                If Not bRet Then .Rollback()
                ' 破棄
                .Dispose()
            End With
        Catch ex As Exception
            ' 例外
        End Try
        jCnn.Close()

        NormalizeDigitColumn = bRet
    End Function
#End Region

#Region "■Fil処理"
    ''' <summary>
    ''' Copies (bMve False) or moves (bMve True) nIdzS records. nRowA(n) is the grid row and
    ''' qIdzA(n) the stored qIdz of the n-th record, for n from 1 to nIdzS. Each copy receives index
    ''' jIdzBas+n both in the grid and in TblAax. Returns True only when all steps succeed, because
    ''' the function name is never assigned on GotoEnd paths.
    ''' </summary>
    Private Function CopyOrMoveRecords(ByVal bMve As Boolean, _
                                     ByVal nGrpNow As Integer, _
                                     ByVal nIdzS As Integer, _
                                     ByVal qIdzA() As String, ByVal nRowA() As Integer, _
                                     ByRef nRetErr As Integer, ByRef qRetErr As String) _
                                     As Boolean
        Dim nRow As Integer = 0
        Dim nRowS As Integer = 0
        Dim nRowD As Integer = 0
        Dim jIdzBas As Decimal = 0
        Dim qUpd As String = ""

        ' One timestamp is taken up front, so every copied row gets the same update value in the
        ' grid and in the database.
        qUpd = FormUtil.q_Dte(-1, False, 11)

        '①採番取得更新(TblFil)－並行処理可能
        If Not ReadBaseIndex(nGrpNow, jIdzBas, nRetErr, qRetErr) Then
            ' ReadBaseIndex supplies jIdzBas, the base that new indexes are numbered from.
            GoTo GotoEnd
        End If

        '②新規追加
        If Not AppendCopiedRows(nIdzS, jIdzBas, qUpd, nRowA, nRowS, nRetErr, qRetErr) Then
            ' Appends the copies to the grid first; nRowS returns the row count from before the
            ' append.
            GoTo GotoEnd
        End If

        '③既存更新
        If Not CopyOrMoveDbRows(bMve, nGrpNow, nIdzS, jIdzBas, qUpd, qIdzA, nRetErr, qRetErr) Then
            ' When the database step fails, the grid is truncated back to nRowS. This removes the
            ' appended rows, while the source rows have not yet been touched.
            With AppForms.o1FrmAas1.XssAas1.ActiveSheet
                .RowCount = nRowS
            End With
            GoTo GotoEnd
        End If

        '④表示の削除
        If Not bMve Then GoTo SkipDel
        With AppForms.o1FrmAas1
            .XssAas1.SuspendLayout()
            ' Deletes from the last entry to the first, so that, with nRowA in ascending order,
            ' removing one row does not shift the positions still to be deleted. The copies sit
            ' after all source rows and are unaffected.
            For nRow = nIdzS To 1 Step -1
                SpreadReader.aXss_RowEdt(.XssAas1, "del", nRowA(nRow), 1, Nothing)
            Next nRow
            .XssAas1.ResumeLayout()
        End With
SkipDel:

        ' With a single record, the copy is the last grid row even after a move. For example,
        ' moving row 4 of 10 appends row 11, and deleting row 4 leaves the copy at row 10.
        If nIdzS = 1 Then
            With AppForms.o1FrmAas1
                nRowD = .XssAas1.ActiveSheet.RowCount

                ' Stores the index text of the new row and puts focus on its column 2.
                AppConfig.IdzNewCopy = SpreadReader.qXss_GetTxt(.XssAas1, z1ColAasIdz, nRowD)
                SpreadReader.aXss_SelFoc(.XssAas1, 2, nRowD)
            End With
        End If

        CopyOrMoveRecords = True
GotoEnd:
    End Function

    ''' <summary>
    ''' Grows the sheet by nIdzS rows and fills row nRetRowS+n with the cells of grid row nRowA(n),
    ''' stamped with the new index jIdzBas+n and qUpd. This function always returns True.
    ''' </summary>
    Private Function AppendCopiedRows(ByVal nIdzS As Integer, _
                                         ByVal jIdzBas As Decimal, _
                                         ByVal qUpd As String, ByVal nRowA() As Integer, _
                                         ByRef nRetRowS As Integer, _
                                         ByRef nRetErr As Integer, ByRef qRetErr As String) _
                                         As Boolean
        Dim nRow As Integer = 0

        Dim qCopy As String = ""

        With AppForms.o1FrmAas1
            .XssAas1.SuspendLayout()

            With .XssAas1.ActiveSheet
                ' nRetRowS is set before the resize so that the caller can undo the append by
                ' restoring this count.
                nRetRowS = .RowCount
                .RowCount = .RowCount + nIdzS
            End With

            For nRow = 1 To nIdzS
                ' Copies every column before the index column as tab-separated clipboard text.
                qCopy = SpreadReader.qXss_GetClp(.XssAas1, 1, nRowA(nRow), z1ColAasIdz - 1, nRowA(nRow), False)
                ' The added tab makes the pasted text one column wider, so the new index lands in
                ' column z1ColAasIdz. For example, jIdzBas=500 gives "501" for n=1 and "502" for
                ' n=2.
                qCopy = qCopy & Chr(9) & (jIdzBas + nRow).ToString

                ' Pastes the text into columns 1 to z1ColAasIdz of the new row.
                SpreadReader.aXss_SetClp(.XssAas1, 1, nRetRowS + nRow, z1ColAasIdz, nRetRowS + nRow, qCopy, False, True)
                SpreadReader.aXss_SetTxt(.XssAas1, z1ColAasUpd, nRetRowS + nRow, qUpd)
            Next nRow

            .XssAas1.ResumeLayout()
        End With

        AppendCopiedRows = True
    End Function
    ''' <summary>
    ''' In one transaction, reads each record by its old qIdzA(n), inserts a copy under the new
    ''' index jIdzBas+n, and, when moving, deletes the original. Any missing record or error rolls
    ''' back all the inserts and deletes, so either all nIdzS records are copied or none are.
    ''' </summary>
    Private Function CopyOrMoveDbRows(ByVal bMve As Boolean, _
                                         ByVal nGrpNow As Integer, _
                                         ByVal nIdzS As Integer, _
                                         ByVal jIdzBas As Decimal, _
                                         ByVal qUpd As String, ByVal qIdzA() As String, _
                                         ByRef nRetErr As Integer, ByRef qRetErr As String) _
                                         As Boolean
        Dim bRet As Boolean = False
        Dim bUpd As Boolean = False
        Dim nRow As Integer = 0

        Dim qCodStd As String = "<MDB_PASSWORD>"
        Dim qFilBas As String = ""
        Dim qIdz As String = ""

        Dim qKmkIns As String = ""
        Dim qValIns As String = ""

        ' Opens the base file for group nGrpNow.
        qFilBas = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrpNow, 0)

        'BEGIN TRANSACTION
        Dim jTrn As OleDb.OleDbTransaction
        jTrn = Nothing
        Dim jCnn As New OleDb.OleDbConnection
        Try
            Dim jCmd As New OleDb.OleDbCommand
            Dim jSdr As OleDb.OleDbDataReader = Nothing
            ' 開く
            Dim bOk As Boolean = AccessDatabase.bMdb_Open(jCnn, qFilBas, qCodStd, nRetErr, qRetErr)
            If Not bOk Then GoTo GotoEnd
            With jCmd
                .Connection = jCnn

                ' TRANSACTION開始
                jTrn = jCnn.BeginTransaction()
                .Transaction = jTrn

                .CommandType = CommandType.Text

                ' The n-to-index pairing must match AppendCopiedRows, which uses the same
                ' (jIdzBas+n).ToString, so that grid rows and table rows share their new indexes.
                For nRow = 1 To nIdzS
                    qIdz = (jIdzBas + nRow).ToString

                    '既存を読込
                    .CommandText = "SELECT * FROM TblAax WHERE [qIdz]=?;"
                    .Parameters.Clear()
                    ' Replaces Nothing with "", so that the parameter is never null.
                    .Parameters.AddWithValue("@qIdz", If(qIdzA(nRow), ""))
                    jSdr = .ExecuteReader
                    bUpd = False
                    If jSdr.Read Then
                        bUpd = True
                        ' The command's parameter collection is passed in, so the INSERT below
                        ' runs with whatever columns, values and parameters BuildCopyFieldList
                        ' leaves there, with the new qIdz and qUpd.
                        BuildCopyFieldList(jSdr, qIdz, qUpd, qKmkIns, qValIns, .Parameters)
                    End If
                    ' The reader must be closed before the same command and connection run the
                    ' INSERT.
                    jSdr.Close()
                    If bUpd Then
                        '挿入クエリー発行
                        .CommandText = "INSERT INTO TblAax(" & qKmkIns & ") VALUES (" & qValIns & ");"
                        .ExecuteNonQuery()
                        ' The original is deleted after its copy is inserted. The parameters are
                        ' cleared again, so only the old qIdz is bound.
                        If bMve Then
                            .CommandText = "DELETE FROM TblAax WHERE [qIdz]=?;"
                            .Parameters.Clear()
                            .Parameters.AddWithValue("@qIdz", If(qIdzA(nRow), ""))
                            .ExecuteNonQuery()
                        End If
                    Else
                        ' A source row that cannot be found aborts the whole batch; the jump skips
                        ' the commit, so earlier inserts are rolled back.
                        nRetErr = -1
                        qRetErr = "ファイル処理の読込エラーです。"
                        GoTo GotoEnd
                    End If
                Next nRow

                'COMMIT
                jTrn.Commit()

                .Dispose()
            End With

            bOk = AccessDatabase.bMdb_Close(jCnn, nRetErr, qRetErr)
            If Not bOk Then GoTo GotoEnd
        Catch ex As Exception
            With Err
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo GotoEnd
        End Try

        bRet = True
GotoEnd:
        ' This cleanup matches the other two database methods: rollback only on failure, dispose,
        ' and ignore errors such as a transaction that was never begun.
        Try
            With jTrn
                ' ロールバック
                If Not bRet Then .Rollback()
                ' 破棄
                .Dispose()
            End With
        Catch ex As Exception
            ' 例外
        End Try
        jCnn.Close()

        CopyOrMoveDbRows = bRet
    End Function
#End Region

End Module
