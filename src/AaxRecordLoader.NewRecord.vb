' Loads preset text from, and adds new records to, the program's password-protected Access files.
' LoadPresets reads one fixed-key row of TblPrs from the group-0 file and copies twenty clipboard
' columns into the shared Preset structure. bZzf_NewAax inserts a row of blank defaults into
' TblAax of the current group's file under a key from bMdb_Idz. bZzf_NewTpl reads the fixed-key
' row through bZzf_NewTpl1 and stores a copy under the next base key. Both adders put the new key
' in IdzNewCopy only on success. All three return False on failure and pass nRetErr and qRetErr
' along by reference.
Partial Module AaxRecordLoader

#Region "Lod"

    ''' <summary>
    ''' Returns True only after the query ran and bMdb_Close succeeded. If no row carries the fixed
    ''' key, Rdr.Read is False, Preset keeps whatever values it already had, and the function still
    ''' returns True.
    ''' </summary>
    Private Function LoadPresets(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean

        ' Because the function name is set to False first, every Exit Function below returns
        ' False. Only the Return True at the end reports success.
        LoadPresets = False

        Dim q1PthFilDat As String = ""
        Dim q3Sql As String = ""

        '***********
        'Get PthFil
        '***********
        ' Presets always come from index 0, not the current group, unlike the insert below, which
        ' uses o0App.nGrpNow.
        q1PthFilDat = GetDataFolder() & GetFileName("bas", 0, 0)

        ' Created outside the Try so that the Catch can still reach it and close it.
        Dim Cnn As New System.Data.OleDb.OleDbConnection()
        Try
            '*********************
            'SetVar q3Sql
            '*******************
            q3Sql = "SELECT * " &
                "FROM TblPrs " &
                "WHERE [qIdz]='1000000000000000';"

            '*****************************************************
            'Open MSAccess for Reading /validate bOK in calling p
            '*****************************************************
            Dim Cmd As New System.Data.OleDb.OleDbCommand()
            Dim Rdr As System.Data.OleDb.OleDbDataReader = Nothing

            '***********************************
            'Open MSAccess for Reading
            '***********************************
            If Not bMdb_Open(Cnn, q1PthFilDat, "<access-db-password>", nRetErr, qRetErr) Then Exit Function

            '***********************************
            'SetVar Sql String
            '***********************************
            With Cmd
                .Connection = Cnn
                .CommandText = q3Sql
                .CommandType = CommandType.Text
            End With

            '*****************************
            'Execute e1
            '*****************************
            Rdr = Cmd.ExecuteReader

            ' Preset is shared module state, and only the first matching row is read. CType of a
            ' DBNull column to String throws InvalidCastException, so a Null in any qClp column
            ' lands in the Catch and the function returns False. Fields assigned before the Null
            ' keep their new values. TrimEnd strips trailing blanks, so a padded "abc   " becomes
            ' "abc".
            With Preset
                If Rdr.Read Then
                    .Clipboard01 = CType(Rdr("qClp01"), String).TrimEnd
                    .Clipboard02 = CType(Rdr("qClp02"), String).TrimEnd
                    .Clipboard03 = CType(Rdr("qClp03"), String).TrimEnd
                    .Clipboard04 = CType(Rdr("qClp04"), String).TrimEnd
                    .Clipboard05 = CType(Rdr("qClp05"), String).TrimEnd
                    .Clipboard06 = CType(Rdr("qClp06"), String).TrimEnd
                    .Clipboard07 = CType(Rdr("qClp07"), String).TrimEnd
                    .Clipboard08 = CType(Rdr("qClp08"), String).TrimEnd
                    .Clipboard09 = CType(Rdr("qClp09"), String).TrimEnd
                    .Clipboard10 = CType(Rdr("qClp10"), String).TrimEnd
                    .Clipboard11 = CType(Rdr("qClp11"), String).TrimEnd
                    .Clipboard12 = CType(Rdr("qClp12"), String).TrimEnd
                    .Clipboard13 = CType(Rdr("qClp13"), String).TrimEnd
                    .Clipboard14 = CType(Rdr("qClp14"), String).TrimEnd
                    .Clipboard15 = CType(Rdr("qClp15"), String).TrimEnd
                    .Clipboard16 = CType(Rdr("qClp16"), String).TrimEnd
                    .Clipboard17 = CType(Rdr("qClp17"), String).TrimEnd
                    .Clipboard18 = CType(Rdr("qClp18"), String).TrimEnd
                    .Clipboard19 = CType(Rdr("qClp19"), String).TrimEnd
                    .Clipboard20 = CType(Rdr("qClp20"), String).TrimEnd
                End If
            End With

            '*******************************************
            'CleanUp, get ready to close
            '*******************************************
            Rdr.Close()
            ' The command is disposed before the connection is closed. Cmd is reused nowhere else.
            With Cmd
                .Dispose()
            End With

            ' A failed close returns False even though Preset has already been filled from the
            ' row.
            If Not bMdb_Close(Cnn, nRetErr, qRetErr) Then Exit Function


        Catch ex As Exception
            ' Inside a VB Catch block, Err() reflects the caught exception, so its number and
            ' message go back to the caller.
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            ' OleDbConnection.Close is allowed on a connection that is not open, so this line runs
            ' the same whether the failure came before or after bMdb_Open.
            Cnn.Close()
            Exit Function
        End Try


        Return True

    End Function

#End Region

#Region "New"

    ''' <summary>
    ''' Returns True only if the insert was committed and the connection closed. On any failure, the
    ''' Finally block attempts a rollback and always closes the connection.
    ''' </summary>
    Private Function bZzf_NewAax(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean

        bZzf_NewAax = False

        Dim q1IdzNew As String = ""
        Dim q1File As String = ""
        Dim q2Fld As String = ""
        Dim q3Sql As String = ""
        Dim q4ValOneRow As String = ""

        '***********
        'Get PthFil
        '***********
        ' Unlike LoadPresets, the target file follows the current group.
        q1File = GetDataFolder() & GetFileName("bas", o0App.nGrpNow, 0)

        ' Declared outside the Try so the Finally block can see it. If a step fails before
        ' BeginTransaction, uTrn is still Nothing, and the calls on it in Finally throw into the
        ' empty inner Catch.
        Dim uTrn As System.Data.OleDb.OleDbTransaction = Nothing 'must be declared Global to this Function
        Dim Cnn As New System.Data.OleDb.OleDbConnection()
        Try

            '******************
            'Set col values
            '******************

            q2Fld = "[qIdz]"
            q2Fld += "," & "[qStr01]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr02]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr03]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr04]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr05]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr06]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr07]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr08]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr09]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr10]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr11]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr12]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr13]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr14]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr15]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr16]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr17]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr18]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr19]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr20]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr21]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr22]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr23]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr24]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr25]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr26]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr27]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr28]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr29]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr30]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr31]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr32]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr33]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr34]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr35]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStr36]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpStr]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qStrX]"
            q4ValOneRow += "," & "''"
            ' Numeric columns default to 0 and text columns to the empty string literal ''. The
            ' qDte text columns below follow the same rule.
            q2Fld += "," & "[nDte01]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte02]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte03]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte04]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte05]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte06]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte07]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte08]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte09]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte10]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte11]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nDte12]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[qDte01]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte02]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte03]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte04]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte05]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte06]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte07]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte08]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte09]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte10]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte11]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDte12]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpDte]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qDteX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[dNum01]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum02]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum03]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum04]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum05]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum06]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum07]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum08]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum09]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum10]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum11]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[dNum12]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[qClpNum]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qNumX]"
            q4ValOneRow += "," & "''"
            ' Check columns get the bare literal False, which Access SQL accepts for Yes/No
            ' fields.
            q2Fld += "," & "[bChk01]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk02]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk03]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk04]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk05]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk06]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk07]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk08]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk09]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk10]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk11]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[bChk12]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[qClpChk]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qChkX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpObo1]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpObo2]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qOboX]"
            q4ValOneRow += "," & "''"
            ' Row counts and sums for the expanded sections start at 0, so a new record begins
            ' with no child rows.
            q2Fld += "," & "[nXpdRowS]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[qClpXpdStr]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpXpdDte]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpXpdNum]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpXpdChk]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qXpdX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qAabX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[nAahRowS]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nAahChkS]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[nAahDteLast]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[qAahDteLast]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[dAahSum]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[qClpAahChk]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahDte]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahStr1]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahStr2]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahStr3]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahStr4]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahNum]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahSum]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qClpAahX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qAahX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[bExtX]"
            q4ValOneRow += "," & "False"
            q2Fld += "," & "[nExtX]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[jExtX]"
            q4ValOneRow += "," & "0"
            q2Fld += "," & "[qExt]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[qExtX]"
            q4ValOneRow += "," & "''"
            q2Fld += "," & "[nUpdDte]"
            ' These two stamps are inserted without quotes, so the text returned by n_Dte and
            ' n_Tme must read as numbers to Access. The qUpdDte stamp that follows is quoted as
            ' text.
            q4ValOneRow += "," & n_Dte("now").ToString
            q2Fld += "," & "[nUpdTme]"
            q4ValOneRow += "," & n_Tme("now").ToString
            q2Fld += "," & "[qUpdDte]"
            q4ValOneRow += "," & "'" & q_Dte(-1, False, 11) & "'"

            '******************
            'Get ready to write
            '******************
            Dim Cmd As New System.Data.OleDb.OleDbCommand()
            '**********************************************
            'Open MSAccess DB
            '**********************************************
            If Not bMdb_Open(Cnn, q1File, "<access-db-password>", nRetErr, qRetErr) Then Exit Function

            '***********************************************
            'SetVar qSql
            '***********************************************
            '
            'First - calc Idz(ie PK)
            If Not bMdb_Idz(Cnn, "TblAax", "[qIdz]",
                q1IdzNew, nRetErr, qRetErr) Then Exit Function

            ' With key K this gives "([qIdz],[qStr01],...) VALUES ('K','',...)". The key is quoted
            ' because qIdz is compared as text elsewhere, for example '1000000000000000' in
            ' LoadPresets.
            q3Sql = "(" & q2Fld & ")" &
                " VALUES ('" & q1IdzNew & "'" & q4ValOneRow & ")"

            '
            'Second - do insert Sql
            With Cmd
                ' bMdb_Idz has already run on this open connection, so the key is computed from
                ' TblAax before the insert is built. Both steps need Cnn open.
                .Connection = Cnn
                .CommandText = "INSERT INTO TblAax " & q3Sql & ";"
                .CommandType = CommandType.Text
                'Get aTrn object
                uTrn = Cnn.BeginTransaction
                ' OleDb requires a command on a connection with a pending transaction to carry
                ' that transaction. Without this line, ExecuteNonQuery throws
                ' InvalidOperationException.
                .Transaction = uTrn
                .ExecuteNonQuery()
                ' After Commit the row is stored even if bMdb_Close fails later. In that case the
                ' function returns False and IdzNewCopy is not updated.
                uTrn.Commit()
                .Dispose()
            End With

            '*****************************************************
            'Close MSAccess DB
            '****************************************************
            If Not bMdb_Close(Cnn, nRetErr, qRetErr) Then Exit Function

            ' Reached only after the connection closed successfully. Callers read the new key from
            ' IdzNewCopy, not from the return value.
            IdzNewCopy = q1IdzNew
            bZzf_NewAax = True

        Catch ex As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            Exit Function
        Finally

            Try
                With uTrn
                    ' The function name is still False on every failure path, so rollback is
                    ' attempted only then. If the failure came after Commit, Rollback throws, the
                    ' inner Catch absorbs it, and Dispose is skipped.
                    If Not bZzf_NewAax Then
                        .Rollback()
                    End If
                    .Dispose()
                End With
            Catch ex As Exception
            End Try
            ' Runs on every path, after the transaction is handled, so the file is released even
            ' when the insert failed.
            Cnn.Close()

        End Try

        ' Reached only when the Try finished without Exit Function, which means bZzf_NewAax has
        ' already been set to True.
        Return True

    End Function

    ''' <summary>
    ''' Opens no connection of its own. It chains bZzf_NewTpl1, ReadBaseIndex and
    ''' CreateTemplateRecord in that order and stops at the first one that returns False, leaving
    ''' that callee's error in nRetErr and qRetErr.
    ''' </summary>
    Private Function bZzf_NewTpl(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean

        bZzf_NewTpl = False

        ' Decimal holds 16-digit keys exactly, so adding 1 never rounds. Double loses whole-number
        ' precision above 2^53, about 9.007E15.
        Dim jIdzBas As Decimal = 0

        Dim qIdzNew As String = ""
        Dim oAaxStr As AaxStr = Nothing

        ' The template row under the fixed key is read first. If that read fails, no base index is
        ' read and nothing is written.
        If Not bZzf_NewTpl1("1000000000000000", oAaxStr, nRetErr, qRetErr) Then Exit Function

        'Get new BasIdz
        If Not ReadBaseIndex(o0App.nGrpNow, jIdzBas, nRetErr, qRetErr) Then Exit Function
        ' The new key is one above the base index of the current group. A base of 1000000000000041
        ' gives "1000000000000042", which has no decimal point or separators.
        qIdzNew = System.Decimal.Add(jIdzBas, 1).ToString

        'Copy to NewBasIdz
        If CreateTemplateRecord(qIdzNew, oAaxStr, nRetErr, qRetErr) Then
            ' The new key goes to IdzNewCopy only when CreateTemplateRecord succeeds. Otherwise
            ' the function returns False and IdzNewCopy is left as it was.
            bZzf_NewTpl = True
            IdzNewCopy = qIdzNew
        End If

    End Function

#End Region

End Module
