' Stand-in for JRO (Microsoft Jet and Replication Objects, the COM library behind
' JRO.JetEngine.CompactDatabase), which needs Windows and the Jet engine. Here each .mdb is a
' SQLite file (as in the System.Data.OleDb stand-in), so compaction is SQLite's VACUUM INTO a new
' file. Only the member dbx1 calls. The password in the connection strings is not checked.

Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.JRO
    Public Class JetEngine

        ' Jet: copies the source database compacted into a new file; the source stays as it is,
        ' a missing source or an existing destination is an error.
        Public Sub CompactDatabase(SourceConnection As String, Destconnection As String)
            Dim qSrc As String = q_DatSrc(SourceConnection)
            Dim qDst As String = q_DatSrc(Destconnection)

            If Not File.Exists(qSrc) Then Throw New FileNotFoundException("Could not find file '" & qSrc & "'.", qSrc)
            If File.Exists(qDst) Then Throw New IOException("Database '" & qDst & "' already exists.")

            Using oCon As New SqliteConnection("Data Source=" & qSrc)
                oCon.Open()
                Using oCmd As New SqliteCommand("VACUUM INTO @dst", oCon)
                    oCmd.Parameters.AddWithValue("@dst", qDst)
                    oCmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ' 接続文字列の Data Source（区切りは \ / のどちらも可、OS の区切りで返す）
        Private Shared Function q_DatSrc(qCon As String) As String
            Dim oBld As New DbConnectionStringBuilder()
            oBld.ConnectionString = qCon
            Dim qPth As String = CStr(oBld("Data Source"))
            If Path.DirectorySeparatorChar <> "\"c Then qPth = qPth.Replace("\"c, Path.DirectorySeparatorChar)
            Return qPth
        End Function

    End Class
End Namespace
