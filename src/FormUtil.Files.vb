Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports ICSharpCode.SharpZipLib.Zip

' ファイル・フォルダー、グループファイル、パスワード付きZip の共通関数
' パスは「\」でも「/」でも受け、フレームワークへは OS の区切り文字で渡す（qZzf2_PthOs）
Partial Module FormUtil

    '***************************************************************
    '　処理　：テンポラリーフォルダー削除（エラーは無視）
    '***************************************************************
    Public Sub a_DelTmp(qFol As String)
        ' Deletes the folder with all its contents; any failure is swallowed, so the caller cannot
        ' tell whether it is gone.
        Try
            If Directory.Exists(qZzf2_PthOs(qFol)) Then Directory.Delete(qZzf2_PthOs(qFol), True)
        Catch ex As Exception
        End Try
    End Sub

    '***************************************************************
    '　処理　：フォルダーを削除して作り直す（空にする、エラーは無視）
    '***************************************************************
    Public Sub a_FolDelMak(qFol As String)
        ' If the delete failed, CreateDirectory still succeeds on the existing folder, so the
        ' folder may keep its old files.
        a_DelTmp(qFol)
        Try
            Directory.CreateDirectory(qZzf2_PthOs(qFol))
        Catch ex As Exception
        End Try
    End Sub

    '***************************************************************
    '　処理　：パスワード付きZip 展開
    '　引数　：nKnd = 1（qZipA(1～) の各Zipファイル）
    '　　　　：qFol = 展開先フォルダー（ファイル名のみで上書き展開）
    '***************************************************************
    Public Function bXc1_ZipFilExp(nKnd As Integer, qZipA As String(), qFol As String, qPwd As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim n As Integer = 0
        Dim qDst As String = ""

        Try
            ' Index 0 of qZipA is never read, and empty or Nothing entries are skipped.
            For n = 1 To UBound(qZipA)
                If String.IsNullOrEmpty(qZipA(n)) Then Continue For
                Using oZip As New ZipFile(qZzf2_PthOs(qZipA(n)))
                    ' The password is only set when given, so unencrypted archives open with an
                    ' empty qPwd.
                    If qPwd <> "" Then oZip.Password = qPwd
                    For Each oEnt As ZipEntry In oZip
                        ' Folder entries are skipped; they would create nothing because paths are
                        ' flattened below.
                        If Not oEnt.IsFile Then Continue For
                        ' Only the entry's file name is kept, so e.g. a/b/list.txt lands as
                        ' qFol\list.txt; same-named files from different folders or archives
                        ' overwrite each other, the last one winning, and File.Create replaces any
                        ' existing file.
                        qDst = qZzf2_PthOs(q_AddYen(qFol) & Path.GetFileName(qZzf2_PthOs(oEnt.Name)))
                        Using oInp As Stream = oZip.GetInputStream(oEnt), oOut As FileStream = File.Create(qDst)
                            oInp.CopyTo(oOut)
                        End Using
                        ' The extracted file gets the entry's stored timestamp instead of the
                        ' extraction time.
                        File.SetLastWriteTime(qDst, oEnt.DateTime)
                    Next
                End Using
            Next
            ' Reached only when every archive was read; an exception stops the loop, leaving files
            ' already extracted in place and returning False.
            bRet = True
        Catch ex As Exception
            ' Inside a Catch block VB fills Err from the caught exception, so its Number and
            ' Description go back to the caller.
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        bXc1_ZipFilExp = bRet
    End Function

    '***************************************************************
    '　処理　：パスワード付きZip 圧縮
    '　引数　：nKnd = 1（qZipA(1～) の各ファイルを1つのZipへ）
    '　　　　：qFol ＆ qFil ＆ ".zip" が作成するZip、qCmt = Zipコメント
    '***************************************************************
    Public Function bXc1_ZipFilPak(nKnd As Integer, qZipA As String(), qFol As String, qPwd As String, qFil As String, qCmt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim n As Integer = 0
        Dim qSrc As String = ""

        Try
            ' Creates qFol & qFil & ".zip", replacing an existing file; disposing the stream at
            ' End Using finishes the archive and closes the file.
            Using oZip As New ZipOutputStream(File.Create(qZzf2_PthOs(q_AddYen(qFol) & qFil & ".zip")))
                ' Password and comment are only applied when non-empty.
                If qPwd <> "" Then oZip.Password = qPwd
                If qCmt <> "" Then oZip.SetComment(qCmt)
                ' As in extraction, entries start at index 1 and empty ones are skipped.
                For n = 1 To UBound(qZipA)
                    If String.IsNullOrEmpty(qZipA(n)) Then Continue For
                    qSrc = qZzf2_PthOs(qZipA(n))
                    ' Entries store only the file name, so the archive is flat; each entry keeps
                    ' the source's last write time.
                    Dim oEnt As New ZipEntry(Path.GetFileName(qSrc))
                    oEnt.DateTime = File.GetLastWriteTime(qSrc)
                    Using oInp As FileStream = File.OpenRead(qSrc)
                        ' The size is set before PutNextEntry so the entry header is written with
                        ' the known length.
                        oEnt.Size = oInp.Length
                        oZip.PutNextEntry(oEnt)
                        oInp.CopyTo(oZip)
                    End Using
                    ' Each entry is closed before the next one is started.
                    oZip.CloseEntry()
                Next
            End Using
            ' Set after End Using, so a failure while finishing the archive also returns False.
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        bXc1_ZipFilPak = bRet
    End Function

    '***************************************************************
    '　処理　：ファイルを開くダイアログ　キャンセルは False
    '　引数　：nKnd = 21 画像ファイル（qFlt "" の時のフィルター）
    '　　　　：bMul = 複数選択（qRetFil はタブ区切り）
    '***************************************************************
    Public Function b_DiaFilOpn(nKnd As Integer, qFol As String, qFlt As String, ByRef qRetFil As String, bMul As Boolean, qTtl As String) As Boolean
        Dim bRet As Boolean = False

        ' nKnd only matters when no filter is passed; 21 gives the image filter, anything else all
        ' files.
        If qFlt = "" Then
            Select Case nKnd
                Case 21
                    qFlt = "画像ファイル|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff|すべてのファイル|*.*"
                Case Else
                    qFlt = "すべてのファイル|*.*"
            End Select
        End If

        Using oDia As New OpenFileDialog
            With oDia
                .Filter = qFlt
                .Multiselect = bMul
                If qTtl <> "" Then .Title = qTtl
                If qFol <> "" Then .InitialDirectory = qZzf2_PthOs(qFol)
                ' On Cancel qRetFil is left as it was and False is returned.
                If .ShowDialog() = DialogResult.OK Then
                    ' One file gives its full path alone; several give full paths joined with
                    ' tabs.
                    qRetFil = String.Join(vbTab, .FileNames)
                    bRet = True
                End If
            End With
        End Using

        b_DiaFilOpn = bRet
    End Function

    '***************************************************************
    '　処理　：ファイル（フォルダー）の有無　bRetExs = 有無
    '***************************************************************
    Public Function b_Dir1(qPth As String, ByRef bRetExs As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' bRetExs is True for a file or a folder; an empty path gives False without touching
            ' the disk. The return value only reports an exception, not whether the path exists.
            bRetExs = False
            If qPth <> "" Then
                bRetExs = File.Exists(qZzf2_PthOs(qPth)) OrElse Directory.Exists(qZzf2_PthOs(qPth))
            End If
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_Dir1 = bRet
    End Function

    '***************************************************************
    '　処理　：ワイルドカード（フォルダー＋"kob7x*.*" 等）に合うファイル数
    '***************************************************************
    Public Function b_Dir2(qPtn As String, ByRef nRetCnt As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim qFilA As String() = Nothing
        ' Counts through b_Dir3 and discards the list it builds.
        b_Dir2 = b_Dir3(qPtn, nRetCnt, qFilA, nRetErr, qRetErr)
    End Function

    '***************************************************************
    '　処理　：ワイルドカードに合うファイル一覧
    '　　　　　qRetFilA(1～nRetFilS) = フルパス（フォルダーが無い時は 0件）
    '***************************************************************
    Public Function b_Dir3(qPtn As String, ByRef nRetFilS As Integer, ByRef qRetFilA As String(), ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim qFol As String = ""
        Dim qLst As New List(Of String)

        Try
            ' A pattern without a folder part searches the current folder.
            qFol = Path.GetDirectoryName(qZzf2_PthOs(qPtn))
            If qFol = "" Then qFol = "."
            ' A missing folder yields zero files rather than an error.
            If Directory.Exists(qFol) Then
                qLst.AddRange(qZzf2_FilWil(qFol, Path.GetFileName(qZzf2_PthOs(qPtn))))
            End If
            nRetFilS = qLst.Count
            ' A blank is put at index 0 so results are 1-based: two matches give an array of
            ' length 3 with paths in (1) and (2) and nRetFilS = 2.
            qLst.Insert(0, "")
            qRetFilA = qLst.ToArray()
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_Dir3 = bRet
    End Function

    '***************************************************************
    '　処理　：ファイルコピー　bOvr = 上書き
    '***************************************************************
    Public Function b_FilCpy(bOvr As Boolean, qSrc As String, qDst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' With bOvr False an existing destination makes File.Copy throw, so False is returned.
            File.Copy(qZzf2_PthOs(qSrc), qZzf2_PthOs(qDst), bOvr)
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilCpy = bRet
    End Function

    '***************************************************************
    '　処理　：qFol 内のワイルドカード qPtn に合うファイルを qDstFol へコピー
    '***************************************************************
    Public Function b_FilCpyWil(bOvr As Boolean, qFol As String, qPtn As String, qDstFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' Matches come from the source folder only, not subfolders; the destination folder
            ' must already exist, and the first failing copy stops the loop, leaving earlier
            ' copies in place.
            For Each qSrc As String In qZzf2_FilWil(qZzf2_PthOs(qFol), qPtn)
                File.Copy(qSrc, Path.Combine(qZzf2_PthOs(qDstFol), Path.GetFileName(qSrc)), bOvr)
            Next
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilCpyWil = bRet
    End Function

    '***************************************************************
    '　処理　：ファイル削除（無いファイルはそのまま成功）
    '***************************************************************
    Public Function b_FilDel(qPthFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' File.Delete does not throw for a missing file, but does for a missing folder in the
            ' path.
            File.Delete(qZzf2_PthOs(qPthFil))
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilDel = bRet
    End Function

    '***************************************************************
    '　処理　：テキストファイル読込（b_FilDioO の書いたもの）
    '　　　　　UTF-8 として読めなければ Shift_JIS（旧版のファイル）
    '***************************************************************
    Public Function b_FilDioI(qPthFil As String, ByRef qRetTxt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim yByt As Byte() = Nothing

        Try
            ' Reads raw bytes first so the encoding can be chosen afterwards.
            yByt = File.ReadAllBytes(qZzf2_PthOs(qPthFil))
            Try
                ' The strict decoder (throwOnInvalid True) raises DecoderFallbackException on any
                ' invalid byte sequence, which triggers the Shift_JIS fallback; a leading BOM is
                ' decoded as U+FEFF and removed here.
                qRetTxt = New UTF8Encoding(False, True).GetString(yByt).TrimStart(ChrW(&HFEFF))
            Catch ex As DecoderFallbackException
                ' Pure ASCII files are valid UTF-8 and never reach this line.
                qRetTxt = Encoding.GetEncoding("shift_jis").GetString(yByt)
            End Try
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilDioI = bRet
    End Function

    '***************************************************************
    '　処理　：テキストファイル書込（UTF-8、qTxt をそのまま）
    '***************************************************************
    Public Function b_FilDioO(qPthFil As String, qTxt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' Encoding.UTF8 writes a byte order mark, which b_FilDioI strips on reading; an
            ' existing file is replaced.
            File.WriteAllText(qZzf2_PthOs(qPthFil), qTxt, Encoding.UTF8)
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilDioO = bRet
    End Function

    '***************************************************************
    '　処理　：パスの分割
    '　　　　　qRetFol = フォルダー（末尾に区切り）、qRetFil = ファイル名（拡張子付）
    '　　　　　qRetNme = ファイル名（拡張子無）、qRetExt = 拡張子（"." 無）
    '***************************************************************
    Public Function b_FilDiv(qPthFil As String, ByRef qRetFol As String, ByRef qRetFil As String, ByRef qRetNme As String, ByRef qRetExt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim qPth As String = ""

        Try
            qPth = qZzf2_PthOs(qPthFil)
            ' Example on Windows: 「C:/data/archive.tar.gz」 gives qRetFol 「C:\data\」, qRetFil
            ' 「archive.tar.gz」, qRetNme 「archive.tar」 and qRetExt 「gz」; a bare file name gives an
            ' empty qRetFol because q_AddYen returns "" for an empty folder.
            qRetFol = q_AddYen(Path.GetDirectoryName(qPth))
            qRetFil = Path.GetFileName(qPth)
            qRetNme = Path.GetFileNameWithoutExtension(qPth)
            qRetExt = Path.GetExtension(qPth).TrimStart("."c)
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilDiv = bRet
    End Function

    '***************************************************************
    '　処理　：ファイル移動（移動先に有れば置き換え）
    '***************************************************************
    Public Function b_FilMve(qSrc As String, qDst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' The source is checked first so a missing source fails before the destination is
            ' deleted.
            If Not File.Exists(qZzf2_PthOs(qSrc)) Then Throw New FileNotFoundException("ファイルが見つかりません。", qSrc)
            ' File.Move with two arguments does not overwrite, so an existing destination is
            ' removed first; deleting a missing one does nothing.
            File.Delete(qZzf2_PthOs(qDst))
            File.Move(qZzf2_PthOs(qSrc), qZzf2_PthOs(qDst))
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FilMve = bRet
    End Function

    '***************************************************************
    '　処理　：フォルダー削除（中身ごと、無いフォルダーはそのまま成功）
    '***************************************************************
    Public Function b_FolDel(qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' Checking existence first makes a missing folder a success instead of an exception.
            If Directory.Exists(qZzf2_PthOs(qFol)) Then Directory.Delete(qZzf2_PthOs(qFol), True)
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FolDel = bRet
    End Function

    '***************************************************************
    '　処理　：フォルダー作成（有ればそのまま成功）
    '***************************************************************
    Public Function b_FolMak(qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False

        Try
            ' CreateDirectory also creates missing parent folders and does nothing if the folder
            ' exists.
            Directory.CreateDirectory(qZzf2_PthOs(qFol))
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_FolMak = bRet
    End Function

    '***************************************************************
    '　処理　：グループファイル（kob7x.grp）読込 → o0GrpA(1～999)
    '　　　　　1行1グループ： nCla ⇥ qCla ⇥ qGrp ⇥ nFilS ⇥ CRLF
    '　引数　：bMsg = エラー時にメッセージ表示
    '***************************************************************
    Public Function b_GrpLod(qPthFil As String, bMsg As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        Dim qTxt As String = ""
        Dim qRowA As String()
        Dim qColA As String()
        Dim nRow As Integer = 0

        ' Read through b_FilDioI, so both UTF-8 and Shift_JIS files load.
        If b_FilDioI(qPthFil, qTxt, nRetErr, qRetErr) Then
            ' Both CRLF and LF line ends are accepted.
            qRowA = qTxt.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            ' Line n goes to o0GrpA(n), so a line's position is its group number; lines after the
            ' 999th are ignored.
            For nRow = 1 To Math.Min(999, qRowA.Length)
                ' Blank lines, such as the one after a final CRLF, are skipped and leave that
                ' o0GrpA entry as it was, since entries are not cleared before loading.
                If qRowA(nRow - 1) = "" Then Continue For
                ' Three tabs are appended so at least four columns exist, e.g. 「3⇥A」 splits into
                ' 「3」, 「A」 and empty strings.
                qColA = (qRowA(nRow - 1) & vbTab & vbTab & vbTab).Split(vbTab)
                With o0GrpA(nRow)
                    ' Val reads leading digits and gives 0 for empty or non-numeric text.
                    .nCla = CInt(Val(qColA(0)))
                    .qCla = qColA(1)
                    .qGrp = qColA(2)
                    .nFilS = CInt(Val(qColA(3)))
                End With
            Next
            bRet = True
        ElseIf bMsg Then
            q0Msg = "グループ読込でエラーがありました。" & vbCrLf & vbCrLf & "エラー内容(" & nRetErr.ToString & ")： " & qRetErr
            q0Ttl = "■ グループ読込エラー ■"
            n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
        End If

        b_GrpLod = bRet
    End Function

    '***************************************************************
    '　処理　：グループファイル（kob7x.grp）保存 ← o0GrpA(1～999)
    '　引数　：nGrp ≧ 1 なら先に o0GrpA(nGrp).nFilS = nRetFilS（0 は件数設定なし）
    '***************************************************************
    Public Function b_GrpSve(qPthFil As String, nGrp As Integer, ByRef nRetFilS As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim oTxt As New StringBuilder
        Dim nRow As Integer = 0

        ' An out-of-range nGrp, including 0, skips the count update; nRetFilS is only read.
        If nGrp >= 1 AndAlso nGrp <= 999 Then o0GrpA(nGrp).nFilS = nRetFilS

        ' All 999 rows are written, unset ones as 「0⇥⇥⇥0⇥」, so the file keeps its row-to-group
        ' mapping and reloads those rows as zero entries; the trailing tab forms a fifth column
        ' that b_GrpLod ignores.
        For nRow = 1 To 999
            With o0GrpA(nRow)
                oTxt.Append(.nCla.ToString & vbTab & .qCla & vbTab & .qGrp & vbTab & .nFilS.ToString & vbTab & vbCrLf)
            End With
        Next

        b_GrpSve = b_FilDioO(qPthFil, oTxt.ToString, nRetErr, qRetErr)
    End Function

    '***************************************************************
    '　処理　：画像を縮小して PNG で保存（写真セル用）
    '　引数　：nKnd = 長辺の最大ピクセル 2^(nKnd+2)（7 = 512）、小さい画像は等倍
    '***************************************************************
    Public Function b_ImgChgSiz(nKnd As Integer, qSrc As String, qDst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Dim bRet As Boolean = False
        ' nKnd is clamped to 1–10, so the longest side is limited to 8–4096 pixels; e.g. nKnd 5
        ' gives 2^7 = 128.
        Dim nMax As Integer = CInt(2 ^ (Math.Max(1, Math.Min(10, nKnd)) + 2))
        Dim dRat As Double = 1
        Dim nWid As Integer = 0
        Dim nHei As Integer = 0

        Try
            ' Loading from an in-memory copy keeps the source file closed while the image is in
            ' use, so qDst may be the same path as qSrc.
            Using oStm As New MemoryStream(File.ReadAllBytes(qZzf2_PthOs(qSrc))), oImg As Image = Image.FromStream(oStm)
                ' The ratio is capped at 1 so small images are not enlarged; e.g. 2000×1000 with a
                ' 512 limit gives 0.256 and 512×256.
                dRat = Math.Min(1.0, nMax / Math.Max(oImg.Width, oImg.Height))
                ' At least 1 pixel is kept because a Bitmap cannot have zero width or height,
                ' which a very thin image could otherwise produce.
                nWid = Math.Max(1, CInt(oImg.Width * dRat))
                nHei = Math.Max(1, CInt(oImg.Height * dRat))
                Using oBmp As New Bitmap(nWid, nHei)
                    Using oGra As Graphics = Graphics.FromImage(oBmp)
                        ' High-quality bicubic interpolation gives smoother downscaling than the
                        ' default mode.
                        oGra.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        oGra.DrawImage(oImg, 0, 0, nWid, nHei)
                    End Using
                    ' Always saved as PNG, whatever extension qDst has.
                    oBmp.Save(qZzf2_PthOs(qDst), Imaging.ImageFormat.Png)
                End Using
            End Using
            bRet = True
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
        End Try

        b_ImgChgSiz = bRet
    End Function

    '***************************************************************
    '　処理　：末尾に区切り（Yen）が無ければ付ける
    '***************************************************************
    Public Function q_AddYen(qPth As String) As String
        ' Empty or Nothing gives "" rather than a lone separator, so a missing folder does not
        ' turn into the root.
        If String.IsNullOrEmpty(qPth) Then Return ""
        ' Either separator counts as present, so mixed paths are not given a second one.
        If qPth.EndsWith("\") OrElse qPth.EndsWith("/") Then Return qPth
        Return qPth & Path.DirectorySeparatorChar
    End Function

    '***************************************************************
    '　処理　：プログラムのフォルダー　bYen = 末尾に区切りを付ける
    '***************************************************************
    Public Function q_AppPth(bYen As Boolean) As String
        ' The folder of the running assembly's file, not the current working folder.
        Dim qRet As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        If bYen Then qRet = q_AddYen(qRet)
        Return qRet
    End Function

    '***************************************************************
    '　処理　：条件検索パターンファイル名（プログラムのフォルダー内）
    '***************************************************************
    Public Function q_FilNmePtn(nPtn As Integer) As String
        Return "kob7x.p" & q_StrRit((100 + nPtn).ToString, 2, 0)
    End Function

    '***************************************************************
    '　処理　：フォルダー参照ダイアログ　キャンセルは ""
    '　引数　：qPth = 初期フォルダー、bNew = 新しいフォルダー作成ボタン
    '***************************************************************
    Public Function q_FolRef(qMsg As String, qPth As String, bNew As Boolean) As String
        Dim qRet As String = ""

        Using oDia As New FolderBrowserDialog
            With oDia
                .Description = qMsg
                .ShowNewFolderButton = bNew
                If qPth <> "" Then .SelectedPath = qZzf2_PthOs(qPth)
                If .ShowDialog() = DialogResult.OK Then qRet = .SelectedPath
            End With
        End Using

        Return qRet
    End Function

    ' 「\」「/」を OS の区切り文字へ
    Private Function qZzf2_PthOs(qPth As String) As String
        ' Nothing becomes "" so framework calls never receive Nothing from this helper; e.g. on
        ' Windows 「data/sub\x.txt」 becomes 「data\sub\x.txt」.
        If qPth Is Nothing Then Return ""
        Return qPth.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
    End Function

    ' フォルダー内でワイルドカード（* ?、大文字小文字同一、"*.*" は拡張子無しも）に合うファイル（名前順）
    Private Function qZzf2_FilWil(qFol As String, qPtn As String) As String()
        ' Regex.Escape turns * and ? into \* and \?, which are then replaced by .* and .; e.g.
        ' 「kob7x*.*」 becomes 「^kob7x.*\..*$」.
        Dim qRgx As String = "^" & Regex.Escape(qPtn).Replace("\*", ".*").Replace("\?", ".") & "$"
        ' A trailing 「\..*$」 (from *.*) becomes 「(\..*)?$」, so names without an extension, such as
        ' 「kob7x」, also match.
        If qRgx.EndsWith("\..*$") Then qRgx = qRgx.Substring(0, qRgx.Length - 5) & "(\..*)?$"
        ' Only the folder itself is listed, not subfolders; matching ignores case and the result
        ' is sorted ordinally, so uppercase names come before lowercase.
        Return Directory.GetFiles(qFol).Where(Function(q) Regex.IsMatch(Path.GetFileName(q), qRgx, RegexOptions.IgnoreCase)).OrderBy(Function(q) q, StringComparer.Ordinal).ToArray()
    End Function

End Module
