' Exchanges data with the cloud servers: FTP for data files, group lock files, access logs, shared
' messages, backups and speed tests; an HTTP POST for account registration; and SMTP for
' notification mail. aSky_SetBas, aSky_SetApp and aSky_SetEch must run first, because every
' transfer reads its connection data from oBasT, oSapT or the o0SksA element chosen by
' o0App.nSvrNbr. All FTP traffic goes through bSky_Ftp, while bSky_Dwl and bSky_Upl add local file
' I/O and folder creation. Group locking keeps one .use file per group holding the PC name, MAC
' address and time, and treats FTP status 550 (no file) as "not in use". Failures return False
' plus an error number and text from a_NetErr, which the public Sub wrappers show in message
' boxes.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Text

''' <summary>
''' クラウド（エバー／スカイ）：弊社サーバーとの通信。FTP（データ・排他管理・ログ・共有伝言・
''' バックアップ）、HTTPS（アカウント・ライセンス登録）、SMTP（通知メール）。接続先は
''' AppConfig.Main が aSky_SetBas／aSky_SetApp／aSky_SetEch で渡す。
''' </summary>
Module CloudSync

    ''' <summary>
    ''' Holds the login dialog outcome. aSky_Sko sets only bEnt here and returns the typed values
    ''' through its ByRef parameters.
    ''' </summary>
    Public o0SkoT As SkoStr
    ''' <summary>
    ''' Per-server connection settings indexed by o0App.nSvrNbr. The array must be allocated before
    ''' aSky_SetEch fills it.
    ''' </summary>
    Public o0SksA As SksStr()

    '設定（aSky_SetBas／aSky_SetApp／aSky_SetEch で受け取ったまま保持）
    Private oBasT As BasStr
    ''' <summary>
    ''' Machine name, MAC address and version written into lock files, log lines, registration posts
    ''' and mail subjects, plus the SMTP settings used by bSky_MalSnd.
    ''' </summary>
    Private oSapT As SapStr

    '***************************************************************
    '　処理　：基本設定（ＦＴＰ基本パス・アカウント・ログ・テンプレート）
    '***************************************************************
    Public Sub aSky_SetBas(qBasUrl As String, qEvrAcoUrl As String, qEvrLog As String, qSkyAcoUrl As String, qSkyLog As String, qLogin As String, qPwd As String, qRotUrl As String, qEvrAco As String, qSkyAco As String, qHedFil As String, qTplFol As String)
        ' Values are stored as given, without checks. Folder URLs are later joined directly to
        ' file names, so they must already end with a separator.
        With oBasT
            .qBasUrl = qBasUrl
            .qFtpEvrAco = qEvrAcoUrl
            .qFtpEvrLog = qEvrLog
            .qFtpSkyAco = qSkyAcoUrl
            .qFtpSkyLog = qSkyLog
            .qLogin = qLogin
            .qPwd = qPwd
            .qRotUrl = qRotUrl
            .qEvrAco = qEvrAco
            .qSkyAco = qSkyAco
            .qHedFil = qHedFil
            .qTplFol = qTplFol
        End With
    End Sub

    '***************************************************************
    '　処理　：アプリ設定（製品・ＰＣ・メール送信）
    '***************************************************************
    Public Sub aSky_SetApp(b1 As Boolean, qHedFil As String, n3 As Integer, n4 As Integer, qAppNme As String, qAppVer As String, qDbPwd As String, qMachine As String, qMacAdr As String, mCntS As Long, qAdrFrom As String, qNmeFrom As String, qSmtp As String, qPort As String, qUsr As String, qPwd As String)
        With oSapT
            .b1 = b1
            .qHedFil = qHedFil
            .n3 = n3
            .n4 = n4
            .qAppNme = qAppNme
            .qAppVer = qAppVer
            .qDbPwd = qDbPwd
            .qMachine = qMachine
            .qMacAdr = qMacAdr
            .mCntS = mCntS
            .qAdrFrom = qAdrFrom
            .qNmeFrom = qNmeFrom
            .qSmtp = qSmtp
            .qPort = qPort
            .qUsr = qUsr
            .qPwd = qPwd
        End With
        '製品名・自PC名（排他クリア通知メールの本文で使用）
        FormUtil.o0App.qApp = qAppNme
        FormUtil.o0App.qMyPc = qMachine
    End Sub

    '***************************************************************
    '　処理　：各サーバー設定（o0SksA の全要素へ）
    '***************************************************************
    Public Sub aSky_SetEch(nKnd As Integer, qEvrDatUrl As String, qEvrBakUrl As String, qSkyDatUrl As String, qLogin As String, qPwd As String)
        Dim n As Integer
        ' Every element receives the same values. UBound throws if o0SksA has not been allocated.
        For n = 0 To UBound(o0SksA)
            With o0SksA(n)
                .nKnd = nKnd
                .qFtpEvrDat = qEvrDatUrl
                .qFtpEvrBak = qEvrBakUrl
                .qFtpSkyDat = qSkyDatUrl
                .qLogin = qLogin
                .qPwd = qPwd
            End With
        Next
    End Sub


    '***************************************************************
    '　処理　：クラウドバックアップ（エバー：データフォルダーのファイルを evr/bak へ）
    '***************************************************************
    Public Sub aSky_Skb()

        Dim nErr As Integer = 0
        Dim nGrp As Integer = 0
        Dim qErr As String = ""
        Dim qFar As String = ""
        Dim qFil As String = ""

        ' Stays False unless every existing file uploads, and it alone decides which message is
        ' shown below.
        b0CldBak = False
        Cursor.Current = Cursors.WaitCursor

        With o0SksA(o0App.nSvrNbr)
            qFar = qSky_Nbx(.qFtpEvrBak, o0App.qNbx)
            ' Groups from -2 up to GroupLimit are tried. Files missing locally are skipped
            ' silently, so a run with no files at all still reports success.
            For nGrp = -2 To o1Max.GroupLimit
                qFil = GetFileName("bas", nGrp)
                If File.Exists(q_LclPth(GetDataFolder() & qFil)) Then
                    ' The first failed upload jumps to ExitSub, leaving later groups unsent and
                    ' nErr/qErr set for the error message.
                    If Not bSky_Upl(qFar & qFil, GetDataFolder() & qFil, qFar, .qLogin, .qPwd, nErr, qErr) Then GoTo ExitSub
                End If
            Next
        End With

        b0CldBak = True

ExitSub:
        Cursor.Current = Cursors.Default
        q0Ttl = "■ クラウドバックアップ ■"
        If b0CldBak Then
            q0Msg = "クラウドバックアップを完了しました。" & vbCrLf & vbCrLf &
                    o0App.qCldBax & vbCrLf & vbCrLf & o0App.qCldBaq
            n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
        Else
            q0Msg = "クラウドバックアップで、エラーが発生しました。" & vbCrLf & vbCrLf &
                    "エラー内容(" & nErr.ToString & ")： " & qErr
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
        End If

    End Sub

    '***************************************************************
    '　処理　：スカイログイン情報入力（お客様番号・パスワード・メールアドレス）
    '***************************************************************
    Public Sub aSky_Sko(ByRef qNbx As String, ByRef qPwd As String, ByRef qMal As String)

        Dim n As Integer = 0
        Dim qLblA() As String = {"お客様番号／製品番号", "パスワード", "メールアドレス"}
        Dim qValA() As String = {qNbx, qPwd, qMal}
        Dim oTxtA(2) As TextBox

        Using oFrm As New Form, oBtnOk As New Button, oBtnCan As New Button
            With oFrm
                .Text = z1AppNme & "－「スカイログイン」"
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .MaximizeBox = False
                .MinimizeBox = False
                .ShowInTaskbar = False
                .StartPosition = FormStartPosition.CenterScreen
                .ClientSize = New Size(420, 170)
            End With
            ' Rows are 34 px apart: labels at y 20, 54 and 88, with each text box 4 px higher so
            ' the two line up.
            For n = 0 To 2
                oFrm.Controls.Add(New Label With {.Text = qLblA(n), .Location = New Point(16, 20 + n * 34), .AutoSize = True})
                oTxtA(n) = New TextBox With {.Text = qValA(n), .Location = New Point(170, 16 + n * 34), .Width = 230}
                oFrm.Controls.Add(oTxtA(n))
            Next
            oTxtA(1).UseSystemPasswordChar = True
            oBtnOk.Text = "ＯＫ" : oBtnOk.DialogResult = DialogResult.OK : oBtnOk.Location = New Point(214, 126)
            oBtnCan.Text = "キャンセル" : oBtnCan.DialogResult = DialogResult.Cancel : oBtnCan.Location = New Point(310, 126)
            oFrm.Controls.Add(oBtnOk) : oFrm.Controls.Add(oBtnCan)
            oFrm.AcceptButton = oBtnOk : oFrm.CancelButton = oBtnCan

            ' OK comes only from oBtnOk, which Enter also triggers as AcceptButton. Cancel or
            ' closing the window leaves the ByRef values untouched.
            o0SkoT.bEnt = (oFrm.ShowDialog() = DialogResult.OK)
            If o0SkoT.bEnt Then
                ' The number and mail address are trimmed, but the password is kept as typed, so
                ' leading or trailing spaces stay part of it.
                qNbx = oTxtA(0).Text.Trim
                qPwd = oTxtA(1).Text
                qMal = oTxtA(2).Text.Trim
            End If
        End Using

    End Sub

    '***************************************************************
    '　処理　：パスワード変更の登録（ライセンスサーバーへ）
    '***************************************************************
    Public Sub aSky_Skp()

        Dim bChk As Boolean = False
        Dim nErr As Integer = 0
        Dim qErr As String = ""
        Dim qPwdNew As String = ""

        q0Ttl = "■ パスワード変更 ■"
        qPwdNew = My.Forms.PasswordDialog.q_Pwd("新しいパスワードを入力してください。", q0Ttl, "", bChk)
        If qPwdNew = "" Then Exit Sub
        ' The confirmation must match exactly. An empty confirmation always fails, because qPwdNew
        ' is non-empty at this point.
        If My.Forms.PasswordDialog.q_Pwd("確認のため、新しいパスワードをもう一度入力してください。", q0Ttl, "", bChk) <> qPwdNew Then
            n0Dmy = MessageForm.n_MsgBox(3, "パスワードが一致しません。", q0Ttl, 30, True)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        ' The server is updated first. o0App.qPwd and the saved settings (aZza_RegSet) change only
        ' after it accepts, so a failure leaves both sides on the old password.
        If bSky_Reg(o0App.qNbx, qPwdNew, o0App.qUsrMal, nErr, qErr) Then
            Cursor.Current = Cursors.Default
            o0App.qPwd = qPwdNew
            aZza_RegSet()
            n0Dmy = MessageForm.n_MsgBox(1, "パスワードを変更しました。", q0Ttl, 10, True)
        Else
            Cursor.Current = Cursors.Default
            q0Msg = "パスワードの登録で、エラーが発生しました（パスワードは変更されていません）。" & vbCrLf & vbCrLf &
                    "エラー内容(" & nErr.ToString & ")： " & qErr
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
        End If

    End Sub

    '***************************************************************
    '　処理　：ライセンス登録（アカウントをライセンスサーバーへ。受け付けられれば True）
    '***************************************************************
    Public Function bSky_Reg(qNbx As String, qPwd As String, qMal As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        Dim oVal As New NameValueCollection

        nRetErr = 0 : qRetErr = ""
        oVal.Add("nbx", qNbx)
        oVal.Add("pwd", qPwd)
        oVal.Add("mal", qMal)
        oVal.Add("app", oSapT.qAppNme & " " & oSapT.qAppVer)
        oVal.Add("pc", oSapT.qMachine)
        oVal.Add("mac", oSapT.qMacAdr)
        Try
            Using oWeb As New WebClient
                ' The target is the edition's account URL (qSkyAco when nKndEdi is 2, otherwise
                ' qEvrAco) with the customer number appended. The fields are sent form-encoded.
                ' Any reply without an exception counts as accepted, and the reply body is not
                ' read.
                oWeb.UploadValues(If(o0App.nKndEdi = 2, oBasT.qSkyAco, oBasT.qEvrAco) & qNbx, "POST", oVal)
            End Using
            bRet = True
        Catch ex As Exception
            a_NetErr(ex, nRetErr, qRetErr)
        End Try

        bSky_Reg = bRet
    End Function

    '***************************************************************
    '　処理　：通信速度確認（計時した転送の結果を表示）
    '***************************************************************
    Public Sub aSky_Spd(qKnd As String)

        Dim jUpl As Double = 0
        Dim jDwl As Double = 0
        Dim nErr As Integer = 0
        Dim qErr As String = ""

        Cursor.Current = Cursors.WaitCursor
        q0Ttl = "■ 通信速度確認 ■"
        ' The two rates are filled in only when bSky_Spd succeeds.
        If bSky_Spd(qKnd, jUpl, jDwl, nErr, qErr) Then
            Cursor.Current = Cursors.Default
            q0Msg = "クラウドサーバーとの通信速度" & vbCrLf & vbCrLf &
                    "　アップロード：" & Format(jUpl, "###,###,##0") & " KB/秒" & vbCrLf &
                    "　ダウンロード：" & Format(jDwl, "###,###,##0") & " KB/秒"
            n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 60, True)
        Else
            Cursor.Current = Cursors.Default
            q0Msg = "通信速度確認で、エラーが発生しました。" & vbCrLf & vbCrLf &
                    "エラー内容(" & nErr.ToString & ")： " & qErr
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
        End If

    End Sub

    '計時転送（上り・下り KB/秒）
    Public Function bSky_Spd(qKnd As String, ByRef jRetUpl As Double, ByRef jRetDwl As Double, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        ' 524288 bytes, i.e. 512 KB of test data.
        Dim bDat(nSpdSiz - 1) As Byte
        ' The file name includes the kind and the machine name, so PCs testing at the same time
        ' use different files.
        Dim qUrl As String = oBasT.qBasUrl & "spd/" & qKnd & "_" & oSapT.qMachine & ".spd"
        Dim oTmr As New Stopwatch

        Call New Random().NextBytes(bDat)
        oTmr.Start()
        If Not bSky_Ftp(WebRequestMethods.Ftp.UploadFile, qUrl, oBasT.qLogin, oBasT.qPwd, bDat, nRetErr, qRetErr) Then GoTo ExitFunction
        ' Example: 512 KB sent in 2.0 s gives 256 KB/s. Math.Max keeps the divisor at least 0.001
        ' s, so a near-instant transfer cannot divide by zero.
        jRetUpl = nSpdSiz / 1024 / Math.Max(oTmr.Elapsed.TotalSeconds, 0.001)

        oTmr.Restart()
        ' Cleared so that the ByRef download replaces it with the server's bytes. The rate then
        ' uses the received length, not the size that was sent.
        bDat = Nothing
        If Not bSky_Ftp(WebRequestMethods.Ftp.DownloadFile, qUrl, oBasT.qLogin, oBasT.qPwd, bDat, nRetErr, qRetErr) Then GoTo ExitFunction
        jRetDwl = bDat.Length / 1024 / Math.Max(oTmr.Elapsed.TotalSeconds, 0.001)

        ' Success also needs the delete. A failed delete returns False even though both rates are
        ' already set.
        bRet = bSky_Ftp(WebRequestMethods.Ftp.DeleteFile, qUrl, oBasT.qLogin, oBasT.qPwd, Nothing, nRetErr, qRetErr)

ExitFunction:
        bSky_Spd = bRet
    End Function

    '***************************************************************
    '　処理　：アクセスログのアップロード（月ごとのログファイルへ１行追記）
    '***************************************************************
    Public Function bSky_AcsUpl2(qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim qUrl As String = ""
        Dim qLin As String = ""

        With o0App
            ' The log file is chosen by edition and named with "_" plus the six-digit year and
            ' month, so each month appends to its own file.
            qUrl = If(.nKndEdi = 2, oBasT.qFtpSkyLog, oBasT.qFtpEvrLog) & qFil & "_" & Format(Now, "yyyyMM") & ".log"
            ' Tab-separated fields: time, customer number, machine, MAC, version, pay/edition
            ' kinds and count. The trailing CRLF keeps appended lines apart.
            qLin = Format(Now, "yyyy/MM/dd HH:mm:ss") & vbTab & .qNbx & vbTab & oSapT.qMachine & vbTab & oSapT.qMacAdr & vbTab &
                   oSapT.qAppVer & vbTab & .nKndPay.ToString & "/" & .nKndEdi.ToString & vbTab & oSapT.mCntS.ToString & vbCrLf
        End With

        ' AppendFile adds the Shift_JIS bytes to the end of the remote file.
        bSky_AcsUpl2 = bSky_Ftp(WebRequestMethods.Ftp.AppendFile, qUrl, oBasT.qLogin, oBasT.qPwd, oSjis.GetBytes(qLin), nRetErr, qRetErr)
    End Function

    '***************************************************************
    '　処理　：旧データのダウンロード（基本アカウントで）
    '***************************************************************
    Public Function bSky_DwlFilBas(qReq As String, qFol As String, qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        'qReq：サーバーのフォルダー、qFol：ローカルのフォルダー、qFil：ファイル名
        bSky_DwlFilBas = bSky_Dwl(qReq & qFil, qFol & qFil, oBasT.qLogin, oBasT.qPwd, nRetErr, qRetErr)
    End Function

    '***************************************************************
    '　処理　：ファイルのダウンロード／アップロード（サーバー番号の接続で）
    '***************************************************************
    Public Function bSky_DwlFilEch(nSvrNbr As Integer, qDir As String, qFol As String, qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        ' The server index is passed explicitly instead of using o0App.nSvrNbr. The local path is
        ' qFol & qFil.
        bSky_DwlFilEch = bSky_Dwl(qDir & qFil, qFol & qFil, o0SksA(nSvrNbr).qLogin, o0SksA(nSvrNbr).qPwd, nRetErr, qRetErr)
    End Function

    Public Function bSky_UplFilEch(nSvrNbr As Integer, qDir As String, qFol As String, qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        ' qDir is also passed as the folder to create if the first upload reports 550.
        bSky_UplFilEch = bSky_Upl(qDir & qFil, qFol & qFil, qDir, o0SksA(nSvrNbr).qLogin, o0SksA(nSvrNbr).qPwd, nRetErr, qRetErr)
    End Function

    '***************************************************************
    '　処理　：グループファイルのダウンロード（読込まで）／アップロード
    '***************************************************************
    Public Function bSky_DwlGrp(qFar As String, qFol As String, ByRef qRetFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        With o0SksA(o0App.nSvrNbr)
            If bSky_Dwl(qFar & qRetFil, qFol & qRetFil, .qLogin, .qPwd, nRetErr, qRetErr) Then
                ' The group file is loaded by b_GrpLod only after the download has written it
                ' locally.
                bRet = b_GrpLod(qFol & qRetFil, False, nRetErr, qRetErr)
            End If
        End With
        bSky_DwlGrp = bRet
    End Function

    Public Function bSky_UplGrp(qFar As String, qFol As String, ByRef qRetFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        With o0SksA(o0App.nSvrNbr)
            ' qFar is created on the server if the upload reports 550.
            bSky_UplGrp = bSky_Upl(qFar & qRetFil, qFol & qRetFil, qFar, .qLogin, .qPwd, nRetErr, qRetErr)
        End With
    End Function

    '***************************************************************
    '　処理　：メール送信（登録メールアドレスへ、弊社へ写し。未登録なら弊社宛）
    '***************************************************************
    Public Function bSky_MalSnd(qMsg As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False

        nRetErr = 0 : qRetErr = ""
        Try
            With oSapT
                ' The client is built inside Try, so a non-numeric qPort (CInt throws) is reported
                ' through a_NetErr like any send failure.
                Using oMal As New MailMessage, oSmtp As New SmtpClient(.qSmtp, CInt(.qPort))
                    oMal.From = New MailAddress(.qAdrFrom, .qNmeFrom)
                    ' A registered user address receives the mail with the sender copied as Bcc.
                    ' Without one, the mail goes to the sender address alone.
                    If o0App.qUsrMal <> "" Then
                        oMal.To.Add(o0App.qUsrMal)
                        oMal.Bcc.Add(.qAdrFrom)
                    Else
                        oMal.To.Add(.qAdrFrom)
                    End If
                    oMal.Subject = .qAppNme & " 通知（" & .qMachine & "）"
                    oMal.SubjectEncoding = Encoding.UTF8
                    oMal.Body = qMsg
                    oMal.BodyEncoding = Encoding.UTF8
                    oSmtp.Credentials = New NetworkCredential(.qUsr, .qPwd)
                    ' The same 20-second nSkyTmo used for FTP also limits the SMTP send.
                    oSmtp.Timeout = nSkyTmo
                    oSmtp.Send(oMal)
                End Using
            End With
            bRet = True
        Catch ex As Exception
            a_NetErr(ex, nRetErr, qRetErr)
        End Try

        bSky_MalSnd = bRet
    End Function

    '***************************************************************
    '　処理　：共有伝言の取得（お客様番号のフォルダーの伝言ファイル。なければ空）
    '***************************************************************
    Public Function bSky_MesDtx(qFil As String, qNbx As String, ByRef qRetDtx As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        'qFil：伝言ファイル名、qNbx：お客様番号
        Dim bRet As Boolean = False
        Dim bDat As Byte() = Nothing

        qRetDtx = ""
        With o0SksA(o0App.nSvrNbr)
            If bSky_Ftp(WebRequestMethods.Ftp.DownloadFile, qSky_Dat(qNbx) & qFil, .qLogin, .qPwd, bDat, nRetErr, qRetErr) Then
                qRetDtx = oSjis.GetString(bDat)
                bRet = True
            ElseIf nRetErr = nFtpNon Then
                bRet = True
            End If
        End With

        bSky_MesDtx = bRet
    End Function

    '***************************************************************
    '　処理　：排他管理（グループの使用中の確認・開始・終了・全クリア）
    '　　　　　使用中ファイル：お客様番号のデータフォルダーの kob7xNNN.use（PC名・MAC・日時）
    '***************************************************************
    '1：使用可（未使用か自PC）、-1：他のPC（qRetUse）が使用中、-2：同名の別PC（qRetUse）が使用中、0：エラー
    Public Function nSky_UseCnf(qNbx As String, ByRef nGrp As Integer, ByRef qRetUse As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Integer

        Dim nRet As Integer = 0
        Dim qUse As String = ""

        qRetUse = ""
        If bSky_UseGet(qSky_Use(qNbx, nGrp), qUse, nRetErr, qRetErr) Then
            ' nSky_UseOth's 0 (free or own lock) becomes 1, while -1 and -2 pass through. A failed
            ' read leaves 0.
            nRet = nSky_UseOth(qUse, qRetUse)
            If nRet = 0 Then nRet = 1
        End If

        nSky_UseCnf = nRet
    End Function

    'nKnd 1：使用開始（nGrp と nRetGrp の 1 以上を自PCの使用中に。他のPCの使用中なら False、nRetErr -1/-2）
    'nKnd 2：使用終了（nGrp 以外の 自PCの使用中をすべて解除。nGrp 0 なら全部）
    Public Function bSky_UseSttEnd(nKnd As Integer, qNbx As String, nGrp As Integer, ByRef nRetGrp As Integer, ByRef qRetUse As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        Dim nOth As Integer = 0
        Dim qLst As String = ""
        Dim qUse As String = ""
        Dim qFar As String = qSky_Dat(qNbx)

        nRetErr = 0 : qRetErr = ""
        With o0SksA(o0App.nSvrNbr)
            Select Case nKnd
                Case 1
                    ' nGrp is checked first, then nRetGrp, and values of 0 or below are skipped:
                    ' {3, 0} locks only group 3. If the second group is held elsewhere, the lock
                    ' already written for the first remains.
                    For Each n As Integer In {nGrp, nRetGrp}
                        If n > 0 Then
                            If Not bSky_UseGet(qSky_Use(qNbx, n), qUse, nRetErr, qRetErr) Then GoTo ExitFunction
                            nOth = nSky_UseOth(qUse, qRetUse)
                            If nOth <> 0 Then
                                ' Returns -1 or -2 so callers can tell another PC apart from a
                                ' same-named PC with a different MAC.
                                nRetErr = nOth
                                qRetErr = "グループ（" & n.ToString & "）は、他のPC（" & qRetUse & "）で使用されています。"
                                GoTo ExitFunction
                            End If
                            ' Lock content is machine TAB MAC TAB time, the layout nSky_UseOth
                            ' splits.
                            qUse = oSapT.qMachine & vbTab & oSapT.qMacAdr & vbTab & Format(Now, "yyyy/MM/dd HH:mm:ss")
                            ' The local path is empty because the bytes are supplied. The customer
                            ' folder is created if the upload reports 550.
                            If Not bSky_Upl(qSky_Use(qNbx, n), "", qFar, .qLogin, .qPwd, nRetErr, qRetErr, oSjis.GetBytes(qUse)) Then GoTo ExitFunction
                        End If
                    Next
                Case 2
                    If Not bSky_UseLst(qNbx, qLst, nRetErr, qRetErr) Then GoTo ExitFunction
                    For Each qNme As String In qLst.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                        ' Compares full URLs, so only nGrp's own lock file is kept; every other
                        ' listed lock is examined.
                        If qFar & qNme <> qSky_Use(qNbx, nGrp) Then
                            If Not bSky_UseGet(qFar & qNme, qUse, nRetErr, qRetErr) Then GoTo ExitFunction
                            ' Only files whose content names this PC and MAC are deleted. Empty or
                            ' vanished files and other PCs' locks stay.
                            If qUse <> "" AndAlso nSky_UseOth(qUse, "") = 0 Then
                                If Not bSky_Ftp(WebRequestMethods.Ftp.DeleteFile, qFar & qNme, .qLogin, .qPwd, Nothing, nRetErr, qRetErr) Then GoTo ExitFunction
                            End If
                        End If
                    Next
            End Select
        End With
        bRet = True

ExitFunction:
        bSky_UseSttEnd = bRet
    End Function

    'お客様番号の使用中をすべて解除（どのPCのものも）
    Public Function bSky_UseCls(qNbx As String, qGrp As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        Dim qLst As String = ""

        If Not bSky_UseLst(qNbx, qLst, nRetErr, qRetErr) Then GoTo ExitFunction
        With o0SksA(o0App.nSvrNbr)
            ' Every listed .use file is deleted whatever its content. The first failed delete
            ' stops the loop and leaves the rest.
            For Each qNme As String In qLst.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                If Not bSky_Ftp(WebRequestMethods.Ftp.DeleteFile, qSky_Dat(qNbx) & qNme, .qLogin, .qPwd, Nothing, nRetErr, qRetErr) Then GoTo ExitFunction
            Next
        End With
        bRet = True

ExitFunction:
        bSky_UseCls = bRet
    End Function

    '***************************************************************
    '　処理　：スカイ：データファイルのアップロード（その後 自PCの使用中を解除）
    '　　　　　　　　　ダウンロード（nKnd が 1 以上なら、そのグループを使用開始してから）
    '***************************************************************
    Public Function bSky_UseUpl(qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        With o0SksA(o0App.nSvrNbr)
            Dim qFar As String = qSky_Nbx(.qFtpSkyDat, o0App.qNbx)
            ' Own locks are released only after the data file has uploaded.
            If bSky_Upl(qFar & qFil, GetDataFolder() & qFil, qFar, .qLogin, .qPwd, nRetErr, qRetErr) Then
                bRet = bSky_UseSttEnd(2, o0App.qNbx, 0, 0, "", nRetErr, qRetErr)
            End If
        End With
        bSky_UseUpl = bRet
    End Function

    Public Function bSky_UseDwl(qFil As String, nKnd As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        With o0SksA(o0App.nSvrNbr)
            Dim qFar As String = qSky_Nbx(.qFtpSkyDat, o0App.qNbx)
            ' With nKnd of 0 or below, nothing is locked but the call still succeeds, so the
            ' download goes ahead.
            If bSky_UseSttEnd(1, o0App.qNbx, nKnd, 0, "", nRetErr, qRetErr) Then
                bRet = bSky_Dwl(qFar & qFil, GetDataFolder() & qFil, .qLogin, .qPwd, nRetErr, qRetErr)
            End If
        End With
        bSky_UseDwl = bRet
    End Function

    '***************************************************************
    '　処理　：旧スカイのアカウントファイル取得（nbx= ／ pwd= ／ mal= の行）
    '***************************************************************
    Public Function bSky_GetSku1(qUrl As String, q2 As String, q3 As String, ByRef qRetNbx As String, ByRef n5 As Integer, ByRef q6 As String, ByRef n7 As Integer, ByRef q8 As String, b9 As Boolean, ByRef qRetMal As String, ByRef qRetPwd As String, ByRef n12 As Integer, ByRef q13 As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        Dim qTxt As String = ""

        qRetNbx = "" : qRetMal = "" : qRetPwd = ""
        If b_WebHttpGet(1, qUrl, qTxt, nRetErr, qRetErr) Then
            For Each qLin As String In qTxt.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                ' The key is the text before the first "=". Keys are three letters, so Mid(qLin,
                ' 5) takes everything after "nbx=" etc. Unknown keys are ignored, and a repeated
                ' key keeps its last value.
                Select Case Split(qLin, "=", 2)(0)
                    Case "nbx" : qRetNbx = Mid(qLin, 5)
                    Case "pwd" : qRetPwd = Mid(qLin, 5)
                    Case "mal" : qRetMal = Mid(qLin, 5)
                End Select
            Next
            bRet = True
        End If

        bSky_GetSku1 = bRet
    End Function

    '===============================================================
    '　内部処理
    '===============================================================
    Private Const nSkyTmo As Integer = 20000     'タイムアウト（ミリ秒）
    Private Const nSpdSiz As Integer = 524288    '速度確認の転送量（バイト）
    Private Const nFtpNon As Integer = 550       'ＦＴＰ：ファイルなし
    ''' <summary>
    ''' Shift_JIS is used for all text exchanged by FTP: log lines, lock files, shared messages and
    ''' directory listings.
    ''' </summary>
    Private ReadOnly oSjis As Encoding = Encoding.GetEncoding("shift_jis")

    'ルート＋お客様番号のフォルダー
    Private Function qSky_Nbx(qRot As String, qNbx As String) As String
        ' "" leaves the root unchanged, and "123" gives root & "123/".
        qSky_Nbx = qRot & If(qNbx = "", "", qNbx & "/")
    End Function

    'お客様番号のデータフォルダー（エディション別）
    Private Function qSky_Dat(qNbx As String) As String
        With o0SksA(o0App.nSvrNbr)
            ' Edition 2 uses the Sky data folder; any other edition uses the Evr data folder.
            qSky_Dat = qSky_Nbx(If(o0App.nKndEdi = 2, .qFtpSkyDat, .qFtpEvrDat), qNbx)
        End With
    End Function

    'グループの使用中ファイル
    Private Function qSky_Use(qNbx As String, nGrp As Integer) As String
        ' Group 7 gives the data folder & qHedFil & "007.use".
        qSky_Use = qSky_Dat(qNbx) & oSapT.qHedFil & Format(nGrp, "000") & ".use"
    End Function

    '使用中ファイルの内容（なければ空）
    Private Function bSky_UseGet(qUrl As String, ByRef qRetUse As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bDat As Byte() = Nothing
        qRetUse = ""
        With o0SksA(o0App.nSvrNbr)
            If bSky_Ftp(WebRequestMethods.Ftp.DownloadFile, qUrl, .qLogin, .qPwd, bDat, nRetErr, qRetErr) Then
                qRetUse = oSjis.GetString(bDat)
            ElseIf nRetErr <> nFtpNon Then
                Return False
            End If
        End With
        ' Cleared so callers do not see the 550 left by a missing file.
        nRetErr = 0 : qRetErr = ""
        Return True
    End Function

    '使用中ファイル名の一覧（改行区切り。フォルダーがなければ空）
    Private Function bSky_UseLst(qNbx As String, ByRef qRetLst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bDat As Byte() = Nothing
        qRetLst = ""
        With o0SksA(o0App.nSvrNbr)
            If bSky_Ftp(WebRequestMethods.Ftp.ListDirectory, qSky_Dat(qNbx), .qLogin, .qPwd, bDat, nRetErr, qRetErr) Then
                For Each qNme As String In oSjis.GetString(bDat).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    ' LastIndexOf gives -1 when there is no "/", so +1 keeps the whole name.
                    ' Path-prefixed entries are cut down to the file name.
                    qNme = qNme.Substring(qNme.LastIndexOf("/"c) + 1)
                    If qNme.EndsWith(".use") Then qRetLst &= qNme & vbCrLf
                Next
            ElseIf nRetErr <> nFtpNon Then
                Return False
            End If
        End With
        nRetErr = 0 : qRetErr = ""
        Return True
    End Function

    '他のPCの使用中か（0：未使用か自PC、-1：他のPC、-2：同名の別PC。qRetUse にそのPC名）
    Private Function nSky_UseOth(qUse As String, ByRef qRetUse As String) As Integer
        ' Two extra tabs guarantee at least three parts, so "PC1" splits to {"PC1", "", ""} and
        ' qA(1) always exists.
        Dim qA() As String = Split(qUse & vbTab & vbTab, vbTab)
        nSky_UseOth = 0
        ' Empty content means free, and qRetUse is left as it was.
        If qUse = "" Then Exit Function
        qRetUse = qA(0)
        ' A different name gives -1. The same name with a different MAC gives -2. Both matching
        ' gives 0.
        If qA(0) <> oSapT.qMachine Then
            nSky_UseOth = -1
        ElseIf qA(1) <> oSapT.qMacAdr Then
            nSky_UseOth = -2
        End If
    End Function

    'ダウンロード（ファイルへ）
    Private Function bSky_Dwl(qUrl As String, qPthFil As String, qLogin As String, qPwd As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bDat As Byte() = Nothing
        bSky_Dwl = False
        If bSky_Ftp(WebRequestMethods.Ftp.DownloadFile, qUrl, qLogin, qPwd, bDat, nRetErr, qRetErr) Then
            Try
                ' The file is written only after the whole download is in memory, replacing any
                ' existing file.
                File.WriteAllBytes(q_LclPth(qPthFil), bDat)
                bSky_Dwl = True
            Catch ex As Exception
                a_NetErr(ex, nRetErr, qRetErr)
            End Try
        End If
    End Function

    'アップロード（ファイルか bDat を。相手フォルダー qFar がなければ作って再試行）
    Private Function bSky_Upl(qUrl As String, qPthFil As String, qFar As String, qLogin As String, qPwd As String, ByRef nRetErr As Integer, ByRef qRetErr As String, Optional bDat As Byte() = Nothing) As Boolean
        bSky_Upl = False
        Try
            ' The local file is read only when no bytes are supplied. A read failure is reported
            ' through a_NetErr without any network call.
            If bDat Is Nothing Then bDat = File.ReadAllBytes(q_LclPth(qPthFil))
        Catch ex As Exception
            a_NetErr(ex, nRetErr, qRetErr)
            Exit Function
        End Try
        If bSky_Ftp(WebRequestMethods.Ftp.UploadFile, qUrl, qLogin, qPwd, bDat, nRetErr, qRetErr) Then Return True
        ' A retry happens only for 550 and only when a folder to create is given.
        If nRetErr <> nFtpNon OrElse qFar = "" Then Exit Function
        ' Literals receive MakeDirectory's error, so it is discarded. On failure the caller still
        ' sees the 550 from the first attempt.
        If Not bSky_Ftp(WebRequestMethods.Ftp.MakeDirectory, qFar, qLogin, qPwd, Nothing, 0, "") Then Exit Function
        bSky_Upl = bSky_Ftp(WebRequestMethods.Ftp.UploadFile, qUrl, qLogin, qPwd, bDat, nRetErr, qRetErr)
    End Function

    'ＦＴＰ要求（送信：bDat を、受信：bDat へ）
    Private Function bSky_Ftp(qMth As String, qUrl As String, qLogin As String, qPwd As String, ByRef bDat As Byte(), ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        Dim bRet As Boolean = False
        Dim oReq As FtpWebRequest

        nRetErr = 0 : qRetErr = ""
        Try
            oReq = CType(WebRequest.Create(qUrl), FtpWebRequest)
            With oReq
                .Method = qMth
                .Credentials = New NetworkCredential(qLogin, qPwd)
                .UseBinary = True
                ' Passive mode with KeepAlive off makes each request open and close its own
                ' connection.
                .UsePassive = True
                .KeepAlive = False
                .Timeout = nSkyTmo
                .ReadWriteTimeout = nSkyTmo
            End With
            Select Case qMth
                Case WebRequestMethods.Ftp.UploadFile, WebRequestMethods.Ftp.AppendFile
                    Using oStm As Stream = oReq.GetRequestStream()
                        ' Upload and append need bDat set. Nothing throws here and is reported as
                        ' a failure.
                        oStm.Write(bDat, 0, bDat.Length)
                    End Using
                    oReq.GetResponse().Close()
                Case WebRequestMethods.Ftp.DownloadFile, WebRequestMethods.Ftp.ListDirectory
                    ' The whole response is buffered in memory before being handed back through
                    ' bDat.
                    Using oRes As WebResponse = oReq.GetResponse(), oStm As Stream = oRes.GetResponseStream(), oMem As New MemoryStream
                        oStm.CopyTo(oMem)
                        bDat = oMem.ToArray()
                    End Using
                Case Else
                    ' Delete and MakeDirectory need only the response, which is closed to complete
                    ' the command.
                    oReq.GetResponse().Close()
            End Select
            bRet = True
        Catch ex As Exception
            a_NetErr(ex, nRetErr, qRetErr)
        End Try

        bSky_Ftp = bRet
    End Function

    ''' <summary>
    ''' Connection data for one server: data, backup and Sky data folder URLs plus login.
    ''' </summary>
    Public Structure SksStr
        Dim nKnd As Integer
        Dim qFtpEvrBak As String
        Dim qFtpEvrDat As String
        Dim qFtpSkyDat As String
        Dim qLogin As String
        Dim qPwd As String
    End Structure

    Private Structure BasStr
        Dim qBasUrl As String
        Dim qEvrAco As String
        Dim qFtpEvrAco As String
        Dim qFtpEvrLog As String
        Dim qFtpSkyAco As String
        Dim qFtpSkyLog As String
        Dim qHedFil As String
        Dim qLogin As String
        Dim qPwd As String
        Dim qRotUrl As String
        Dim qSkyAco As String
        Dim qTplFol As String
    End Structure

    Private Structure SapStr
        Dim b1 As Boolean
        Dim mCntS As Long
        Dim n3 As Integer
        Dim n4 As Integer
        Dim qAdrFrom As String
        Dim qAppNme As String
        Dim qAppVer As String
        Dim qDbPwd As String
        Dim qHedFil As String
        Dim qMacAdr As String
        Dim qMachine As String
        Dim qNmeFrom As String
        Dim qPort As String
        Dim qPwd As String
        Dim qSmtp As String
        Dim qUsr As String
    End Structure

    ''' <summary>
    ''' Login dialog outcome. Only bEnt is set by aSky_Sko.
    ''' </summary>
    Public Structure SkoStr
        Dim bEnt As Boolean
        Dim qMal As String
        Dim qNbx As String
        Dim qPwd As String
    End Structure

End Module
