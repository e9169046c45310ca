'***************************************************************
'　dbx1：データベース最適化（『顧客番７』の初期メニューから起動）
'　引数：<フォルダー> <パスワード>
'　フォルダー内の *.mdb を一つずつ最適化（別ファイルへ圧縮→元と置換え）
'***************************************************************
Module Dbx1Main

    ''' <summary>
    ''' Returns 1 when fewer than two arguments are given, otherwise the number of files that
    ''' failed, so 0 means every file found was compacted and replaced.
    ''' </summary>
    Function Main(qArgA() As String) As Integer

        Dim qFol As String              '対象フォルダー
        Dim qPwd As String              'データベースのパスワード
        Dim qWrk As String              '最適化先（ワーク）パス
        Dim nErrS As Integer = 0        'エラー数

        If qArgA.Length < 2 Then
            Console.Error.WriteLine("dbx1 <folder> <password>")
            Return 1
        End If

        'フォルダーは空白を含むことがある（引数は区切られずに渡される）
        qFol = String.Join(" ", qArgA, 0, qArgA.Length - 1)
        ' The last argument is the password and all earlier ones are rejoined with single spaces
        ' as the folder, e.g. arguments C:\My, Data and pw give the folder C:\My Data.
        qPwd = qArgA(qArgA.Length - 1)
        If Path.DirectorySeparatorChar <> "\"c Then qFol = qFol.Replace("\"c, Path.DirectorySeparatorChar)

        For Each qMdb As String In Directory.GetFiles(qFol, "*.mdb")

            qWrk = qMdb & ".dbx"
            Try
                If File.Exists(qWrk) Then File.Delete(qWrk)
                Call New JRO.JetEngine().CompactDatabase(q_Con(qMdb, qPwd), q_Con(qWrk, qPwd))
                ' The original is deleted only after compaction succeeded; on any failure the work
                ' file is removed and the original stays as it was.
                File.Delete(qMdb)
                File.Move(qWrk, qMdb)
                Console.WriteLine("OK " & qMdb)

            Catch ex As Exception
                nErrS += 1
                Console.Error.WriteLine("NG " & qMdb & " : " & ex.Message)
                If File.Exists(qWrk) Then File.Delete(qWrk)
            End Try

        Next

        Return nErrS

    End Function

    '接続文字列（Jet）
    Private Function q_Con(qPth As String, qPwd As String) As String

        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""" & qPth & """;Jet OLEDB:Database Password=""" & qPwd & """"

    End Function

End Module
