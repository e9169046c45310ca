Partial Module FormUtil

    Public b0CldBak As Boolean
    Public b0Dmy As Boolean
    Public b0DmyA As Boolean()
    Public b0Evt As Boolean
    Public b0Passive As Boolean
    ''' <summary>
    ''' n0Dmy takes return values that callers do not need, such as message box results.
    ''' </summary>
    Public n0Dmy As Integer
    Public n0DmyA As Integer()
    Public o0App As AppStr
    Public o0GrpA As GrpStr()
    Public o0Upx2 As UpxStr
    Public q0Dmy As String
    Public q0DmyA As String()
    ''' <summary>
    ''' q0Msg and q0Ttl are module-wide buffers that each caller fills just before
    ''' MessageForm.n_MsgBox. The next message overwrites them.
    ''' </summary>
    Public q0Msg As String
    Public q0Ttl As String

    Public Sub a_ClpAryCol(qClp As String, ByRef nRetColS As Integer, ByRef qRetA As String())
        '列（タブ）区切り → qRetA(1..nRetColS)、qRetA(0) は未使用
        a_ClpAry(qClp, vbTab, nRetColS, qRetA)
    End Sub

    ''' <summary>
    ''' For example, "a" &amp; vbCrLf &amp; "b" &amp; vbCrLf gives nRetRowS = 3 and qRetA = {"",
    ''' "a", "b", ""}.
    ''' </summary>
    Public Sub a_ClpAryRow(qClp As String, ByRef nRetRowS As Integer, ByRef qRetA As String())
        '行（改行）区切り → qRetA(1..nRetRowS)、qRetA(0) は未使用
        '末尾が改行なら最後の行は "" として数える（呼出側で除く）
        a_ClpAry(qClp, vbCrLf, nRetRowS, qRetA)
    End Sub

    Public Sub a_DiaSet(oFrm As Form, nWid As Integer, nHgt As Integer, oOk As Button, qOk As String, oCan As Button, qCan As String, bAcc As Boolean)
        'ダイアログの共通設定：右下のボタン行（oOk・oCan、100×30）、ClientSize と a_DiaFrm
        'oCan は右端のキャンセル・閉じる（oOk が Nothing なら ＯＫ 扱いの 1つだけ）、bAcc: Enter で確定（oOk、1つだけなら oCan）
        If oOk IsNot Nothing Then
            oOk.Text = qOk
            ' Buttons sit 14 px above the bottom edge with a 6 px gap between them. With nWid =
            ' 400 and nHgt = 200, oOk starts at x 178 and oCan at x 284, leaving a 16 px right
            ' margin.
            oOk.SetBounds(nWid - 222, nHgt - 44, 100, 30)
            oFrm.Controls.Add(oOk)
        End If
        oCan.Text = qCan
        oCan.SetBounds(nWid - 116, nHgt - 44, 100, 30)
        ' With a single button, closing through oCan reports OK. With two buttons it reports
        ' Cancel, and oOk's DialogResult is left as the caller set it.
        oCan.DialogResult = If(oOk Is Nothing, DialogResult.OK, DialogResult.Cancel)
        oFrm.Controls.Add(oCan)
        ' If(oOk, oCan) picks oOk when it exists, so Enter never lands on the cancel button while
        ' an OK button is present.
        If bAcc Then oFrm.AcceptButton = If(oOk, oCan)
        ' Esc always goes to oCan, whether or not bAcc is set.
        oFrm.CancelButton = oCan
        oFrm.ClientSize = New Size(nWid, nHgt)
        a_DiaFrm(oFrm)
    End Sub

    Public Sub a_DiaFrm(oFrm As Form)
        'ダイアログの共通のフォント・固定枠・画面中央・Name（クラス名）
        oFrm.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        oFrm.FormBorderStyle = FormBorderStyle.FixedDialog
        oFrm.MaximizeBox = False
        oFrm.MinimizeBox = False
        oFrm.ShowInTaskbar = False
        oFrm.StartPosition = FormStartPosition.CenterScreen
        ' Name becomes the runtime class name of the form, for example a subclass name rather than
        ' "Form".
        oFrm.Name = oFrm.GetType().Name
    End Sub

    Public Sub a_FrmCtr(oFrm As Form, bPar As Boolean)
        'フォーム・センタリング（bPar: 親フォームの中央、それ以外は画面の中央）
        Dim oRct As Rectangle
        ' The owner's bounds are used only when bPar is set and an owner exists. Otherwise the
        ' form centres on the primary screen's working area, which excludes the taskbar.
        If bPar AndAlso oFrm.Owner IsNot Nothing Then
            oRct = oFrm.Owner.Bounds
        Else
            oRct = Screen.PrimaryScreen.WorkingArea
        End If
        ' Manual is required; otherwise the StartPosition rule would move the form again when it
        ' is shown.
        oFrm.StartPosition = FormStartPosition.Manual
        ' Uses integer division. An owner at (100,100) sized 800×600 with a 400×300 form gives
        ' (300,250).
        oFrm.Location = New Point(oRct.Left + (oRct.Width - oFrm.Width) \ 2, oRct.Top + (oRct.Height - oFrm.Height) \ 2)
    End Sub

    Public Sub a_FrmHid(oFrm As Form, bHid As Boolean)
        'フォーム・ムーブ（表示前に画面外へ一旦退避、戻しは a_FrmCtr）
        oFrm.StartPosition = FormStartPosition.Manual
        If bHid Then
            ' -32000 puts the form outside any screen while it is prepared. Calling again with
            ' False re-centres it on the primary screen, not on its owner.
            oFrm.Location = New Point(-32000, -32000)
        Else
            a_FrmCtr(oFrm, False)
        End If
    End Sub

    Public Sub a_Sleep(nSec As Integer)
        '秒単位の待ち
        If nSec > 0 Then Threading.Thread.Sleep(nSec * 1000)
    End Sub

    Public Sub a_Srt(nKnd As Integer, ByRef qAry As String())
        '昇順ソート（nKnd 2: 1 始まりの配列で (0) は動かさない、それ以外: 全要素）
        If qAry Is Nothing Then Exit Sub
        Dim nStt As Integer = If(nKnd = 2, 1, 0)
        ' Fewer than two sortable elements leaves the array untouched. With nKnd 2, element (0) is
        ' never moved.
        If qAry.Length - nStt < 2 Then Exit Sub
        ' Order is by character code after case folding, not by culture, so "a" and "A" rank equal
        ' and kana follow code-point order.
        Array.Sort(qAry, nStt, qAry.Length - nStt, StringComparer.OrdinalIgnoreCase)
    End Sub

    Public Sub a_TolTip(oCtl As Control, qTip As String, nDly As Integer, nPop As Integer)
        'マウスを合わせたときのポップアップ（nDly/nPop はミリ秒）
        Dim oTip As New ToolTip()
        ' Both delays are in milliseconds. Each call creates a new ToolTip for the control.
        oTip.InitialDelay = nDly
        oTip.AutoPopDelay = nPop
        oTip.SetToolTip(oCtl, qTip)
    End Sub

    Public Function bSrt_PrtChgWMI() As Boolean
        '印刷するプリンターを選び、既定のプリンターに切り替える（取消・失敗は False）
        If Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
            q0Msg = "プリンターが見つかりません。" : q0Ttl = "■ プリンター切替 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
            Return False
        End If
        Using oDia As New PrintDialog()
            ' A fresh PrinterSettings starts the dialog on the current default printer.
            oDia.PrinterSettings = New Printing.PrinterSettings()
            oDia.UseEXDialog = True
            ' Cancelling the dialog returns False and leaves the default printer as it was.
            If oDia.ShowDialog() <> DialogResult.OK Then Return False
            Return bSrt_PrtSetWMI(oDia.PrinterSettings.PrinterName)
        End Using
    End Function

    Public Function bSrt_PrtSetWMI(qPrt As String) As Boolean
        '既定のプリンターを qPrt にする（Windows: printui、それ以外: CUPS の lpoptions -d）
        If String.IsNullOrEmpty(qPrt) Then Return False
        Try
            Dim oSet As New Printing.PrinterSettings()
            oSet.PrinterName = qPrt
            ' A name the system does not know returns False without running any command.
            If Not oSet.IsValid Then Return False
            ' If the printer is already the default, no process is started.
            If oSet.IsDefaultPrinter Then Return True
            Dim oInf As ProcessStartInfo
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' PrintUIEntry /y sets printer /n as the default. The quotes keep names with
                ' spaces as one argument.
                oInf = New ProcessStartInfo("rundll32.exe", "printui.dll,PrintUIEntry /y /n """ & qPrt & """")
            Else
                oInf = New ProcessStartInfo("lpoptions", "-d """ & qPrt & """")
            End If
            ' UseShellExecute must be False for CreateNoWindow to take effect.
            oInf.UseShellExecute = False
            oInf.CreateNoWindow = True
            Using oPrc As Process = Process.Start(oInf)
                oPrc.WaitForExit()
                ' Exit code 0 counts as success, and any other code as failure.
                Return oPrc.ExitCode = 0
            End Using
        Catch ex As Exception
            ' Any exception, including a command that cannot be started, gives False.
            Return False
        End Try
    End Function

    Public Function bSrt_WinVer(jVerL As Decimal, jVerH As Decimal, nBldL As Integer, nBldH As Integer, qAppNme As String, qOsx As String, bMsg As Boolean, qUrl As String) As Boolean
        'Windows のバージョン（主.副）とビルドが 稼働範囲内か
        'Windows が保持する値（HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion）を読む
        Dim jVer As Decimal = 0D, nBld As Integer = 0
        Try
            Using oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion")
                ' Without CurrentMajorVersionNumber, jVer stays 0 and the fallback below is used.
                If oKey IsNot Nothing AndAlso oKey.GetValue("CurrentMajorVersionNumber") IsNot Nothing Then
                    ' Major plus minor/10 gives the compared value. Major 6 with minor 3 gives
                    ' 6.3, and 10 with 0 gives 10.0. The registry build number is text, which
                    ' n_Cchg turns into an integer.
                    jVer = n_Cchg(oKey.GetValue("CurrentMajorVersionNumber")) + n_Cchg(oKey.GetValue("CurrentMinorVersionNumber")) / 10D
                    nBld = n_Cchg(oKey.GetValue("CurrentBuildNumber"))
                End If
            End Using
        Catch ex As Exception
        End Try
        ' The fallback is used only on Win32NT. On other platforms jVer stays 0 and fails unless
        ' jVerL is 0 or less.
        If jVer = 0D AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
            With Environment.OSVersion.Version
                jVer = .Major + .Minor / 10D
                nBld = .Build
            End With
        End If

        ' All four bounds are inclusive, and version and build must both be in range.
        If jVer >= jVerL AndAlso jVer <= jVerH AndAlso nBld >= nBldL AndAlso nBld <= nBldH Then Return True

        If bMsg Then
            q0Msg = qAppNme & " は、このパソコンの Windows では稼働できません。" & vbCrLf & vbCrLf &
                    "稼働対象 ： " & qOsx & vbCrLf & vbCrLf &
                    "ご不明な点は、次のページからお問い合わせください。" & vbCrLf & qUrl
            q0Ttl = "■ Windows バージョン ■"
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
        End If
        Return False
    End Function

    Public Function b_AppOne(qKnd As String, qAppId As String, qAppNme As String, bMsg As Boolean) As Boolean
        '多重起動の防止。"stt": 稼働中の印を取る（他が稼働中なら False）、"end": 自分の印を返す
        '印は一時フォルダーの qAppId.one に書いたプロセス番号と開始時刻
        Dim qFil As String = IO.Path.Combine(IO.Path.GetTempPath(), qAppId & ".one")
        Dim qMe As String = q_PrcSig(Process.GetCurrentProcess())
        Try
            Select Case qKnd
                Case "stt"
                    If IO.File.Exists(qFil) Then
                        Dim qOth As String = IO.File.ReadAllText(qFil).Trim()
                        ' A file holding this process's own signature, or one from a process that
                        ' is no longer alive, is stale. It is deleted and taken over.
                        If qOth <> qMe AndAlso b_PrcAlv(qOth) Then
                            If bMsg Then
                                q0Msg = qAppNme & " は、既に起動しています。" : q0Ttl = "■ 多重起動 ■"
                                n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                            End If
                            Return False
                        End If
                        IO.File.Delete(qFil)
                    End If
                    '同時の起動は CreateNew で一つだけが取れる
                    Using oSw As New IO.StreamWriter(New IO.FileStream(qFil, IO.FileMode.CreateNew))
                        oSw.Write(qMe)
                    End Using
                    Return True
                Case "end"
                    ' The file is deleted only if it holds this process's signature, so a rejected
                    ' second copy cannot remove the running copy's lock.
                    If IO.File.Exists(qFil) AndAlso IO.File.ReadAllText(qFil).Trim() = qMe Then IO.File.Delete(qFil)
                    Return True
            End Select
        Catch ex As Exception
        End Try
        ' An unknown qKnd, or any exception, gives False.
        Return False
    End Function

    Private Function q_PrcSig(oPrc As Process) As String
        'プロセス番号と開始時刻（番号の再使用と区別する）
        Return oPrc.Id.ToString() & ":" & oPrc.StartTime.Ticks.ToString()
    End Function

    Private Function b_PrcAlv(qSig As String) As Boolean
        'その番号のプロセスが 同じ開始時刻（読み方で僅かにずれるので 1 秒以内）で稼働中か
        Try
            Dim aSig As String() = qSig.Split(":"c)
            ' GetProcessById throws when no such process exists, and a signature without ':' fails
            ' on aSig(1). Both end in Catch as False.
            Dim oPrc As Process = Process.GetProcessById(n_Cchg(aSig(0)))
            ' The tolerance is TimeSpan.TicksPerSecond, 10,000,000 ticks of 100 ns each.
            Return Not oPrc.HasExited AndAlso Math.Abs(oPrc.StartTime.Ticks - m_Cchg(aSig(1))) < TimeSpan.TicksPerSecond
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function b_Cchg(oVal As Object) As Boolean
        '真偽へ（"True"/"False"、数値は 0 以外が True、Nothing/DBNull/""/その他は False）
        If oVal Is Nothing OrElse IsDBNull(oVal) Then Return False
        If TypeOf oVal Is Boolean Then Return CBool(oVal)
        Dim qVal As String = CStr(oVal).Trim()
        Dim bVal As Boolean
        ' Boolean.TryParse ignores case, so "TRUE" and "false" are accepted.
        If Boolean.TryParse(qVal, bVal) Then Return bVal
        ' Numeric text is judged by value: "0.0" gives False, "-1" gives True, and "abc" falls
        ' through to False.
        If IsNumeric(qVal) Then Return d_Cchg(qVal) <> 0
        Return False
    End Function

    Public Function b_Dev() As Boolean
        '開発環境での稼働（デバッガーの下）
        Return Debugger.IsAttached
    End Function

    Public Function b_HddSsd(qAppNme As String) As Boolean
        'プログラムのあるドライブが ローカルのディスク（HDD/SSD）か
        '（ネットワーク・取り外しのできるドライブ・CD/DVD からは稼働させない）
        Dim oDrv As IO.DriveInfo = Nothing
        Try
            Dim qPth As String = AppDomain.CurrentDomain.BaseDirectory
            For Each oOne As IO.DriveInfo In IO.DriveInfo.GetDrives()
                ' The longest matching root wins, so a volume mounted in a folder beats the drive
                ' that contains it.
                If qPth.StartsWith(oOne.Name, StringComparison.OrdinalIgnoreCase) AndAlso
                   (oDrv Is Nothing OrElse oOne.Name.Length > oDrv.Name.Length) Then oDrv = oOne
            Next
        Catch ex As Exception
        End Try
        ' When no drive matches, or enumeration failed, the check passes. Fixed, RAM and unknown
        ' drive types also pass.
        If oDrv Is Nothing Then Return True
        Select Case oDrv.DriveType
            Case IO.DriveType.Network, IO.DriveType.Removable, IO.DriveType.CDRom
                ' The rejection message is always shown; this function has no switch to silence
                ' it.
                q0Msg = qAppNme & " は、ネットワークや取り外しのできるドライブからは稼働できません。" & vbCrLf & vbCrLf &
                        "パソコンのハードディスク（HDD/SSD）にインストールしてください。"
                q0Ttl = "■ 稼働ドライブ ■"
                n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                Return False
        End Select
        Return True
    End Function

    'b_Reg/b_RegDel のキー（SaveSetting/GetSetting と同じ場所）
    Private Const z0RegBas As String = "Software\VB and VBA Program Settings\"

    Public Function b_Reg(nKnd As Integer, qApp As String, qSec As String, qKey As String, ByRef qVal As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        'レジストリ  nKnd 1: 読込（値が無ければ qVal = ""）、2: 書込
        b_Reg = False
        Try
            Select Case nKnd
                Case 1
                    qVal = ""
                    ' OpenSubKey returns Nothing for a missing key, so qVal stays "" and the call
                    ' still succeeds.
                    Using oKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(z0RegBas & qApp & "\" & qSec)
                        ' A missing value gives the "" default. A non-string value is converted
                        ' with CStr.
                        If oKey IsNot Nothing Then qVal = CStr(oKey.GetValue(qKey, ""))
                    End Using
                Case 2
                    ' CreateSubKey opens the key or creates the whole path, so a first write needs
                    ' no setup.
                    Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(z0RegBas & qApp & "\" & qSec)
                        ' Nothing is stored as "", so reading it back gives "".
                        oKey.SetValue(qKey, If(qVal, ""))
                    End Using
                Case Else
                    ' An unknown nKnd returns False with -1, without touching the registry.
                    nRetErr = -1 : qRetErr = "レジストリの処理種類が不正です。(" & nKnd.ToString & ")"
                    Exit Function
            End Select
            b_Reg = True
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = ex.Message
        End Try
    End Function

    Public Function b_RegDel(qApp As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        'レジストリのキー（例 "kob7\app"）を配下ごと削除（無ければそのまま True）
        b_RegDel = False
        Try
            ' The False argument makes a missing key succeed instead of throwing.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(z0RegBas & qApp, False)
            b_RegDel = True
        Catch ex As Exception
            nRetErr = Err.Number : qRetErr = ex.Message
        End Try
    End Function

    Public Function d_Cchg(oVal As Object) As Double
        '数値へ（Nothing/DBNull/""/数値でない/範囲外 は 0）
        Try
            ' CDbl overflow, for example on "1e999", is caught and returns 0.
            If IsNumeric(oVal) Then Return CDbl(oVal)
        Catch ex As Exception
        End Try
        Return 0
    End Function

    Public Function j_Cchg(oVal As Object) As Decimal
        Try
            If IsNumeric(oVal) Then Return CDec(oVal)
        Catch ex As Exception
        End Try
        Return 0D
    End Function

    Public Function m_Cchg(oVal As Object) As Long
        Try
            If IsNumeric(oVal) Then Return CLng(oVal)
        Catch ex As Exception
        End Try
        Return 0L
    End Function

    Public Function n_Cchg(oVal As Object) As Integer
        Try
            ' CInt rounds halves to even: "2.5" gives 2 and "3.5" gives 4. A value beyond the
            ' Integer range throws and returns 0.
            If IsNumeric(oVal) Then Return CInt(oVal)
        Catch ex As Exception
        End Try
        Return 0
    End Function

    Public Function n_Dte(qDte As Object) As Integer
        '日付（文字またはセルの値）を yyyymmdd の数値に（"now" は今日。Nothing/DBNull/"" や日付でない文字は 0）
        If qDte Is Nothing OrElse IsDBNull(qDte) Then Return 0
        If TypeOf qDte Is Date Then Return n_DteNum(CDate(qDte))
        Dim qVal As String = CStr(qDte).Trim()
        If qVal = "" Then Return 0
        If qVal.ToLower() = "now" Then Return n_DteNum(Now)
        Dim dDte As Date
        ' The fixed formats are tried first with invariant culture, then the current culture's
        ' Date.TryParse. Eight digits yyyymmdd parse directly, and a trailing time is accepted but
        ' dropped.
        If Date.TryParseExact(qVal, {"yyyyMMdd", "yyyy/M/d", "yyyy-M-d", "yyyy.M.d", "yyyy/M/d H:m:s", "yyyy-M-d H:m:s"},
                              Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dDte) OrElse
           Date.TryParse(qVal, dDte) Then
            Return n_DteNum(dDte)
        End If
        Return 0
    End Function

    Private Function n_DteNum(dDte As Date) As Integer
        ' Year Y, month M and day D become Y*10000 + M*100 + D, so the results sort in date order
        ' as integers.
        Return dDte.Year * 10000 + dDte.Month * 100 + dDte.Day
    End Function

    Public Function n_Instr(qStr As String, qFnd As String, bFzy As Boolean, nStt As Integer) As Integer
        'qStr の nStt 文字目から qFnd を探す（1 始まりの位置、無ければ 0）
        'bFzy: あいまい検索（全角半角・ひらがなカタカナ・大文字小文字を区別しない）
        If String.IsNullOrEmpty(qStr) OrElse String.IsNullOrEmpty(qFnd) Then Return 0
        ' A start below 1 is clamped to 1. A start past the end returns 0.
        If nStt < 1 Then nStt = 1
        If nStt > qStr.Length Then Return 0
        ' Without bFzy the search is exact and case-sensitive.
        If Not bFzy Then Return InStr(nStt, qStr, qFnd, CompareMethod.Binary)
        ' Only the text from nStt onward is normalised and searched, and the offset is added back.
        ' A hit at position 2 with nStt = 3 returns 4.
        Dim nPos As Integer = InStr(q_Fzy(qStr.Substring(nStt - 1)), q_Fzy(qFnd), CompareMethod.Binary)
        Return If(nPos > 0, nPos + nStt - 1, 0)
    End Function

    Private Function q_Fzy(qStr As String) As String
        'あいまい検索用に揃える：互換文字を標準に（全角英数→半角、半角カナ→全角）、ひらがな→カタカナ、大文字へ
        Dim aChr As Char() = qStr.Normalize(Text.NormalizationForm.FormKC).ToCharArray()
        For nPos As Integer = 0 To aChr.Length - 1
            ' Hiragana U+3041–U+3096 is shifted by 0x60 onto the matching katakana, for example
            ' U+3042 to U+30A2.
            If aChr(nPos) >= ChrW(&H3041) AndAlso aChr(nPos) <= ChrW(&H3096) Then aChr(nPos) = ChrW(AscW(aChr(nPos)) + &H60)
        Next
        Return New String(aChr).ToUpperInvariant()
    End Function

    Public Function n_Tme(qTme As String) As Integer
        '時刻文字を hhmmss の数値に（"now" は今の時刻。時刻でない文字は 0）
        If qTme Is Nothing Then Return 0
        Dim qVal As String = qTme.Trim()
        Dim dTme As Date
        If qVal.ToLower() = "now" Then
            dTme = Now
        ElseIf Not Date.TryParseExact(qVal, {"H:m:s", "H:m", "HHmmss"}, Globalization.CultureInfo.InvariantCulture,
                                      Globalization.DateTimeStyles.None, dTme) Then
            Return 0
        End If
        Return dTme.Hour * 10000 + dTme.Minute * 100 + dTme.Second
    End Function

    Public Function q_Dte(nDte As Integer, bWek As Boolean, nKnd As Integer) As String
        'yyyymmdd の数値（-1 は今日）を日付文字に。nKnd 11: "yyyy/MM/dd"
        'bWek: 曜日 "(月)" を付ける。0 や日付でない数値は ""
        Dim dDte As Date
        If nDte = -1 Then
            dDte = Today
        ElseIf Not Date.TryParseExact(nDte.ToString("00000000"), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture,
                                      Globalization.DateTimeStyles.None, dDte) Then
            Return ""
        End If
        Dim qRet As String = dDte.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
        ' DayOfWeek 0 is Sunday, so it indexes the first character of the weekday string.
        If bWek Then qRet &= "(" & "日月火水木金土".Substring(dDte.DayOfWeek, 1) & ")"
        Return qRet
    End Function

    Public Function q_MacAdr() As String
        'ネットワークアダプターの MAC アドレス（稼働中を優先、"XX-XX-XX-XX-XX-XX"。無ければ ""）
        Try
            ' OrderBy keeps the original order among equal keys, so interfaces that are up come
            ' first in enumeration order.
            For Each oNic In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().
                             OrderBy(Function(o) If(o.OperationalStatus = Net.NetworkInformation.OperationalStatus.Up, 0, 1))
                If oNic.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
                Dim aByt As Byte() = oNic.GetPhysicalAddress().GetAddressBytes()
                ' Loopback interfaces and addresses other than 6 bytes are skipped. The first
                ' 6-byte address is returned as uppercase hex pairs.
                If aByt.Length = 6 Then Return String.Join("-", aByt.Select(Function(b) b.ToString("X2")))
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    '保存値の符号化：UTF-8 の各バイトを 種類と位置で決まる値と XOR し、16進文字（0-9A-F）にする
    '（' や改行を含まないので SQL・レジストリ・ファイルにそのまま置ける）
    Private Function n_PwdKey(nKnd As Integer, nPos As Integer) As Integer
        ' The key depends on kind and byte position and is kept to 0–255 by And &HFF. For nKnd = 1
        ' at nPos = 0 it is (0+71+113) And 255 = 184.
        Return (nPos * 29 + nKnd * 71 + 113) And &HFF
    End Function

    Public Function q_PwdDec(nKnd As Integer, qStr As String, ByRef bRet As Boolean) As String
        'q_PwdEnc の戻し（同じ nKnd で）。bRet: 符号化された文字でないとき True（戻り値 ""）
        bRet = False
        If String.IsNullOrEmpty(qStr) Then Return ""
        Try
            ' Odd-length text cannot be hex byte pairs and is reported through bRet.
            If qStr.Length Mod 2 <> 0 Then Throw New FormatException()
            Dim aByt(qStr.Length \ 2 - 1) As Byte
            For nPos As Integer = 0 To aByt.Length - 1
                ' Each pair of hex digits becomes one byte. XOR with the same key restores the
                ' original, because XOR is its own inverse. A non-hex pair throws and sets bRet.
                aByt(nPos) = CByte(Convert.ToInt32(qStr.Substring(nPos * 2, 2), 16) Xor n_PwdKey(nKnd, nPos))
            Next
            ' UTF8.GetString replaces invalid byte sequences instead of throwing. Decoding with
            ' the wrong nKnd therefore returns garbled text with bRet still False.
            Return Text.Encoding.UTF8.GetString(aByt)
        Catch ex As Exception
            bRet = True
            Return ""
        End Try
    End Function

    Public Function q_PwdEnc(nKnd As Integer, qStr As String, ByRef bRet As Boolean) As String
        '保存値の符号化（nKnd ごとに異なる）。bRet: 失敗のとき True
        bRet = False
        If String.IsNullOrEmpty(qStr) Then Return ""
        Try
            Dim aByt As Byte() = Text.Encoding.UTF8.GetBytes(qStr)
            Dim oSb As New Text.StringBuilder(aByt.Length * 2)
            For nPos As Integer = 0 To aByt.Length - 1
                ' "X2" writes two uppercase hex digits per byte. A three-byte UTF-8 character
                ' therefore becomes six characters.
                oSb.Append((aByt(nPos) Xor n_PwdKey(nKnd, nPos)).ToString("X2"))
            Next
            Return oSb.ToString()
        Catch ex As Exception
            bRet = True
            Return ""
        End Try
    End Function

    Public Function q_RplApoDQ(qStr As Object) As String
        'SQL の '…' の中に置く文字列：' を '' にする（Nothing/DBNull は ""）
        If qStr Is Nothing OrElse IsDBNull(qStr) Then Return ""
        ' For example, it's becomes it''s. Only the single quote is changed.
        Return CStr(qStr).Replace("'", "''")
    End Function

    Public Function q_SqlWld(qStr As String) As String
        'LIKE '%…%' の中に置く文字列：ワイルドカード文字 [ % _ を文字として [ ] で囲み、' を '' にする
        If qStr Is Nothing Then Return ""
        ' "[" is replaced first, so the brackets added by the later replacements are not escaped
        ' again. For example, "50%_a" becomes "50[%][_]a".
        Return qStr.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]").Replace("'", "''")
    End Function

    Public Function q_StrLft(qStr As String, nLen As Integer, nKnd As Integer) As String
        '左から nLen 文字
        If qStr Is Nothing OrElse nLen <= 0 Then Return ""
        If qStr.Length <= nLen Then Return qStr
        Return qStr.Substring(0, nLen)
    End Function

    Public Function q_StrMid(qStr As String, nStt As Integer, nLen As Integer, nKnd As Integer) As String
        'nStt 文字目（1 始まり）から nLen 文字
        If qStr Is Nothing OrElse nLen <= 0 OrElse nStt < 1 OrElse nStt > qStr.Length Then Return ""
        ' Math.Min cuts the length at the end of the string. "abcdef" with nStt 5 and nLen 10
        ' gives "ef".
        Return qStr.Substring(nStt - 1, Math.Min(nLen, qStr.Length - nStt + 1))
    End Function

    Public Function q_StrRit(qStr As String, nLen As Integer, nKnd As Integer) As String
        '右から nLen 文字
        If qStr Is Nothing OrElse nLen <= 0 Then Return ""
        If qStr.Length <= nLen Then Return qStr
        Return qStr.Substring(qStr.Length - nLen)
    End Function

    Public Function q_Trim(nKnd As Integer, qStr As String) As String
        '空白（半角・全角）の除去  nKnd 1: 左、2: 右、3: 両側
        If qStr Is Nothing Then Return ""
        ' Only half-width and full-width spaces are removed; tabs and line breaks stay. Any nKnd
        ' other than 1 or 2 trims both sides.
        Dim aSpc As Char() = {" "c, "　"c}
        Select Case nKnd
            Case 1 : Return qStr.TrimStart(aSpc)
            Case 2 : Return qStr.TrimEnd(aSpc)
            Case Else : Return qStr.Trim(aSpc)
        End Select
    End Function

    Private Sub a_ClpAry(qClp As String, qSep As String, ByRef nRetS As Integer, ByRef qRetA As String())
        'qSep 区切りで 1 始まりの配列に（"" は 1 件 ""、Nothing は -1 件）
        If qClp Is Nothing Then
            ' Nothing gives a count of -1 and a one-element array, so callers can tell it apart
            ' from "", which gives 1.
            nRetS = -1
            ReDim qRetA(0) : qRetA(0) = ""
            Exit Sub
        End If
        Dim aPrt As String()
        If qSep = vbCrLf Then
            ' CRLF is turned into LF first, so a lone LF also starts a row. A lone CR stays in the
            ' text.
            aPrt = qClp.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        Else
            ' Only the first character of qSep is used as the separator.
            aPrt = qClp.Split(CChar(qSep))
        End If
        nRetS = aPrt.Length
        ' ReDim qRetA(nRetS) makes nRetS + 1 slots, so the parts fill 1..nRetS and slot 0 stays
        ' "".
        ReDim qRetA(nRetS)
        qRetA(0) = ""
        Array.Copy(aPrt, 0, qRetA, 1, nRetS)
    End Sub

    Public Structure AppStr
        Dim bLclStt As Boolean
        Dim bOfflin As Boolean
        Dim mCntS As Long
        Dim nCtg As Integer
        Dim nGrpNow As Integer
        Dim nIstS As Integer
        Dim nKndEdi As Integer
        Dim nKndPay As Integer
        Dim nLmt As Integer
        Dim nMdiHei As Integer
        Dim nMdiLft As Integer
        Dim nMdiTop As Integer
        Dim nMdiWid As Integer
        Dim nMdiWin As Integer
        Dim nSvrNbr As Integer
        Dim nSvrS As Integer
        Dim qApp As String
        Dim qAppNme As String
        Dim qCldBak As String
        Dim qCldBaq As String
        Dim qCldBax As String
        Dim qClpSkv As String
        Dim qCst As String
        Dim qEdi As String
        Dim qFilPay As String
        Dim qFolDatE As String
        Dim qFolDatF As String
        Dim qFolDatS As String
        Dim qFolTmp As String
        Dim qFolTpl As String
        Dim qLicInf As String
        Dim qMesDtx As String
        Dim qMyPc As String
        Dim qNbx As String
        Dim qPay As String
        Dim qPwd As String
        Dim qPwdMry As String
        Dim qUsrMal As String
        Dim qUsrNme As String
        Dim qUsrReg As String
    End Structure

    Public Structure GrpStr
        Dim nCla As Integer
        Dim nFilS As Integer
        Dim qCla As String
        Dim qExt As String
        Dim qGrp As String
    End Structure

    ''' <summary>
    ''' Used by b_Upx2: qExe is the file name used when the version file lists none, qFol is the
    ''' backslash-separated folder it is saved to, and qNme is the name shown in the prompt.
    ''' </summary>
    Public Structure UpxStr
        Dim qExe As String
        Dim qFol As String
        Dim qNme As String
    End Structure

End Module
