Imports System.IO
Imports System.Net
Imports System.Text

Partial Module FormUtil

    '***************************************************************
    '　処理　：最新版更新（qUrl＋qFil の１行目：最新バージョン、２行目：更新ファイル名（省略時 oUpx.qExe））
    '　戻値　：True＝更新ファイルを起動した（終了して更新）、False＝更新なし・中止・エラー（続行）
    '***************************************************************
    Public Function b_Upx2(qUrl As String, qFil As String, qVer As String, ByRef qRetMsg As String, ByRef oUpx As UpxStr, bMsg As Boolean) As Boolean

        ' bRet stays False on every jump to ExitFunction, so only a finished download followed by
        ' a started process returns True.
        Dim bRet As Boolean = False
        Dim nErr As Integer = 0
        Dim qErr As String = ""
        Dim qTxt As String = ""
        Dim qNew As String = ""
        Dim qExe As String = ""
        Dim oNew As Version = Nothing
        Dim oVer As Version = Nothing

        ' The version file is fetched with one attempt. On failure nErr and qErr hold the reason
        ' but are not shown, and the caller gets False and carries on.
        If Not b_WebHttpGet(1, qUrl & qFil, qTxt, nErr, qErr) Then GoTo ExitFunction
        ' Splitting on both CRLF and LF and dropping blank lines makes the first non-blank line
        ' the version. The second non-blank line, when present, is the file name; otherwise
        ' oUpx.qExe is used.
        Dim qLinA() As String = qTxt.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        If qLinA.Length = 0 Then GoTo ExitFunction
        qNew = qLinA(0).Trim
        qExe = If(qLinA.Length > 1, qLinA(1).Trim, oUpx.qExe)

        '新しいバージョンか
        If Version.TryParse(qNew, oNew) AndAlso Version.TryParse(qVer, oVer) Then
            ' When both strings parse as Version they are compared field by field, so "1.10"
            ' counts as newer than "1.9". An equal or older remote version ends here with False.
            If oNew <= oVer Then GoTo ExitFunction
        ElseIf String.CompareOrdinal(qNew, qVer) <= 0 Then
            ' If either string fails to parse, an ordinal string comparison decides instead. Under
            ' that comparison "v1.10" sorts before "v1.9", so such a pair is treated as not newer.
            GoTo ExitFunction
        End If

        If bMsg Then
            q0Msg = oUpx.qNme & " の 新しいバージョン（" & qNew & "）があります。" & vbCrLf & vbCrLf &
                    "いま更新しますか？（更新するときは、いったん終了します）" & qRetMsg
            q0Ttl = "■ 最新版更新 ■"
            ' Only a result of 1 from the box counts as consent. Any other answer leaves without
            ' downloading and returns False.
            If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 0, True) <> 1 Then GoTo ExitFunction
        End If

        '更新ファイルをダウンロードして起動
        Try
            ' The folder under oUpx.qFol is created first so DownloadFile has a place to write.
            ' Paths are given with backslashes and converted by q_LclPth.
            Directory.CreateDirectory(q_LclPth(oUpx.qFol))
            Using oWeb As New WebClient
                ' The file is taken from the same base URL as the version file and saved under
                ' oUpx.qFol with the same name.
                oWeb.DownloadFile(qUrl & qExe, q_LclPth(oUpx.qFol & qExe))
            End Using
            ' The downloaded file is started as its own process. Returning True tells the caller
            ' to exit so the new file can run the update.
            Process.Start(q_LclPth(oUpx.qFol & qExe))
            bRet = True
        Catch ex As Exception
            ' A failure in creating the folder, downloading or starting the file ends here.
            ' a_NetErr turns the exception into a code and text for the message, and the result
            ' stays False.
            a_NetErr(ex, nErr, qErr)
            If bMsg Then
                q0Msg = "最新版更新で、エラーが発生しました。" & vbCrLf & vbCrLf &
                        "エラー内容(" & nErr.ToString & ")： " & qErr
                q0Ttl = "■ 最新版更新 ■"
                n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
            End If
        End Try

