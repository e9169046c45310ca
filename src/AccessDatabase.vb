Imports System.Data.OleDb

''' <summary>
''' Wraps OLE DB access to Jet 4.0 database files. Each function returns True on success; on an
''' exception it returns False and passes the error number and description back through ByRef
''' arguments instead of throwing. bMdb_Open opens or reopens a connection from a path and password,
''' and bMdb_Close closes and disposes it. bMdb_Idz needs an already-open connection and derives the
''' next ID from a column maximum. bMdb_ZipAdr opens its own connection to a postal-code dictionary,
''' runs one or two lookups, and closes the connection before returning the matches in a one-based
''' array.
''' </summary>
Module AccessDatabase

    '----------------------------------------------------------------------------------------------------
    ' MDB 閉じる。呼び出し側が先に Dispose していても構わない。
    Public Function bMdb_Close(ByRef cn As OleDbConnection, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        bMdb_Close = False
        Try
            If cn IsNot Nothing Then
                cn.Close()
                cn.Dispose()
            End If
            bMdb_Close = True
        Catch ex As Exception
            With Err()
                nRetErr = .Number : qRetErr = .Description
            End With
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------
    ' 次の未使用 ID（qFld の最大値＋1、16桁）。表が空なら 1000000000000001（固定行 1000000000000000 の次）。
    Public Function bMdb_Idz(ByRef cn As OleDbConnection, qTbl As String, qFld As String, ByRef qRetIdz As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        bMdb_Idz = False
        Try
            Dim cm As New OleDbCommand
            cm.Connection = cn
            cm.CommandType = CommandType.Text
            cm.CommandText = "SELECT MAX(" & qFld & ") FROM " & qTbl & ";"
            Dim oMax As Object = cm.ExecuteScalar()
            cm.Dispose()
            ' An empty table makes MAX return DBNull, which is caught here.
            If IsDBNull(oMax) OrElse oMax Is Nothing OrElse CStr(oMax) = "" Then
                qRetIdz = "1000000000000001"
            Else
                ' Decimal keeps 16-digit IDs exact, and format "0" prints no separators or
                ' exponent, so a maximum of 1000000000000005 gives "1000000000000006".
                qRetIdz = (CDec(oMax) + 1D).ToString("0")
            End If
            bMdb_Idz = True
        Catch ex As Exception
            With Err()
                nRetErr = .Number : qRetErr = .Description
            End With
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------
    ' MDB 開く（開いていれば閉じて開き直す）。ファイルがなければ失敗（新規作成しない）。
    Public Function bMdb_Open(ByRef cn As OleDbConnection, qPthFil As String, qPwd As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        bMdb_Open = False
        Try
            If cn Is Nothing Then cn = New OleDbConnection
            ' The connection string can only be changed while the connection is closed, and
            ' closing an already closed connection is allowed, so this also covers a fresh
            ' connection.
            cn.Close()
            cn.ConnectionString = "Provider=Microsoft.JET.OLEDB.4.0;data source=" & qPthFil _
                                  & ";Jet OLEDB:Database Password=" & qPwd & ";"
            cn.Open()
            bMdb_Open = True
        Catch ex As Exception
            With Err()
                nRetErr = .Number : qRetErr = .Description
            End With
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------
    ' 郵便番号辞書（zipNN.mde の TblZip: qZip "NNN-NNNN", qPrf 都道府県, qAdr 市区町村・町域）
    ' nKnd 1: 郵便番号 qKey → 住所（bPrf なら都道府県から、bWid なら全角）
    ' nKnd 2: 住所 qKey → "NNN-NNNN" & qSep & 住所（辞書の町域を含む住所、なければ qKey で始まる町域）
    ' 候補は qRetA(1..nRetCnt)。
    Public Function bMdb_ZipAdr(nKnd As Integer, bPrf As Boolean, bWid As Boolean, qPthFil As String, qKey As String, qSep As String, ByRef nRetCnt As Integer, ByRef qRetA As String(), ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        bMdb_ZipAdr = False
        nRetCnt = 0
        ReDim qRetA(0)
        ' The connection is local to this call and is closed on both the success path and the
        ' error path.
        Dim cn As New OleDbConnection
        Try
            ' On failure, the error values set by bMdb_Open are passed straight back and the
            ' result stays False.
            If Not bMdb_Open(cn, qPthFil, "", nRetErr, qRetErr) Then Exit Function
            Dim qNar As String = Trim("" & qKey)
            Dim cm As New OleDbCommand
            cm.Connection = cn
            cm.CommandType = CommandType.Text
            If nKnd = 2 Then
                ' instr matches rows whose town text appears anywhere inside the key, so a full
                ' address with a block number after it still matches.
                cm.CommandText = "SELECT * FROM TblZip WHERE instr(?,[qAdr])>0 ORDER BY [qZip];"
                cm.Parameters.AddWithValue("?", qNar)
            Else
                cm.CommandText = "SELECT * FROM TblZip WHERE [qZip]=? ORDER BY [qAdr];"
                ' Digits of any width are normalised to ASCII, so "１２３４５６７" becomes "1234567" and
                ' then "123-4567"; any other digit count is passed on without a hyphen.
                Dim qDgt As String = New String(qNar.Where(Function(c) Char.IsDigit(c)).Select(Function(c) ChrW(AscW("0"c) + CInt(Char.GetNumericValue(c)))).ToArray())
                If qDgt.Length = 7 Then qDgt = qDgt.Substring(0, 3) & "-" & qDgt.Substring(3)
                cm.Parameters.AddWithValue("?", qDgt)
            End If
            Dim oLst As New List(Of String)
            For nTry = 1 To 2
                Dim dr As OleDbDataReader = cm.ExecuteReader()
                While dr.Read()
                    Dim qAdr As String = CStr(dr("qAdr"))
                    If bPrf OrElse nKnd = 2 Then qAdr = CStr(dr("qPrf")) & qAdr
                    ' Printable ASCII other than space is shifted by &HFEE0 into the full-width
                    ' block, so "1" (U+0031) becomes U+FF11.
                    If bWid Then qAdr = New String(qAdr.Select(Function(c) If(c > " "c AndAlso c <= "~"c, ChrW(AscW(c) + &HFEE0), c)).ToArray())
                    If nKnd = 2 Then qAdr = CStr(dr("qZip")) & qSep & qAdr
                    oLst.Add(qAdr)
                End While
                dr.Close()
                ' A second pass runs only for an address lookup with a non-empty key that found
                ' nothing.
                If oLst.Count > 0 OrElse nKnd <> 2 OrElse qNar = "" Then Exit For
                cm.CommandText = "SELECT * FROM TblZip WHERE ([qPrf] || [qAdr]) LIKE ? || '%' OR [qAdr] LIKE ? || '%' ORDER BY [qZip];"
                ' The parameter added for the first pass still holds qNar, so this second one
                ' binds the other placeholder to the same key.
                cm.Parameters.AddWithValue("?", qNar)
            Next
            nRetCnt = oLst.Count
            ' Index 0 is left empty so the matches sit at 1..nRetCnt.
            ReDim qRetA(nRetCnt)
            For i = 1 To nRetCnt
                qRetA(i) = oLst(i - 1)
            Next
            cm.Dispose()
            ' The result is the close result, so a failure to close reports False even though
            ' qRetA is already filled.
            bMdb_ZipAdr = bMdb_Close(cn, nRetErr, qRetErr)
        Catch ex As Exception
            With Err()
                nRetErr = .Number : qRetErr = .Description
            End With
            cn.Close()
        End Try
    End Function

End Module
