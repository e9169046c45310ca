' Replaces stored records in a database file, one delete followed by one insert inside a single
' OleDb transaction. SaveMaster and SaveParams pick the file from the temporary folder or the data
' folder by their flag, while SaveTemplate always uses the data folder with a different file
' index. All three follow the same path: open, begin transaction, delete, insert text from a
' qZzf_SetSql helper, commit, close, then a Cleanup label. At Cleanup, the rollback runs when the
' function's own result is still False. Failures come back through the ByRef error number and text
' rather than as exceptions.
Imports System.Data.OleDb

Partial Module AaxRecordLoader
#Region "Master Dat Read"
    ''' <summary>
    ''' Returns True only when the commit and bMdb_Close both succeed. The deletion and insertion
    ''' are undone together on any exception before the commit.
    ''' </summary>
    Private Function SaveMaster(ByVal bCnv As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim qFilBas As String = String.Empty
        Dim qVal As String = String.Empty

        SaveMaster = False
        ' True reads the file from o0App.qFolTmp, any other value from GetDataFolder(); the file
        ' name is the same in both cases.
        Select Case bCnv
            Case True
                qFilBas = o0App.qFolTmp & GetFileName("bas", 0, 0)
            Case Else
                qFilBas = GetDataFolder() & GetFileName("bas", 0, 0)
        End Select
        Dim oTrn As OleDbTransaction = Nothing
        Dim oCnn As New OleDbConnection
        Try
            Dim oCmd As New OleDbCommand
            ' If the open fails, nRetErr and qRetErr are left as bMdb_Open set them, and oTrn is
            ' still Nothing when Cleanup runs.
            If Not bMdb_Open(oCnn, qFilBas, "DB_PASSWORD_PLACEHOLDER", nRetErr, qRetErr) Then
                GoTo Cleanup
            End If
            oCmd.Connection = oCnn
            With oCmd
                oTrn = oCnn.BeginTransaction
                .Transaction = oTrn
                .CommandType = CommandType.Text

                ' Removes every row of the current MasterData.Kind, so the insert below leaves
                ' exactly the rows it adds for that kind.
                .CommandText = "DELETE FROM TblMas WHERE [nKnd]=" & MasterData.Kind.ToString & ";"
                .ExecuteNonQuery()

                ' The helper's text is appended straight after the table name, so it must hold the
                ' rest of the INSERT statement.
                qVal = qZzf_SetSqlMas()
                .CommandText = "INSERT INTO TblMas" & qVal & ";"
                .ExecuteNonQuery()

                oTrn.Commit()
                .Dispose()
            End With
            If Not bMdb_Close(oCnn, nRetErr, qRetErr) Then GoTo Cleanup
        Catch ex As Exception
            ' Inside a Catch block the VB Err object reflects the caught exception, which is how
            ' its number and message reach the caller.
            Dim oErr As ErrObject = Err()
            nRetErr = oErr.Number
            qRetErr = oErr.Description
            oErr = Nothing
            GoTo Cleanup
        End Try
        ' Skipped by every GoTo above, so the result stays False on any failure path.
        SaveMaster = True
Cleanup:
        Try
            With oTrn
                ' When oTrn is Nothing, or was already committed before bMdb_Close failed, these
                ' calls throw and the empty Catch absorbs it. In the second case the rows stay
                ' committed while False is returned.
                If Not SaveMaster Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        ' Runs on every path, even after bMdb_Close has already closed the connection.
        oCnn.Close()
    End Function
#End Region
#Region "Prs Dat Read"
    Private Function SaveParams(ByVal bCnv As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim qVal As String = String.Empty
        Dim qFilBas As String = String.Empty

        SaveParams = False
        Select Case bCnv
            Case True
                qFilBas = o0App.qFolTmp & GetFileName("bas", 0, 0)
            Case Else
                qFilBas = GetDataFolder() & GetFileName("bas", 0, 0)
        End Select
        Dim oTrn As OleDbTransaction = Nothing
        Dim oCmd As OleDbCommand
        Dim oCnn As New OleDbConnection
        Try
            oCmd = New OleDbCommand
            If Not bMdb_Open(oCnn, qFilBas, "DB_PASSWORD_PLACEHOLDER", nRetErr, qRetErr) Then
                GoTo Cleanup
            End If
            With oCmd
                .Connection = oCnn

                oTrn = oCnn.BeginTransaction
                .Transaction = oTrn
                .CommandType = CommandType.Text

                qVal = qZzf_SetSqlPrs()
                ' A failed delete is ignored and the insert still runs in the same transaction.
                Try
                    .CommandText = "DELETE FROM TblPrs WHERE [qIdz]='1000000000000000';"
                    .ExecuteNonQuery()
                Catch ex As Exception
                End Try
                .CommandText = "INSERT INTO TblPrs" & qVal & ";"
                .ExecuteNonQuery()

                oTrn.Commit()
                .Dispose()
                oCmd = Nothing
            End With

            If Not bMdb_Close(oCnn, nRetErr, qRetErr) Then GoTo Cleanup
        Catch ex As Exception
            Dim oErr As ErrObject = Err()
            nRetErr = oErr.Number
            qRetErr = oErr.Description
            oErr = Nothing
            GoTo Cleanup
        End Try
        SaveParams = True
Cleanup:
        Try
            With oTrn
                If Not SaveParams Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        oCnn.Close()
    End Function
#End Region
#Region "Aaa to QP"
    Private Function SaveTemplate(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        SaveTemplate = False
        Dim qVal As String = String.Empty
        Dim qFilDat As String = String.Empty
        ' Always the data folder, with -1 as the second file-name argument where the other two
        ' methods pass 0.
        qFilDat = GetDataFolder() & GetFileName("bas", -1, 0)
        Dim oTrn As OleDbTransaction = Nothing
        Dim oCnn As New OleDbConnection
        Try
            Dim oCmd As New OleDbCommand
            If Not bMdb_Open(oCnn, qFilDat, "DB_PASSWORD_PLACEHOLDER", nRetErr, qRetErr) Then
                GoTo Cleanup
            End If
            With oCmd
                .Connection = oCnn
                oTrn = oCnn.BeginTransaction
                .Transaction = oTrn

                ' This delete runs in the transaction, so Cleanup's rollback restores the old
                ' template if the insert below fails. Any error from it is ignored.
                Try
                    .CommandText = "DELETE FROM TblAax WHERE [qIdz]='1000000000000000';"
                    .ExecuteNonQuery()
                Catch ex As Exception
                End Try

                o1FrmAaa1.Focus()
                ' The key passed here matches the one deleted above, so the insert replaces that
                ' row.
                qVal = qZzf_SetSqlTpl("1000000000000000")
                .CommandText = "INSERT INTO TblAax " & qVal & ";"
                .CommandType = CommandType.Text
                .ExecuteNonQuery()

                oTrn.Commit()
                .Dispose()
                oCmd = Nothing
            End With
            If Not bMdb_Close(oCnn, nRetErr, qRetErr) Then GoTo Cleanup
        Catch ex As Exception
            Dim oErr As ErrObject = Err()
            nRetErr = oErr.Number
            qRetErr = oErr.Description
            oErr = Nothing
            GoTo Cleanup
        End Try
        SaveTemplate = True
Cleanup:
        Try
            With oTrn
                ' Uses the same rollback-on-False rule as SaveMaster, so a failed insert also
                ' undoes the delete.
                If Not SaveTemplate Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        oCnn.Close()
    End Function
#End Region
End Module
