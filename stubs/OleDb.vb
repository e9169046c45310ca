' Stand-in for System.Data.OleDb over the Jet / MS Access engine (Microsoft.Jet.OLEDB.4.0),
' which these machines lack. Each .mdb/.mde file is a SQLite database opened through
' Mono.Data.Sqlite; the connection string's "data source=" names the file, Provider and the
' database password are not checked. A missing file fails to open, as with Jet (no new file).
' Only the members the program calls; only SQL that SQLite rejects is translated (Jet's MOD).
Imports Mono.Data.Sqlite
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String = ""
        Friend oSql As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(qConStr As String)
            ConnectionString = qConStr
        End Sub

        ' The file named by "data source=", with either path separator.
        Friend Function q_File() As String
            Dim m As Match = Regex.Match(ConnectionString, "data source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            Dim qPth As String = m.Groups(1).Value.Trim()
            Return qPth.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
        End Function

        Public Sub Open()
            Dim qPth As String = q_File()
            If Not IO.File.Exists(qPth) Then
                Throw New IO.FileNotFoundException("ファイル '" & qPth & "' が見つかりませんでした。", qPth)
            End If
            Close()
            oSql = New SqliteConnection("Data Source=" & qPth & ";FailIfMissing=True;Default Timeout=10")
            oSql.Open()
        End Sub

        Public Sub Close()
            If oSql IsNot Nothing Then oSql.Dispose()
            oSql = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(oSql.BeginTransaction())
        End Function
    End Class

    Public Class OleDbTransaction
        Implements IDisposable

        Friend oSql As SqliteTransaction

        Friend Sub New(oTrn As SqliteTransaction)
            oSql = oTrn
        End Sub

        Public Sub Commit()
            oSql.Commit()
        End Sub

        Public Sub Rollback()
            oSql.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oSql.Dispose()
        End Sub
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    ' Jet binds "?" by position; the names the code gives are ignored.
    Public Class OleDbParameterCollection
        Friend oLst As New List(Of OleDbParameter)

        Public Sub Clear()
            oLst.Clear()
        End Sub

        Public Function AddWithValue(qNme As String, oVal As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = qNme, .Value = If(oVal, DBNull.Value)}
            oLst.Add(p)
            Return p
        End Function
    End Class

    ' The command may be used again after Dispose (the code does), so each call makes its own
    ' SQLite command.
    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function o_Cmd() As SqliteCommand
            Dim c As New SqliteCommand(q_SqlJet(CommandText), Connection.oSql)
            If Transaction IsNot Nothing Then c.Transaction = Transaction.oSql
            For Each p In Parameters.oLst
                c.Parameters.Add(New SqliteParameter() With {.Value = p.Value})
            Next
            Return c
        End Function

        ' Jet's "a MOD b" is SQLite's "a % b"; text inside quotes is left alone. A LIKE pattern
        ' with Jet's bracketed literals ([%] [_] [[]) gets SQLite's ESCAPE form instead.
        Friend Shared Function q_SqlJet(qSql As String) As String
            Dim qPrt() As String = qSql.Split("'"c)
            For i = 0 To qPrt.Length - 1 Step 2
                qPrt(i) = Regex.Replace(qPrt(i), "\bMOD\b", "%", RegexOptions.IgnoreCase)
            Next
            qSql = String.Join("'", qPrt)
            Return Regex.Replace(qSql, "(\bLIKE\s*)'((?:[^']|'')*\[(?:[^']|'')*)'", Function(m) m.Groups(1).Value & "'" &
                m.Groups(2).Value.Replace("\", "\\").Replace("[[]", "[").Replace("[%]", "\%").Replace("[_]", "\_") & "' ESCAPE '\'", RegexOptions.IgnoreCase)
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim c = o_Cmd()
            Return New OleDbDataReader(c.ExecuteReader(), c)
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using c = o_Cmd()
                Return c.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Using c = o_Cmd()
                Return c.ExecuteScalar()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private oSql As SqliteDataReader
        Private oCmd As SqliteCommand

        Friend Sub New(oRdr As SqliteDataReader, oCm As SqliteCommand)
            oSql = oRdr : oCmd = oCm
        End Sub

        ' A column the query lacks throws, as with Jet.
        Default Public ReadOnly Property Item(qNme As String) As Object
            Get
                Return oSql.GetValue(oSql.GetOrdinal(qNme))
            End Get
        End Property

        Public Function Read() As Boolean
            Return oSql.Read()
        End Function

        Public Sub Close()
            oSql.Close()
            oCmd.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ' Fill opens and closes the connection itself; the columns take the declared types.
    Public Class OleDbDataAdapter
        Private qSql As String
        Private oCon As OleDbConnection

        Public Sub New(qSelect As String, oCn As OleDbConnection)
            qSql = qSelect
            oCon = oCn
        End Sub

        Public Function Fill(oDs As DataSet, qTbl As String) As Integer
            Dim bOpn As Boolean = oCon.oSql Is Nothing
            If bOpn Then oCon.Open()
            Try
                Using a As New SqliteDataAdapter(OleDbCommand.q_SqlJet(qSql), oCon.oSql)
                    Return a.Fill(oDs, qTbl)
                End Using
            Finally
                If bOpn Then oCon.Close()
            End Try
        End Function
    End Class

End Namespace
