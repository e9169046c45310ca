' Helpers for the customer-data files: choosing the data folder, staging the group database files,
' loading the list and top sheets, building file names and window titles, rendering barcodes, and
' saving or loading the group file. Folder and file names come from the o0App settings through
' GetDataFolder and GetFileName. When o0App.nKndEdi is 2, the same steps go to a server folder
' built from qFtpSkyDat + qNbx + "/" through the bSky_ calls; otherwise they work on local files.
' bZzc_FolTmp1 copies the data into o0App.qFolTmp and bZzc_FolTmp2 copies it back, so the second
' call depends on the first. Most dialogs put their text in the shared q0Msg and q0Ttl before
' calling MessageForm.n_MsgBox.
Option Strict Off
Option Explicit On

Imports C1.BarCode
Imports FarPoint.Win

Partial Module ActionHelpers

    ''' <summary>
    ''' When bCnf is True, the user must first confirm the change. After that the folder picker
    ''' repeats until the user cancels or picks a folder that is not reserved. Cancelling at either
    ''' step returns False and changes nothing; True means qFolDatE was replaced and saved.
    ''' </summary>
    Public Function bZzc_FolSet(ByVal bCnf As Boolean) As Boolean
        '顧客データフォルダー指定
        Dim bRet As Boolean = False
        Dim qFol1 As String = ""        '作業フォルダー

        If (bCnf) Then
            q0Msg = "現在の『顧客番７』データフォルダーは、次の通りです。" + vbCrLf + vbCrLf + o0App.qFolDatE + vbCrLf + vbCrLf + vbCrLf _
                                                  + "データフォルダーを変更しますか？" + vbCrLf + vbCrLf + vbCrLf _
                                                  + "なお データフォルダーを変更する場合は、事前に［バックアップ］を実行する必要がありますので、まだ未実行の場合は 先に［バックアップ］を実行してください。" _
                                                  + vbCrLf + "（最初等で不要な場合は、スルーしてください）"
            q0Ttl = "■ データフォルダー設定 ■"
            ' Only a return value of 1 continues; any other answer, including a timeout result,
            ' leaves through Bye with False.
            If (MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1) Then
                GoTo Bye
            End If
        End If

        Do
            q0Msg = "『顧客番７』データフォルダーを指定してください。"
            qFol1 = q_FolRef(q0Msg, o0App.qFolDatE, True)
            ' An empty string from the picker counts as a cancel and ends the function before
            ' o0App changes.
            If (qFol1 = "") Then
                GoTo Bye
            End If
            ' The picked path goes through q_AddYen, and the reserved paths below are built with
            ' it too, so both sides have the same form when compared.
            qFol1 = q_AddYen(qFol1)
            ' Four folders are reserved: the application path and its dats, tmp and tpl
            ' subfolders. Picking one shows an error and loops back to the picker.
            If (qFol1 <> q_AppPth(True) And qFol1 <> q_AppPth(True) + q_AddYen("dats") _
                                        And qFol1 <> q_AppPth(True) + q_AddYen("tmp") _
                                        And qFol1 <> q_AppPth(True) + q_AddYen("tpl")) Then
                Exit Do
            Else
                q0Msg = "ご指定のデータフォルダーは、（ソフト予約済みで）使用できません。" + vbCrLf + vbCrLf + qFol1 + vbCrLf + vbCrLf + vbCrLf + "お手数ですが、他のフォルダーに変更してください。"
                q0Ttl = "■ データフォルダー設定 ■"
                n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
            End If
        Loop

        ' The new folder is stored before aZza_RegSet and bZzc_DatFill run, so both see it. The
        ' result of bZzc_DatFill is discarded and does not affect the return value.
        o0App.qFolDatE = qFol1
        aZza_RegSet()
        b0Dmy = bZzc_DatFill(o0App.qFolDatE)

        q0Msg = "『顧客番７』データフォルダーを、次の通りに変更しました。" + vbCrLf + vbCrLf + o0App.qFolDatE + vbCrLf + vbCrLf + vbCrLf _
                                              + "整合性保持のため、『顧客番７』を終了します。" + vbCrLf + vbCrLf + vbCrLf _
                                              + "『顧客番７』再起動後 ［リストア］を実行し、変更したデータフォルダーに バックアップデータを復元させてください。" _
                                              + vbCrLf + vbCrLf + "（最初等で不要な場合は、スルーしてください）"
        q0Ttl = "■ データフォルダー設定 ■"
        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

        ' In a development environment the user gets one more notice. The return value is True
        ' either way.
        If (b_Dev()) Then
            q0Msg = "現在の稼働は 開発環境なので、開発用エバーのデータフォルダーは デフォルトに復帰させます。"
            q0Ttl = "■ 開発環境 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
        End If

        bRet = True
Bye:
        bZzc_FolSet = bRet
    End Function

    ''' <summary>
    ''' Stages the data before a restore-type operation. In edition 2, every group file from index
    ''' -2 up to GroupLimit is downloaded from the server into qFolTmp. Otherwise every kob7x*.*
    ''' file in the data folder is copied into qFolTmp. Returns False, with nRetErr and qRetErr
    ''' filled in, when the user declines a retry.
    ''' </summary>
    Public Function bZzc_FolTmp1(ByRef oFrm As Form, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '③tmpフォルダー事前整理
        Dim bRet As Boolean = False
        Dim nGrp As Integer = 0         'グループ数
        Dim qFil As String = ""         'ファイル名
        Dim qFar As String = ""         '相手パス


        Select Case o0App.nKndEdi
            Case 2
                qFar = o0SksA(o0App.nSvrNbr).qFtpSkyDat + o0App.qNbx + "/"
                With o1Max
                    ' Index -2 gives the group file kob7x.grp, -1 the template kob7xtpl.mdb, 0
                    ' kob7x000.mdb, and 1 and up the numbered database names (see GetFileName).
                    For nGrp = -2 To .GroupLimit
                        qFil = GetFileName("bas", nGrp)
                        ' Retry loop: success reaches Exit Do; a failure the user retries repeats
                        ' the same file. Declining jumps to Bye, and any files already downloaded
                        ' stay in qFolTmp.
                        Do
                            ' The wait cursor is set on each attempt and is not reset in this
                            ' function.
                            oFrm.Cursor = Cursors.WaitCursor
                            If (bSky_DwlFilEch(o0App.nSvrNbr, qFar, o0App.qFolTmp, qFil, nRetErr, qRetErr)) Then
                            Else
                                If (MessageForm.b_ErrRetry(nRetErr, "クラウドエラー", qRetErr)) Then
                                    Continue Do
                                End If
                                GoTo Bye
                            End If
                            Exit Do
                        Loop
                    Next
                End With
            Case Else
                Do
                    If (b_FilCpyWil(True, GetDataFolder(), "kob7x*.*", o0App.qFolTmp, nRetErr, qRetErr)) Then
                    Else
                        If (MessageForm.b_ErrRetry(nRetErr, "ファイルエラー", qRetErr)) Then
                            Continue Do
                        End If
                        GoTo Bye
                    End If
                    Exit Do
                Loop
        End Select

        bRet = True
Bye:
        bZzc_FolTmp1 = bRet
    End Function

    ''' <summary>
    ''' Reverses bZzc_FolTmp1. In edition 2, each group file that exists in qFolTmp is uploaded. If
    ''' b_Dir1 fails or the file is missing, that file is skipped without an error. Otherwise all
    ''' kob7x*.* files go back to the data folder, and a failure asks whether to retry.
    ''' </summary>
    Public Function bZzc_FolTmp2(ByRef oFrm As Form, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        'tmpフォルダー戻し
        Dim bRet As Boolean = False
        Dim bExi As Boolean = False
        Dim nGrp As Integer = 0         'グループ数
        Dim qFil As String = ""         'ファイル名
        Dim qFar As String = ""         '相手パス

        Select Case o0App.nKndEdi
            Case 2
                qFar = o0SksA(o0App.nSvrNbr).qFtpSkyDat + o0App.qNbx + "/"
                With o1Max
                    For nGrp = -2 To .GroupLimit
                        qFil = GetFileName("bas", nGrp)
                        If (b_Dir1(o0App.qFolTmp + qFil, bExi, 0, "")) Then
                            If (bExi) Then
                                Do
                                    oFrm.Cursor = Cursors.WaitCursor
                                    If (bSky_UplFilEch(o0App.nSvrNbr, qFar, o0App.qFolTmp, qFil, nRetErr, qRetErr)) Then
                                    Else
                                        If (MessageForm.b_ErrRetry(nRetErr, "ファイルエラー", qRetErr)) Then
                                            Continue Do
                                        End If
                                        GoTo NoGood
                                    End If
                                    Exit Do
                                Loop
                            End If
                        End If
                    Next
                End With
            Case Else
                Do
                    If (b_FilCpyWil(True, o0App.qFolTmp, "kob7x*.*", GetDataFolder(), nRetErr, qRetErr)) Then
                        ' A successful copy leaves the Select and reaches bRet = True.
                        Exit Select
                    End If
                    q0Msg = "ファイル処理でエラーがありました。" + vbCrLf + vbCrLf _
                            + "エラー内容(" + nRetErr.ToString + ")： " + qRetErr + vbCrLf + vbCrLf _
                            + "再試行しますか？"
                    q0Ttl = "■ リストア ■"
                Loop While (MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1)
                GoTo NoGood
        End Select

        bRet = True
' NoGood and Bye mark the same point; arriving here by jump skips bRet = True, so the result is
' False.
NoGood:
        '瑕疵は 不動もて報ずるなり
Bye:
        bZzc_FolTmp2 = bRet
    End Function

    ''' <summary>
    ''' Reads the "aas" list into XssAas1, then focuses a row chosen by nRowNow. -1 selects the last
    ''' row. -2 selects the row whose ID matches IdzNewCopy and then clears IdzNewCopy. 0 selects
    ''' the ID shown in LblIdz1, falling back to the current row. Any other value is used as a
    ''' 1-based row.
    ''' </summary>
    Public Function LoadAasSheet(ByVal nRowNow As Integer, Optional ByVal nExcPre As Integer = 0, Optional ByVal nExcNow As Integer = 0, _
                                Optional ByVal bMsg As Boolean = True) As Boolean
        '一覧ファイル読込
        Dim bRet As Boolean = False

        If (bMsg) Then aZzc_Msg(True, ChrW(&H3000) + "しばらくお待ちください・・・")

        With AppForms.o1FrmAas1

            ' Column widths are filled with mode 2 before the load and with mode 1 after the loop,
            ' once the sheet has rows.
            SpreadReader.aXss_ColWidFil(.XssAas1, 2, z1ColAasIdz, AaxRecordLoader.LocalData.ClipboardAasWidth)

            ' The loop ends when the sheet has at least one row, or jumps to Bye when a load or
            ' file creation fails.
            Do
                If (AaxRecordLoader.LoadFile("aas")) Then
                Else
                    GoTo Bye
                End If
                If (.XssAas1.ActiveSheet.RowCount > 0) Then
                    Exit Do
                End If
                'データ０件
                If (AppForms.o1FrmAas1.BtnFlt1.Enabled) Then
                    '絞込み中(データがないのに解除可能が設定になっている)なら解除
                    .XssAas1.Visible = False
                    q0Msg = "現在のグループに 該当の顧客ファイルがありませんので、絞り込みを解除します。"
                    q0Ttl = "■ 絞り込み解除 ■"
                    n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                    ClearFilter(False, "", False)
                    .XssAas1.Visible = True
                    Continue Do
                Else
                    'No データ
                    If (CreateFileIfNone()) Then
                    Else
                        GoTo Bye
                    End If
                End If
            Loop

            SpreadReader.aXss_ColWidFil(.XssAas1, 1, z1ColAasIdz, AaxRecordLoader.LocalData.ClipboardAasWidth)

            Select Case nRowNow
                Case -1     '最終
                    nRowNow = .XssAas1.ActiveSheet.RowCount
                Case -2     '新規作成後読み込み
                    nRowNow = nZzc_AasIdzRow(IdzNewCopy)
                    IdzNewCopy = ""
                Case 0      '再読込 or [ＩＤ]変更
                    nRowNow = nZzc_RowIdz(AppForms.o1FrmAaa1.LblIdz1.Text)
                    ' The ID lookup returns 0 when nothing matches. ActiveRowIndex is 0-based, so
                    ' an active index of 4 becomes row 5.
                    If (nRowNow = 0) Then nRowNow = .XssAas1.ActiveSheet.ActiveRowIndex + 1
            End Select

            SpreadReader.aXss_SelFoc(.XssAas1, 2, nRowNow)

            aZzc_NavDsp()
        End With

        bRet = True
Bye:
        If (bMsg) Then aZzc_Msg(False, ChrW(&H3000) + "しばらくお待ちください・・・")
        ' On failure this shows a notice saying the application will be forced to close. The
        ' function itself only shows the notice and returns False.
        If (Not bRet) Then
            q0Msg = "ファイルエラーのため処理できません。" + vbCrLf + vbCrLf + "ファイルの安全のために、『顧客番７』を強制終了します。" + vbCrLf + vbCrLf + "少し時間をおいてから、『顧客番７』を再起動してください。"
            q0Ttl = "■ ファイルcエラー ■"
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)

        End If
        LoadAasSheet = bRet
    End Function

    ''' <summary>
    ''' Loads the "aax" file, copies columns Str01..Str36 of the active list row into row 1 of
    ''' XssTop1, and applies the list's column widths and visibility to the top sheet. b0Evt stays
    ''' False for the whole call and is set back to True on both success and failure.
    ''' </summary>
    Public Function LoadAaxToTop(ByVal bAas As Boolean) As Boolean
        '顧客ファイル読込[aax]
        Dim bRet As Boolean = False
        Dim nCol As Integer = 0         'カラム数(無条件ループ用)
        Dim nRow As Integer = 0         '行数(無条件ループ用)
        Dim nWid As Integer = 0         '幅
        Dim qRow As String = ""         '対象行

        b0Evt = False

        aZzc_Msg(True, ChrW(&H3000) + "しばらくお待ちください・・・")

        If (AaxRecordLoader.LoadFile("aax")) Then
            ' Inside this With, .Columns and .ActiveRowIndex refer to the list sheet XssAas1, not
            ' the top sheet.
            With AppForms.o1FrmAas1.XssAas1.ActiveSheet
                '一覧選択行
                nRow = .ActiveRowIndex + 1

                '対象行データ
                qRow = qXss_GetClp(AppForms.o1FrmAas1.XssAas1, z1ColAasStr01, nRow, z1ColAasStr36, nRow, False)

                'カラム幅・桁・指示
                With AppForms.o1FrmAah1
                    SpreadReader.aXss_SetClp(.XssTop1, 1, 1, 36, 1, qRow, False, True)
                End With
                ' Column nCol of the list, counted from qStr01, maps to top-sheet column nCol - 1.
                ' For example, nCol = 1 reads qStr01 and writes column 0, and nCol = 36 reads
                ' qStr01 + 35 and writes column 35. This assumes the 36 columns are contiguous.
                For nCol = 1 To 36
                    If (.Columns(zz4_FpSpdTrn_CLM.qStr01 + nCol - 1).Visible) Then
                        nWid = .Columns(zz4_FpSpdTrn_CLM.qStr01 + nCol - 1).Width
                        With AppForms.o1FrmAah1.XssTop1.ActiveSheet.Columns(nCol - 1)
                            .Width = nWid
                            .Visible = True
                        End With
                    Else
                        AppForms.o1FrmAah1.XssTop1.ActiveSheet.Columns(nCol - 1).Visible = False
                    End If
                Next
            End With
            bRet = True
        End If
Bye:
        aZzc_Msg(False, ChrW(&H3000) + "しばらくお待ちください・・・")
        ' The fallback to the list screen runs only when loading failed, bAas is True and the
        ' current screen kind is not already "aas".
        If ((Not bRet) AndAlso AaaKind <> "aas") Then
            If (bAas) Then
                AppForms.o1FrmAaa1.aAaa_Aaa("aas")
                q0Msg = "ファイルエラーのため処理できません。" + vbCrLf + vbCrLf + "安全のために「一覧選択」画面に移ります。"
                q0Ttl = "■ ファイルエラー ■"
                n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
            End If
        End If
        b0Evt = True

        LoadAaxToTop = bRet
    End Function

    ''' <summary>
    ''' Shows a notice with a 10 rather than the usual 30 as the fourth argument, then returns the
    ''' result of bZzc_FilNew.
    ''' </summary>
    Public Function CreateFileIfNone() As Boolean
        'データ０件
        Dim bRet As Boolean = False

        q0Msg = "現在のグループに顧客ファイルがありませんので、顧客ファイルを一つ新規作成します。"
        q0Ttl = "■ 顧客ファイル新規作成 ■"
        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
        bRet = bZzc_FilNew()

        CreateFileIfNone = bRet
    End Function
    ''' <summary>
    ''' Because qPrtOld is Static, it keeps its value between calls. Order 1 saves the name of the
    ''' current default printer and then calls bSrt_PrtChgWMI; order 2 passes that saved name to
    ''' bSrt_PrtSetWMI. Order 1 must therefore come before order 2. Only a failed change under order
    ''' 1 returns False, and other order values do nothing and return True.
    ''' </summary>
    Private Function ChangePrinter(ByVal nOdr As Integer) As Boolean
        Static qPrtOld As String = ""
        Dim bRet As Boolean = False

        Select Case nOdr
            Case 1  'Print Chg
                ' A new PrintDocument starts with the default printer's settings, which is how the
                ' current default printer's name is read.
                With New System.Drawing.Printing.PrintDocument
                    qPrtOld = .PrinterSettings.PrinterName
                End With
                If (bSrt_PrtChgWMI()) Then Else GoTo Bye
            Case 2  'Print Set WMI
                b0Dmy = bSrt_PrtSetWMI(qPrtOld)
        End Select

        bRet = True
Bye:
        ChangePrinter = bRet
    End Function

    ''' <summary>
    ''' Returns False only when the user declines the confirmation. A failed browser launch is
    ''' reported in a dialog, but the function still returns True.
    ''' </summary>
    Public Function OpenWebSite(ByVal bMsg As Boolean, ByVal qUrl As String) As Boolean
        'Web Site 表示
        Dim bRet As Boolean = False
        Dim e As Exception
        Dim o As ErrObject
        Dim nErr As Integer, qErr As String = ""

        If (bMsg) Then
            '問診
            q0Msg = "サイト表示で、既定のブラウザを起動します。" + vbCrLf + vbCrLf + "起動してよろしいですか？"
            q0Ttl = "■ サイト表示 ■"
            If (MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1) Then Else GoTo Bye
        End If

        Try
            ' A False result from b_UrlExe is raised with Err.Raise so that its number and text
            ' reach the Catch through Err().
            If Not MessageForm.b_UrlExe(qUrl, "", nErr, qErr) Then Err.Raise(nErr, , qErr)
        Catch e
            o = Err()
            q0Msg = "ブラウザ起動中にエラーがありました。" + vbCrLf + vbCrLf _
                    + "エラー内容(" + o.Number.ToString + ")： " + o.Description + vbCrLf + vbCrLf _
                    + "インターネット接続環境等をご確認ください。"
            q0Ttl = "■ ブラウザ起動エラー ■"
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
            o = Nothing
        End Try

        bRet = True
Bye:
        OpenWebSite = bRet
    End Function

    ''' <summary>
    ''' Adds up the byte sizes of qFilZipA(1) through qFilZipA(nFilS); index 0 is never read. For
    ''' example, files of 100 and 250 bytes give 350, and nFilS = 0 gives 0. The first file that
    ''' throws, such as a missing one, stops the sum: the function returns -1 and sets nRetErr and
    ''' qRetErr.
    ''' </summary>
    Public Function mZzc_DatCapacity(ByVal nFilS As Integer, ByVal qFilZipA() As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Long
        '合計容量

        Dim mRet As Long = 0

        Dim o As ErrObject
        Dim f As System.IO.FileInfo
        Dim n As Integer = 0        '添字（無条件ループ用）


        With o1Max
            For n = 1 To nFilS
                Try
                    f = New System.IO.FileInfo(qFilZipA(n))
                    mRet += f.Length

                Catch ex As Exception
                    ' Inside a Catch block, Err() describes the caught exception, so its Number
                    ' and Description can be passed back to the caller.
                    o = Err()
                    nRetErr = o.Number
                    qRetErr = o.Description
                    o = Nothing
                    mRet = -1
                    Exit For
                End Try
            Next
        End With
        mZzc_DatCapacity = mRet
    End Function
    ''' <summary>
    ''' Scans the amount sheet from the bottom and returns the 1-based number of the last row that
    ''' has any content. A row counts if column 0 is checked, column 1 is not Nothing, any of
    ''' columns 2 to 5 is non-empty, or column 6 or 7 is non-zero. Returns 0 when no row qualifies.
    ''' For example, if row 7 is the lowest row with a value, the result is 7.
    ''' </summary>
    Public Function nZzc_AahExiRowS() As Integer
        '金額入力　存在([確定]checkboxまたは、金額入力がされている)最終行
        Dim nRet As Integer = 0

        Dim n As Integer = 0

        With AppForms.o1FrmAah1.XssAah1.ActiveSheet
            For n = .RowCount To 1 Step -1
                Try
                    If (.GetValue(n - 1, 0) <> False) Then
                        '[確定]
                        nRet = n
                    ElseIf (.GetValue(n - 1, 1) <> Nothing) Then
                        nRet = n
                    ElseIf (.GetValue(n - 1, 2) <> "") Then
                        nRet = n
                    ElseIf (.GetValue(n - 1, 3) <> "") Then
                        nRet = n
                    ElseIf (.GetValue(n - 1, 4) <> "") Then
                        nRet = n
                    ElseIf (.GetValue(n - 1, 5) <> "") Then
                        nRet = n
                    ElseIf (.GetValue(n - 1, 6) <> 0) Then
                        nRet = n
                    ElseIf (.GetValue(n - 1, 7) <> 0) Then
                        nRet = n
                    Else
                        ' An empty row moves up to the next row; a row with content falls through
                        ' to Exit For. If a late-bound comparison throws, the exception is caught
                        ' and that row is skipped.
                        Continue For
                    End If
                    Exit For
                Catch ex As Exception
                End Try
            Next
        End With

        nZzc_AahExiRowS = nRet
    End Function

    ''' <summary>
    ''' Linear search of the ID column. Returns the 1-based row of the first exact match, or 0 when
    ''' there is none.
    ''' </summary>
    Public Function nZzc_AasIdzRow(ByVal qIdz As String) As Integer
        '行数
        Dim nRet As Integer = 0

        Dim n As Integer = 0        '添字（無条件ループ用）
        Dim r As Integer = 0        '行数

        With AppForms.o1FrmAas1.XssAas1.ActiveSheet
            r = .RowCount
            For n = 1 To r
                If (.GetValue(n - 1, zz4_FpSpdTrn_CLM.qIdz) = qIdz) Then
                    nRet = n
                    Exit For
                End If
            Next
        End With

        nZzc_AasIdzRow = nRet
    End Function

    ''' <summary>
    ''' Collects the database and index file names for every group from 1 to GroupLimit whose
    ''' database file exists in the data folder, then returns how many were found. The arrays are
    ''' filled from index 1 with no gaps. For example, if only groups 1 and 3 exist, the result is 2
    ''' and index 2 holds group 3's names. The caller must size both arrays to at least GroupLimit +
    ''' 1. A failed existence check skips that group.
    ''' </summary>
    Public Function GetMdbFileNames(ByRef qRetMdbA() As String, ByRef qRetMdxA() As String) As Integer
        '顧客ファイルＭＤＢのＭＤＸ
        Dim bExi As Boolean = False         'ＭＤＢ有無
        Dim nErr As Integer = 0             'Ret Err
        Dim nMdb As Integer = 0             'ＭＤＢ数
        Dim nGrp As Integer = 0             'グループ
        Dim qFil As String = ""             'ＭＤＢ
        Dim qRet As String = ""             'Ret Msg
        Dim qFol As String = ""


        qFol = GetDataFolder()
        With o1Max
            'ＭＤＢ
            For nGrp = 1 To .GroupLimit
                qFil = GetFileName("bas", nGrp)
                If (b_Dir1(qFol + qFil, bExi, nErr, qRet)) Then
                    If (bExi) Then
                        nMdb += 1
                        qRetMdbA(nMdb) = qFil
                        'ＭＤＸ
                        qRetMdxA(nMdb) = GetFileName("mdx", nGrp)
                    End If
                End If
            Next
        End With
        GetMdbFileNames = nMdb
    End Function

    Private Function nZzc_RowIdz(ByVal qIdz As String) As Integer
        'ＩＤ未見グループから当該開示ＩＤ行探し
        Dim nRet As Integer = 0

        Dim n As Integer = 0        '添字（無条件ループ用）
        Dim c As Integer = 0        'カラム

        c = zz4_FpSpdTrn_CLM.qIdz      'ＩＤ
        ' The search runs only when the ID is as long as the 16-character literal; an ID of any
        ' other length gives 0. Rows are indexed from 0 here, so the result adds 1.
        If (qIdz.Length = "1000000000000000".Length) Then
            With AppForms.o1FrmAas1.XssAas1.ActiveSheet
                For n = 0 To .RowCount - 1
                    If (.GetValue(n, c) = qIdz) Then
                        nRet = 1 + n
                        Exit For
                    End If
                Next
            End With
        End If

        nZzc_RowIdz = nRet
    End Function

    Public Function nZzc_XssRowS() As Integer
        '行数
        Dim nRet As Integer = 0

        With AppForms.o1FrmAas1.XssAas1.ActiveSheet
            nRet = .RowCount
        End With

        nZzc_XssRowS = nRet
    End Function

    ''' <summary>
    ''' Renders qBcd with the shared barcode control on the main form. Kinds 1 to 6 and 8 select a
    ''' specific symbology; 7 and any other value fall back to QR. The control keeps the symbology
    ''' and text after the call.
    ''' </summary>
    Public Function oZzc_BcdImg(ByVal nKnd As Integer, ByVal qBcd As String, ByRef bRetSuc As Boolean) As Image
        'バーコードイメージ
        Dim oRet As Image = Nothing

        With AppForms.o1FrmAaa1.BcdBcd1
            Select Case nKnd
                Case 1
                    .CodeType = CodeType.EAN_8
                Case 2
                    .CodeType = CodeType.EAN_13
                Case 3
                    .CodeType = CodeType.Code39
                Case 4
                    .CodeType = CodeType.Code_128_A
                Case 5
                    .CodeType = CodeType.Code25intlv
                Case 6
                    .CodeType = CodeType.Codabar
                Case 8
                    .CodeType = CodeType.JapanesePostal
                Case Else
                    .CodeType = CodeType.QRCode
            End Select
            Try
                ' An error while setting the checksum option is ignored, and the image is still
                ' generated.
                .CheckSumEnabled = IniData.CheckBarcodeCd
            Catch ex As Exception
            End Try
            .Text = qBcd
            ' If reading the image throws, bRetSuc is False and the function returns Nothing.
            Try
                oRet = .Image
                bRetSuc = True
            Catch ex As Exception
                bRetSuc = False
            End Try
        End With

        oZzc_BcdImg = oRet
    End Function

    ''' <summary>
    ''' Builds the window title in three parts: an edition word chosen by nKndEdi (2 or anything
    ''' else), an optional suffix for "hyp" or "lit", then either the install count for a paid
    ''' product or a free-version tag, followed by the closing bracket. For example, bPrdPay True
    ''' with nIstS 3 ends in "・3インストール 』".
    ''' </summary>
    Public Function qZzc_AppNme(ByVal bPrdPay As Boolean, ByVal qEdi As String, ByVal nIstS As Integer) As String
        'アプリ名（フォーム上部名）
        Dim qRet As String = ""     '戻文字列

        Select Case o0App.nKndEdi
            Case 2
                qRet = "『" + "顧客番７" + "スカイ"
            Case Else
                qRet = "『" + "顧客番７" + "エバー"
        End Select

        Select Case qEdi
            Case "hyp"
                qRet += "ハイパ"
            Case "lit"
                qRet += "ライト"
        End Select

        Select Case bPrdPay
            Case True
                qRet += "・" + nIstS.ToString + "インストール 』"
            Case Else
                qRet += "・無料版 』"
        End Select

        qZzc_AppNme = qRet
    End Function

    ''' <summary>
    ''' Maps a kind and index to a file name. "etc" knows only -1 and -21 and returns an empty
    ''' string for any other index. "mdx" numbers index files from 1000 + nKnd. "img" and "pdf"
    ''' return the list file qNbx + "_i.tsv" or "_p.tsv" for -1, and otherwise qNbx plus a number
    ''' built from 100 + nKnd. Any other kind, such as "bas", gives the group file, template or
    ''' database names.
    ''' </summary>
    Public Function GetFileName(ByVal qKnd As String, ByVal nKnd As Integer, _
                                Optional ByRef nNbr As Integer = 0) As String
        'ファイル名
        Dim qRet As String = ""     '戻文字列
        Dim qNbr As String = ""     'ナンバリング



        Select Case qKnd
            Case "etc"
                Select Case nKnd
                    Case -1
                        qNbr = "kob7x.lcl"
                    Case -21
                        qNbr = "kob7x.mes"
                End Select

            Case "mdx"
                qNbr = q_StrRit((1000 + nKnd).ToString, 3, 0)
                qNbr = "kob7x" + qNbr + ".mdx"

            Case "img"
                Select Case nKnd
                    Case -1
                        qNbr = o0App.qNbx + "_i.tsv"
                    Case Else
                        qNbr = q_StrRit((100 + nKnd).ToString, 2, 0)
                        qNbr = o0App.qNbx + "_" + qNbr + ".png"
                End Select

            Case "pdf"
                Select Case nKnd    'PDF
                    Case -1
                        qNbr = o0App.qNbx + "_p.tsv"
                    Case Else
                        qNbr = q_StrRit((100 + nKnd).ToString, 2, 0)
                        qNbr = o0App.qNbx + "_" + qNbr + ".pdf"
                End Select
            Case Else
                Select Case nKnd
                    Case -2     'グループ
                        qNbr = "kob7x.grp"
                    Case -1
                        'テンプレート
                        qNbr = "kob7xtpl.mdb"
                    Case 0
                        qNbr = "kob7x000.mdb"
                    Case Else
                        'ＭＤＢ
                        qNbr = q_StrRit((1000 + nKnd).ToString, 3, 0)
                        qNbr = "kob7x" + qNbr + ".mdb"
                End Select
        End Select

        GetFileName = qNbr
    End Function

    ''' <summary>
    ''' A nKndPay of 0 always uses qFolDatF, whatever the edition. Otherwise edition 2 uses qFolDatS
    ''' and any other edition uses qFolDatE, which is the folder that bZzc_FolSet changes.
    ''' </summary>
    Public Function GetDataFolder() As String
        'データフォルダー
        Dim qRet As String = ""

        With o0App
            Select Case .nKndPay
                Case 0
                    qRet = .qFolDatF
                Case Else
                    Select Case .nKndEdi
                        Case 2
                            qRet = .qFolDatS
                        Case Else
                            qRet = .qFolDatE
                    End Select
            End Select
        End With

        GetDataFolder = qRet
    End Function

    ''' <summary>
    ''' Returns an empty string on success, or "sve" or "lod" to name the operation that failed; an
    ''' unknown qKnd also returns an empty string. In this function bRet True means failure. Save
    ''' errors are written to the caller's nRetErr and qRetErr. Load errors go into the local nErr
    ''' and qErr, so the caller's error values are left unchanged after a failed load.
    ''' </summary>
    Public Function SaveOrLoadGroup(ByVal qKnd As String, ByVal nGrpPrc As Integer, ByRef nGrpFilS As Integer, _
                                   Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As String
        'グループ保存読込
        Dim bRet As Boolean = False
        Dim nErr As Integer = 0
        Dim qErr As String = ""
        Dim qFar As String = ""
        Dim qGff As String = ""
        Dim qRet As String = ""

        qGff = GetFileName("bas", -2)
        Select Case qKnd
            Case "sve"
                Select Case o0App.nKndEdi
                    Case 2
                        qFar = o0SksA(o0App.nSvrNbr).qFtpSkyDat + o0App.qNbx + "/"
                        If (b_GrpSve(GetDataFolder() + qGff, nGrpPrc, nGrpFilS, nRetErr, qRetErr)) Then
                        Else
                            bRet = True
                        End If
                        ' The upload runs only when the local save succeeded, so the server never
                        ' gets a group file that failed to save.
                        If (bRet) Then Else If (bSky_UplGrp(qFar, GetDataFolder(), qGff, nRetErr, qRetErr)) Then Else bRet = True
                    Case Else
                        If (b_GrpSve(GetDataFolder() + qGff, nGrpPrc, nGrpFilS, nRetErr, qRetErr)) Then Else bRet = True
                End Select
                If (bRet) Then
                    'グループ保存失敗
                    q0Msg = "グループ保存でエラーがありました。" + vbCrLf + vbCrLf _
                            + "エラー内容(" + nRetErr.ToString + ")： " + qRetErr + vbCrLf + vbCrLf _
                            + "お手数ですが『顧客番７』を終了し、エラー内容のご対応後 再起動していただけますようお願い申しあげます。"
                    q0Ttl = "■ グループ保存エラー ■"
                    n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                    qRet = "sve"
                End If

            Case "lod"
                Select Case o0App.nKndEdi
                    Case 2
                        qFar = o0SksA(o0App.nSvrNbr).qFtpSkyDat + o0App.qNbx + "/"
                        If (bSky_DwlGrp(qFar, GetDataFolder(), qGff, nErr, qErr)) Then Else bRet = True
                    Case Else
                        If (b_GrpLod(GetDataFolder() + qGff, False, nErr, qErr)) Then Else bRet = True
                End Select
                If (bRet) Then
                    'グループファイル読込失敗
                    q0Msg = "グループ読込でエラーがありました。" + vbCrLf + vbCrLf + "エラー内容(" + nErr.ToString + ")： " + qErr + vbCrLf + vbCrLf _
                            + "お手数ですが『顧客番７』を終了し、エラー内容のご対応後 再起動していただけますようお願い申しあげます。"
                    q0Ttl = "■ グループ読込エラー ■"
                    n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                    qRet = "lod"
                End If
        End Select

        SaveOrLoadGroup = qRet
    End Function
End Module
