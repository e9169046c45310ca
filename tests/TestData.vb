Imports Mono.Data.Sqlite
Imports System.Windows.Forms

' Setup shared by the test files: a data folder made from the program's template, SQL on its
' files, and answering the forms a job shows in its modal loop.
Public Module TestData

    Public ReadOnly qTpl As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../src/bin/Debug/net48/tpl")) & "/"

    ' A new data folder (with tmp/) holding a copy of the template files; the caller deletes it.
    Public Function MakeDataFolder() As String
        Dim qFol As String = Path.Combine(Path.GetTempPath(), "kob7x-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(qFol & "tmp")
        For Each f In Directory.GetFiles(qTpl)
            File.Copy(f, qFol & Path.GetFileName(f))
        Next
        Return qFol
    End Function

    ' Runs SQL on a data file and returns the first value.
    Public Function Sql(qFil As String, qSql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & qFil & ";FailIfMissing=True")
            cn.Open()
            Using cm As New SqliteCommand(qSql, cn)
                Return cm.ExecuteScalar()
            End Using
        End Using
    End Function

    ' Runs act on the first shown form of type T once the modal loop of the code under test is running.
    Public Sub OnShow(Of T As Form)(act As Action(Of T), Optional bFit As Func(Of T, Boolean) = Nothing)
        Dim tmr As New Timer With {.Interval = 50}
        Dim nTck As Integer = 0
        AddHandler tmr.Tick, Sub()
                                 nTck += 1
                                 Dim oFrm = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso (bFit Is Nothing OrElse bFit(f)))
                                 If oFrm Is Nothing AndAlso nTck < 100 Then Exit Sub
                                 tmr.Stop() : tmr.Dispose()
                                 If oFrm IsNot Nothing Then act(oFrm)
                             End Sub
        tmr.Start()
    End Sub

End Module
