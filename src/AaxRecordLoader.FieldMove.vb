' Drives an item move across a series of Access database files, one per group number, building
' each file's path from the temp folder. For each file, TryReadIdList loads the qIdz values of
' TblAax in ascending order into a size-bounded array, and that list goes with the caller's row
' numbers to SaveRecordChanges. The helpers report only a Boolean plus an error number and text
' through ByRef parameters, so the first failing file stops the whole loop. TryMoveData alone
' turns that failure into a message box. TryBuildRecordText flattens the reader's current row into
' four newline-joined texts.
Imports System.Data.OleDb

Partial Module AaxRecordLoader

#Region "プロジェクトファイル項目移動関数"
    ''' <summary>
    ''' Returns True only when every group file has been read and saved. On the first failure it
    ''' skips the remaining groups, shows the error number and text from the failing step, and
    ''' returns False.
    ''' </summary>
    Private Function TryMoveData(nRowA() As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        'returnコードの初期化
        TryMoveData = False
        Dim nGrp As Integer = 0, nIdzS As Integer = 0
        Dim qPthFil As String = ""
        Dim qIdzA() As String

        ' Groups run -1, 1, 2, … GroupLimit; group 0 is never processed because the check below
        ' bumps it to 1 before use.
        For nGrp = -1 To ActionHelpers.o1Max.GroupLimit

            ' Assigning the loop variable makes the For continue from 1, so a GroupLimit of 3
            ' yields the sequence -1, 1, 2, 3.
            If nGrp = 0 Then
                nGrp = 1
            End If

            qPthFil = FormUtil.o0App.qFolTmp & ActionHelpers.GetFileName("bas", nGrp, 0)

            ' Slots 1 to nAasRowS receive IDs, because TryReadIdList stores from index 1 and caps
            ' at nAasRowS. Re-dimensioning per file discards the previous file's list.
            ReDim qIdzA(ActionHelpers.o1Max.nAasRowS + 1)     '1ファイル分DIM
            ' TryReadIdList adds to the ByRef count rather than setting it, so the count must be
            ' zeroed for each file.
            nIdzS = 0

            ' OrElse short-circuits, so SaveRecordChanges is never called with a list that failed
            ' to load.
            If TryReadIdList(qPthFil, nIdzS, qIdzA, nRetErr, qRetErr) = False _
            OrElse SaveRecordChanges(qPthFil, nRowA, nIdzS, qIdzA, nRetErr, qRetErr) = False _
            Then
                GoTo RtnOnly
            End If

        Next

        'returnコードの設定
        TryMoveData = True

RtnOnly:
        ' The label is reached on success as well, so the message is shown only when the return
        ' flag is still False.
        If TryMoveData = False Then
            FormUtil.q0Msg = "項目移動過程でエラーが発生し、項目移動できませんでした。" & vbNewLine _
                        & vbNewLine & "　＜ご不便をおかけして申し訳ございません＞" & vbNewLine _
                        & vbNewLine & "エラー内容(" & nRetErr.ToString & ")： " & qRetErr
            FormUtil.q0Ttl = "■ 項目移動エラー ■"

            ' The message box result is stored in a dummy field and ignored; the function's result
            ' does not depend on it.
            FormUtil.n0Dmy = MessageForm.n_MsgBox(4, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
        End If

    End Function
    ''' <summary>
    ''' Opens the file, reads qIdz from every TblAax row in ascending order, and stores each value
    ''' trailing-trimmed at positions 1..n of qRetIdzA. The row count is added to nRetIdzS, which
    ''' the caller must pre-set to 0.
    ''' </summary>
    Private Function TryReadIdList(qPthFil As String, _
                                    ByRef nRetIdzS As Integer, ByRef qRetIdzA() As String, _
                                    ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        TryReadIdList = False      'returnコードの初期化
        ' The connection is created outside Try so the code at RtnOnly can close it on every exit
        ' path, including open failure and exceptions.
        Dim o_Cnn As Data.OleDb.OleDbConnection = New Data.OleDb.OleDbConnection()

        Try

            Dim o_Cmd As Data.OleDb.OleDbCommand = New Data.OleDb.OleDbCommand()
            Dim o_Rdr As OleDb.OleDbDataReader = Nothing

            ' When the open fails, its own error number and text are already in the ByRef outputs
            ' and are returned unchanged.
            If AccessDatabase.bMdb_Open(o_Cnn, qPthFil, "<mdb-password>", nRetErr, qRetErr) = False Then    'MDBオープン
                GoTo RtnOnly
            End If

            With o_Cmd

                .Connection = o_Cnn
                .CommandType = CommandType.Text
                ' Sorting here fixes the array order, so index 1 always holds the smallest qIdz.
                .CommandText = "SELECT * FROM TblAax ORDER BY [qIdz]ASC;"

                o_Rdr = .ExecuteReader

                Do While o_Rdr.Read()

                    nRetIdzS = nRetIdzS + 1     '当該関数内でカウントアップしているのは事前に行数を調べることが出来ないため
                    ' Rows beyond nAasRowS are neither stored nor counted.
                    If nRetIdzS > ActionHelpers.o1Max.nAasRowS Then
                        ' Pulls the count back to the cap after the overflowing increment. For
                        ' example, with nAasRowS = 3 and five rows, rows 1 to 3 are stored, the
                        ' fourth read sets the count to 4, and it is reset to 3 before leaving.
                        nRetIdzS = ActionHelpers.o1Max.nAasRowS
                        Exit Do
                    End If
                    ' A NULL qIdz cannot be cast to String and throws, which lands in the Catch
                    ' and makes the read fail.
                    qRetIdzA(nRetIdzS) = CType(o_Rdr("qIdz"), String).TrimEnd

                Loop

                .Dispose()

            End With

            If AccessDatabase.bMdb_Close(o_Cnn, nRetErr, qRetErr) = False Then       'MDBクローズ
                GoTo RtnOnly
            End If

        Catch ex As Exception   '　システムエラー時の処理

            ' Inside a Catch, Visual Basic fills the Err object from the exception, so its number
            ' and description describe that exception.
            With Err()
                nRetErr = .Number           '　ネィティブなエラー番号を返す
                qRetErr = .Description      '　エラー内容を返す
            End With

            GoTo RtnOnly
        End Try

        'returnコードの設定
        TryReadIdList = True

RtnOnly:
        ' Also runs after a successful bMdb_Close, so Close must tolerate an already closed
        ' connection.
        o_Cnn.Close()
    End Function
    ''' <summary>
    ''' Reads the row the reader is positioned on, so the caller must have called Read first.
    ''' Results go to qRetClpA(1) through (4), so the array needs an upper bound of at least 4;
    ''' index 0 is untouched.
    ''' </summary>
    Private Function TryBuildRecordText(ByRef oRdr As OleDbDataReader, _
                                   ByRef qRetClpA() As String, _
                                   ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        TryBuildRecordText = False      'returnコードの初期化

        Try

            ' 36 text columns are trimmed of trailing spaces and joined with 35 line breaks, with
            ' no break after the last one.
            qRetClpA(1) = CType(oRdr("qStr01"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr02"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr03"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr04"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr05"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr06"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr07"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr08"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr09"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr10"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr11"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr12"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr13"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr14"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr15"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr16"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr17"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr18"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr19"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr20"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr21"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr22"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr23"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr24"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr25"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr26"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr27"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr28"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr29"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr30"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr31"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr32"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr33"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr34"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr35"), String).TrimEnd & vbNewLine _
                        & CType(oRdr("qStr36"), String).TrimEnd

            ' The date, number and check columns below are converted without trimming. Each block
            ' joins 12 values with 11 line breaks, so the line position in each text matches the
            ' column suffix.
            qRetClpA(2) = CType(oRdr("qDte01"), String) & vbNewLine _
                        & CType(oRdr("qDte02"), String) & vbNewLine _
                        & CType(oRdr("qDte03"), String) & vbNewLine _
                        & CType(oRdr("qDte04"), String) & vbNewLine _
                        & CType(oRdr("qDte05"), String) & vbNewLine _
                        & CType(oRdr("qDte06"), String) & vbNewLine _
                        & CType(oRdr("qDte07"), String) & vbNewLine _
                        & CType(oRdr("qDte08"), String) & vbNewLine _
                        & CType(oRdr("qDte09"), String) & vbNewLine _
                        & CType(oRdr("qDte10"), String) & vbNewLine _
                        & CType(oRdr("qDte11"), String) & vbNewLine _
                        & CType(oRdr("qDte12"), String)

            qRetClpA(3) = CType(oRdr("dNum01"), String) & vbNewLine _
                        & CType(oRdr("dNum02"), String) & vbNewLine _
                        & CType(oRdr("dNum03"), String) & vbNewLine _
                        & CType(oRdr("dNum04"), String) & vbNewLine _
                        & CType(oRdr("dNum05"), String) & vbNewLine _
                        & CType(oRdr("dNum06"), String) & vbNewLine _
                        & CType(oRdr("dNum07"), String) & vbNewLine _
                        & CType(oRdr("dNum08"), String) & vbNewLine _
                        & CType(oRdr("dNum09"), String) & vbNewLine _
                        & CType(oRdr("dNum10"), String) & vbNewLine _
                        & CType(oRdr("dNum11"), String) & vbNewLine _
                        & CType(oRdr("dNum12"), String)

            ' Boolean columns convert to the strings "True" or "False". A NULL in any of the
            ' listed columns throws and fails the whole row.
            qRetClpA(4) = CType(oRdr("bChk01"), String) & vbNewLine _
                        & CType(oRdr("bChk02"), String) & vbNewLine _
                        & CType(oRdr("bChk03"), String) & vbNewLine _
                        & CType(oRdr("bChk04"), String) & vbNewLine _
                        & CType(oRdr("bChk05"), String) & vbNewLine _
                        & CType(oRdr("bChk06"), String) & vbNewLine _
                        & CType(oRdr("bChk07"), String) & vbNewLine _
                        & CType(oRdr("bChk08"), String) & vbNewLine _
                        & CType(oRdr("bChk09"), String) & vbNewLine _
                        & CType(oRdr("bChk10"), String) & vbNewLine _
                        & CType(oRdr("bChk11"), String) & vbNewLine _
                        & CType(oRdr("bChk12"), String)

        Catch ex As Exception

            ' Any failure leaves qRetClpA partly filled, because earlier slots are assigned before
            ' the failing one.
            With Err()
                nRetErr = .Number           '　ネィティブなエラー番号を返す
                qRetErr = .Description      '　エラー内容を返す
            End With

            GoTo RtnOnly
        End Try

        'returnコードの設定
        TryBuildRecordText = True

RtnOnly:
    End Function
#End Region

End Module
