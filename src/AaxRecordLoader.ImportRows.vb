' Copies grid rows from the active sheet of o1FrmAas1 into table TblAax of a database file, with
' one INSERT per row and a single transaction for the whole call. ImportRows opens the file for
' the current group and walks the grid rows after nRowNowS. It maps fixed column ranges onto text,
' date, number and check fields, and also stores a newline-joined copy of each range. Text and
' date cells go into the SQL as quoted or converted literals. Number and check cells go in as
' positional OleDb parameters, so the order of the "?" markers and the AddWithValue calls must
' match.
Partial Module AaxRecordLoader

    ''' <summary>
    ''' The result stays False until the final assignment, and every early exit jumps to ExitPos
    ''' with it still False. nRowNowS is the number of grid rows to skip: with nRowNowS = 3 and
    ''' RowCount = 5, the loop inserts zero-based rows 3 and 4. If nRowNowS is at least RowCount, no
    ''' row is inserted, the empty transaction is committed and the result is True.
    ''' </summary>
    Private Function ImportRows(ByVal nRowNowS As Integer, _
                    ByRef nRetErr As Integer, _
                    ByRef qRetErr As String _
                    ) As Boolean

        ImportRows = False

        Dim y As Integer
        Dim x As Integer
        Dim Bsql As String
        Dim Qsql As String
        Dim Vsql As String

        ' The database path joins the data folder with a file name chosen from the current group
        ' o0App.nGrpNow, so each group imports into its own file.
        Dim qFilNme As String = GetDataFolder() & GetFileName("bas", o0App.nGrpNow, 0)
        Dim cTrn As System.Data.OleDb.OleDbTransaction

        cTrn = Nothing
        ' The connection is created outside the Try so that ExitPos can close it on every path,
        ' including a failed open.
        Dim cDbe As New System.Data.OleDb.OleDbConnection
        Try
            Dim cCmd As New System.Data.OleDb.OleDbCommand

            ' A failed open skips the whole import with the result False, and the ByRef error pair
            ' is handed straight to bMdb_Open.
            If Not bMdb_Open(cDbe, qFilNme, _
                "DB_PASSWORD", nRetErr, qRetErr) Then GoTo ExitPos
            With cCmd
                .Connection = cDbe
                .CommandType = CommandType.Text
                ' One transaction spans every row, so a failure part-way leaves no row of this
                ' call committed.
                cTrn = cDbe.BeginTransaction
                .Transaction = cTrn

                With o1FrmAas1.XssAas1.ActiveSheet
                    ' y is one-based, so each GetValue call uses y - 1 as the zero-based row
                    ' index.
                    For y = nRowNowS + 1 To .RowCount
                        ' The command object is reused for every row. Without this clear, the
                        ' previous row's 24 parameters would stay ahead of the new ones and shift
                        ' every positional binding.
                        cCmd.Parameters.Clear()
                        ' The id cell's index is z1ColAasIdz minus one, turning a one-based column
                        ' number into a zero-based index. Each text value is prefixed with "" so
                        ' an empty cell becomes an empty string, and single quotes are doubled so
                        ' that O'Neil is written as 'O''Neil'.
                        Bsql = "[qIdz]" : Vsql = "'" & Replace("" & .GetValue(y - 1, z1ColAasIdz - 1), "'", "''") & "'"

                        ' Grid columns 1 to 36 map one-to-one onto qStr01 to qStr36, so the column
                        ' index equals the field number.
                        Bsql += ",[qStr01]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 1), "'", "''") & "'"
                        Bsql += ",[qStr02]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 2), "'", "''") & "'"
                        Bsql += ",[qStr03]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 3), "'", "''") & "'"
                        Bsql += ",[qStr04]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 4), "'", "''") & "'"
                        Bsql += ",[qStr05]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 5), "'", "''") & "'"
                        Bsql += ",[qStr06]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 6), "'", "''") & "'"
                        Bsql += ",[qStr07]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 7), "'", "''") & "'"
                        Bsql += ",[qStr08]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 8), "'", "''") & "'"
                        Bsql += ",[qStr09]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 9), "'", "''") & "'"
                        Bsql += ",[qStr10]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 10), "'", "''") & "'"
                        Bsql += ",[qStr11]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 11), "'", "''") & "'"
                        Bsql += ",[qStr12]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 12), "'", "''") & "'"
                        Bsql += ",[qStr13]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 13), "'", "''") & "'"
                        Bsql += ",[qStr14]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 14), "'", "''") & "'"
                        Bsql += ",[qStr15]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 15), "'", "''") & "'"
                        Bsql += ",[qStr16]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 16), "'", "''") & "'"
                        Bsql += ",[qStr17]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 17), "'", "''") & "'"
                        Bsql += ",[qStr18]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 18), "'", "''") & "'"
                        Bsql += ",[qStr19]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 19), "'", "''") & "'"
                        Bsql += ",[qStr20]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 20), "'", "''") & "'"
                        Bsql += ",[qStr21]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 21), "'", "''") & "'"
                        Bsql += ",[qStr22]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 22), "'", "''") & "'"
                        Bsql += ",[qStr23]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 23), "'", "''") & "'"
                        Bsql += ",[qStr24]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 24), "'", "''") & "'"
                        Bsql += ",[qStr25]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 25), "'", "''") & "'"
                        Bsql += ",[qStr26]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 26), "'", "''") & "'"
                        Bsql += ",[qStr27]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 27), "'", "''") & "'"
                        Bsql += ",[qStr28]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 28), "'", "''") & "'"
                        Bsql += ",[qStr29]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 29), "'", "''") & "'"
                        Bsql += ",[qStr30]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 30), "'", "''") & "'"
                        Bsql += ",[qStr31]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 31), "'", "''") & "'"
                        Bsql += ",[qStr32]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 32), "'", "''") & "'"
                        Bsql += ",[qStr33]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 33), "'", "''") & "'"
                        Bsql += ",[qStr34]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 34), "'", "''") & "'"
                        Bsql += ",[qStr35]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 35), "'", "''") & "'"
                        Bsql += ",[qStr36]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 36), "'", "''") & "'"
                        ' x runs from 2 to 37 and reads column x - 1, which is the same cells 1 to
                        ' 36. Each cell is followed by a line break, so an empty cell gives an
                        ' empty line.
                        Qsql = "" : For x = 2 To 37
                            Qsql += "" & .GetValue(y - 1, x - 1) & "" & vbNewLine
                        Next
                        ' Every cell appends a break, so the text always ends with one, and
                        ' trimming it leaves breaks only between cells. For example, cells "A" and
                        ' "B" followed by 34 empty cells give "A", a break, "B", then 34 more
                        ' breaks: 35 in all, not 36.
                        If q_StrRit(Qsql, 2, 0) = vbNewLine Then Qsql = q_StrLft(Qsql, Qsql.Length - 2, 0)
                        Bsql += ",[qClpStr]" : Vsql += ",'" & Replace(Qsql, "'", "''") & "'"
                        ' qStrX and the other fields below that are not read from the grid get
                        ' fixed empty, zero or False values.
                        Bsql += ",[qStrX]" : Vsql += ",''"

                        ' Cells 37 to 48 pass through n_Dte, and the result is placed unquoted in
                        ' the value list. Whatever n_Dte returns therefore becomes SQL text
                        ' directly.
                        Bsql += ",[nDte01]" : Vsql += "," & n_Dte(.GetValue(y - 1, 37))
                        Bsql += ",[nDte02]" : Vsql += "," & n_Dte(.GetValue(y - 1, 38))
                        Bsql += ",[nDte03]" : Vsql += "," & n_Dte(.GetValue(y - 1, 39))
                        Bsql += ",[nDte04]" : Vsql += "," & n_Dte(.GetValue(y - 1, 40))
                        Bsql += ",[nDte05]" : Vsql += "," & n_Dte(.GetValue(y - 1, 41))
                        Bsql += ",[nDte06]" : Vsql += "," & n_Dte(.GetValue(y - 1, 42))
                        Bsql += ",[nDte07]" : Vsql += "," & n_Dte(.GetValue(y - 1, 43))
                        Bsql += ",[nDte08]" : Vsql += "," & n_Dte(.GetValue(y - 1, 44))
                        Bsql += ",[nDte09]" : Vsql += "," & n_Dte(.GetValue(y - 1, 45))
                        Bsql += ",[nDte10]" : Vsql += "," & n_Dte(.GetValue(y - 1, 46))
                        Bsql += ",[nDte11]" : Vsql += "," & n_Dte(.GetValue(y - 1, 47))
                        Bsql += ",[nDte12]" : Vsql += "," & n_Dte(.GetValue(y - 1, 48))

                        ' The same twelve cells are stored again as raw text in qDte01 to qDte12,
                        ' next to their converted values in nDte01 to nDte12.
                        Bsql += ",[qDte01]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 37), "'", "''") & "'"
                        Bsql += ",[qDte02]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 38), "'", "''") & "'"
                        Bsql += ",[qDte03]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 39), "'", "''") & "'"
                        Bsql += ",[qDte04]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 40), "'", "''") & "'"
                        Bsql += ",[qDte05]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 41), "'", "''") & "'"
                        Bsql += ",[qDte06]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 42), "'", "''") & "'"
                        Bsql += ",[qDte07]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 43), "'", "''") & "'"
                        Bsql += ",[qDte08]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 44), "'", "''") & "'"
                        Bsql += ",[qDte09]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 45), "'", "''") & "'"
                        Bsql += ",[qDte10]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 46), "'", "''") & "'"
                        Bsql += ",[qDte11]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 47), "'", "''") & "'"
                        Bsql += ",[qDte12]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, 48), "'", "''") & "'"
                        ' x runs from 38 to 49 and reads cells 37 to 48, which are the same date
                        ' cells as above.
                        Qsql = "" : For x = 38 To 49
                            Qsql += "" & .GetValue(y - 1, x - 1) & "" & vbNewLine
                        Next
                        If q_StrRit(Qsql, 2, 0) = vbNewLine Then Qsql = q_StrLft(Qsql, Qsql.Length - 2, 0)
                        Bsql += ",[qClpDte]" : Vsql += ",'" & Replace(Qsql, "'", "''") & "'"
                        Bsql += ",[qDteX]" : Vsql += ",''"

                        ' Number cells 49 to 60 are bound as parameters. OleDb ignores the "?"
                        ' names and binds by position, so each AddWithValue must follow the order
                        ' of the markers in Vsql. An empty cell becomes DBNull, so the field is
                        ' stored as NULL.
                        Bsql += ",[dNum01]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 49), DBNull.Value))
                        Bsql += ",[dNum02]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 50), DBNull.Value))
                        Bsql += ",[dNum03]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 51), DBNull.Value))
                        Bsql += ",[dNum04]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 52), DBNull.Value))
                        Bsql += ",[dNum05]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 53), DBNull.Value))
                        Bsql += ",[dNum06]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 54), DBNull.Value))
                        Bsql += ",[dNum07]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 55), DBNull.Value))
                        Bsql += ",[dNum08]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 56), DBNull.Value))
                        Bsql += ",[dNum09]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 57), DBNull.Value))
                        Bsql += ",[dNum10]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 58), DBNull.Value))
                        Bsql += ",[dNum11]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 59), DBNull.Value))
                        Bsql += ",[dNum12]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 60), DBNull.Value))
                        ' x runs from 50 to 61 and reads cells 49 to 60, which are the same number
                        ' cells bound above.
                        Qsql = "" : For x = 50 To 61
                            Qsql += "" & .GetValue(y - 1, x - 1) & "" & vbNewLine
                        Next
                        If q_StrRit(Qsql, 2, 0) = vbNewLine Then Qsql = q_StrLft(Qsql, Qsql.Length - 2, 0)
                        Bsql += ",[qClpNum]" : Vsql += ",'" & Replace(Qsql, "'", "''") & "'"
                        Bsql += ",[qNumX]" : Vsql += ",''"

                        ' Check cells 61 to 72 are bound the same positional way, after the twelve
                        ' number parameters.
                        Bsql += ",[bChk01]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 61), DBNull.Value))
                        Bsql += ",[bChk02]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 62), DBNull.Value))
                        Bsql += ",[bChk03]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 63), DBNull.Value))
                        Bsql += ",[bChk04]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 64), DBNull.Value))
                        Bsql += ",[bChk05]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 65), DBNull.Value))
                        Bsql += ",[bChk06]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 66), DBNull.Value))
                        Bsql += ",[bChk07]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 67), DBNull.Value))
                        Bsql += ",[bChk08]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 68), DBNull.Value))
                        Bsql += ",[bChk09]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 69), DBNull.Value))
                        Bsql += ",[bChk10]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 70), DBNull.Value))
                        Bsql += ",[bChk11]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 71), DBNull.Value))
                        Bsql += ",[bChk12]" : Vsql += ",?" : cCmd.Parameters.AddWithValue("?", If(.GetValue(y - 1, 72), DBNull.Value))
                        ' x runs from 62 to 73 and reads cells 61 to 72, which are the check
                        ' cells.
                        Qsql = "" : For x = 62 To 73
                            Qsql += "" & .GetValue(y - 1, x - 1) & "" & vbNewLine
                        Next
                        If q_StrRit(Qsql, 2, 0) = vbNewLine Then Qsql = q_StrLft(Qsql, Qsql.Length - 2, 0)
                        Bsql += ",[qClpChk]" : Vsql += ",'" & Replace(Qsql, "'", "''") & "'"
                        Bsql += ",[qChkX]" : Vsql += ",''"

                        Bsql += ",[qClpObo1]" : Vsql += ",''"
                        Bsql += ",[qClpObo2]" : Vsql += ",''"
                        Bsql += ",[qOboX]" : Vsql += ",''"

                        Bsql += ",[nXpdRowS]" : Vsql += ",0"

                        Bsql += ",[qClpXpdStr]" : Vsql += ",''"
                        Bsql += ",[qClpXpdDte]" : Vsql += ",''"
                        Bsql += ",[qClpXpdNum]" : Vsql += ",''"
                        Bsql += ",[qClpXpdChk]" : Vsql += ",''"
                        Bsql += ",[qXpdX]" : Vsql += ",''"

                        Bsql += ",[qAabX]" : Vsql += ",''"

                        Bsql += ",[nAahRowS]" : Vsql += ",0"
                        Bsql += ",[nAahChkS]" : Vsql += ",0"
                        Bsql += ",[nAahDteLast]" : Vsql += ",0"
                        Bsql += ",[qAahDteLast]" : Vsql += ",''"
                        Bsql += ",[dAahSum]" : Vsql += ",0"
                        Bsql += ",[qClpAahChk]" : Vsql += ",''"
                        Bsql += ",[qClpAahDte]" : Vsql += ",''"
                        Bsql += ",[qClpAahStr1]" : Vsql += ",''"
                        Bsql += ",[qClpAahStr2]" : Vsql += ",''"
                        Bsql += ",[qClpAahStr3]" : Vsql += ",''"
                        Bsql += ",[qClpAahStr4]" : Vsql += ",''"
                        Bsql += ",[qClpAahNum]" : Vsql += ",''"
                        Bsql += ",[qClpAahSum]" : Vsql += ",''"
                        Bsql += ",[qClpAahX]" : Vsql += ",''"
                        Bsql += ",[qAahX]" : Vsql += ",''"

                        Bsql += ",[bExtX]" : Vsql += ",False"
                        Bsql += ",[nExtX]" : Vsql += ",0"
                        Bsql += ",[jExtX]" : Vsql += ",0"
                        Bsql += ",[qExt]" : Vsql += ",''"
                        Bsql += ",[qExtX]" : Vsql += ",''"

                        ' The update date and time come from n_Dte and n_Tme given "now", and both
                        ' are inserted unquoted.
                        Bsql += ",[nUpdDte]" : Vsql += "," & n_Dte("now").ToString
                        Bsql += ",[nUpdTme]" : Vsql += "," & n_Tme("now").ToString

                        ' qUpdDte is read from column z1ColAasUpd minus one, the same one-based to
                        ' zero-based shift as the id cell.
                        Bsql += ",[qUpdDte]" : Vsql += ",'" & Replace("" & .GetValue(y - 1, z1ColAasUpd - 1), "'", "''") & "'"

                        ' Bsql and Vsql are built in step, each line adding a field name and its
                        ' value. A new field needs both halves on the same line, or the names and
                        ' values will no longer line up.
                        cCmd.CommandText = "INSERT INTO TblAax(" & Bsql & ") VALUES (" & Vsql & ");"
                        ' If an insert throws, control goes to the Catch, and the Commit below is
                        ' never reached.
                        cCmd.ExecuteNonQuery()

                    Next
                End With

                ' The commit runs only after every row has been inserted, and the command is
                ' disposed only on this path.
                cTrn.Commit()
                .Dispose()
            End With
            ' The result becomes True only if closing the database also succeeds.
            If Not bMdb_Close(cDbe, nRetErr, qRetErr) Then GoTo ExitPos

        Catch exp As Exception
            ' Inside the Catch, Err holds the number and description of the caught exception. They
            ' are copied into the ByRef pair, and the result stays False.
            With Err()
                nRetErr = .Number : qRetErr = .Description
            End With : GoTo ExitPos
        End Try

        ' This line is reached only when nothing jumped to ExitPos, meaning every insert, the
        ' commit and the close all succeeded.
        ImportRows = True

ExitPos:
        ' Closing the connection also rolls back a transaction that a failed insert left open.
        cDbe.Close()

    End Function

End Module