ExitFunction:
        b_Upx2 = bRet
    End Function

    '***************************************************************
    '　処理　：HTTP(S) GET（テキスト、Shift_JIS）。nPn：試行回数
    '***************************************************************
    Public Function b_WebHttpGet(nPn As Integer, qUrl As String, ByRef qRetAns As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        Dim n As Integer = 0

        ' qRetAns is cleared before the loop, so a caller sees "" when every attempt fails.
        qRetAns = ""
        ' A value below 1 still gives one attempt. For example, nPn = 3 tries up to three times
        ' and stops at the first success.
        For n = 1 To Math.Max(nPn, 1)
            ' The error outputs are reset on each pass. After a success they are 0 and "", and
            ' after total failure they describe only the last attempt.
            nRetErr = 0 : qRetErr = ""
            Try
                Dim oReq As HttpWebRequest = CType(WebRequest.Create(qUrl), HttpWebRequest)
                ' The timeout is in milliseconds: 10 seconds to get the response.
                oReq.Timeout = 10000
                ' The whole body is copied into memory before decoding, so a two-byte Shift_JIS
                ' character is never split between reads.
                Using oRes As WebResponse = oReq.GetResponse(), oStm As Stream = oRes.GetResponseStream(), oMem As New MemoryStream
                    oStm.CopyTo(oMem)
                    ' The body is always decoded as Shift_JIS, whatever charset the server
                    ' declares.
                    qRetAns = Encoding.GetEncoding("shift_jis").GetString(oMem.ToArray())
                End Using
                bRet = True
                Exit For
            Catch ex As Exception
                a_NetErr(ex, nRetErr, qRetErr)
            End Try
        Next

        b_WebHttpGet = bRet
    End Function

    '***************************************************************
    '　処理　：郵便番号辞書の更新（qUrl＋qFil の１行目：最新の辞書ファイル名 zipNN.mde）
    '　戻値　：21＝更新した、0＝更新なし、-1＝エラー（nRetErr・qRetErr）
    '***************************************************************
    Public Function n_ZipAdrUpd(qUrl As String, qFil As String, qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Integer

        ' -1 is the starting value, so a failed fetch of the list file returns an error code.
        Dim nRet As Integer = -1
        Dim qTxt As String = ""
        Dim qDic As String = ""

        If Not b_WebHttpGet(1, qUrl & qFil, qTxt, nRetErr, qRetErr) Then GoTo ExitFunction
        ' Appending vbLf guarantees Split returns at least one element, so an empty body gives
        ' qDic = "" instead of an index error. Blank lines are kept, so a blank first line also
        ' gives "".
        qDic = (qTxt & vbLf).Split({vbCrLf, vbLf}, StringSplitOptions.None)(0).Trim

        nRet = 0
        ' An empty name, or a file with that name already in qFol, means there is nothing new, and
        ' the result is 0.
        If qDic = "" OrElse File.Exists(q_LclPth(qFol & qDic)) Then GoTo ExitFunction

        Try
            Using oWeb As New WebClient
                ' The download goes to a .tmp name and is renamed only after it completes. A
                ' broken download therefore never sits under the final name, which the File.Exists
                ' test above would take as already up to date.
                oWeb.DownloadFile(qUrl & qDic, q_LclPth(qFol & qDic & ".tmp"))
            End Using
            File.Move(q_LclPth(qFol & qDic & ".tmp"), q_LclPth(qFol & qDic))
            nRet = 21
        Catch ex As Exception
            a_NetErr(ex, nRetErr, qRetErr)
            ' The partial .tmp file is removed so the next run starts from nothing.
            If File.Exists(q_LclPth(qFol & qDic & ".tmp")) Then File.Delete(q_LclPth(qFol & qDic & ".tmp"))
            nRet = -1
        End Try

ExitFunction:
        n_ZipAdrUpd = nRet
    End Function

    '通信エラーの番号・内容（FTP・HTTP の応答に説明があれば応答コードとその説明、ほかは Err.Number とメッセージ）
    Friend Sub a_NetErr(ex As Exception, ByRef nRetErr As Integer, ByRef qRetErr As String)
        ' These defaults are Err.Number, which the Catch block sets from the exception, and the
        ' exception message.
        nRetErr = Err.Number
        qRetErr = ex.Message
        If TypeOf ex Is WebException Then
            Dim oRes As WebResponse = CType(ex, WebException).Response
            ' When a WebException carries a server response with a status description, that
            ' protocol's status code and trimmed description replace the defaults. For example, an
            ' HTTP 404 gives nRetErr = 404.
            If TypeOf oRes Is FtpWebResponse AndAlso CType(oRes, FtpWebResponse).StatusDescription IsNot Nothing Then
                nRetErr = CType(oRes, FtpWebResponse).StatusCode
                qRetErr = CType(oRes, FtpWebResponse).StatusDescription.Trim
            ElseIf TypeOf oRes Is HttpWebResponse AndAlso CType(oRes, HttpWebResponse).StatusDescription IsNot Nothing Then
                nRetErr = CType(oRes, HttpWebResponse).StatusCode
                qRetErr = CType(oRes, HttpWebResponse).StatusDescription.Trim
            End If
        End If
    End Sub

    'ローカルのパス（\ 区切りを OS の区切りへ）
    Friend Function q_LclPth(qPth As String) As String
        ' On Windows the path is unchanged; elsewhere "upd\app.exe" becomes "upd/app.exe".
        q_LclPth = qPth.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

End Module
