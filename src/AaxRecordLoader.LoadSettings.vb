' Loads the program's stored settings into shared module-level structures: the header row and the
' options row from one database file, a per-PC text file, and one master-kind row. Each loader
' returns True on success and False on failure, and hands back an error number and description
' through its ByRef arguments. The three database loaders follow the same pattern: build the path,
' open the connection through bMdb_Open, read at most one row, then close through bMdb_Close.
' LoadMaster reads MasterData.Kind as its query key, so Kind must be set before it is called, and
' LoadLocal also copies the passive flag into b0Passive.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Partial Friend Module AaxRecordLoader

#Region "///// ﾌｧｲﾙ呼込 /////"

    ''' <summary>
    ''' Fills Header from the single TblHed row whose key is the fixed sixteen-character id, and
    ''' returns True only if the open, the read and the close all succeed.
    ''' </summary>
    Private Function LoadHeader(Optional ByRef nRetErr As Integer = 0,
                                Optional ByRef qRetErr As String = "") As Boolean
        ' The result starts as False, so every early Exit Function reports failure; only reaching
        ' the last line sets True.
        LoadHeader = False

        Dim qDb0Pth As String = ""
        Dim qSql As String = ""
        ' The database path is the data folder joined to the name GetFileName gives for "bas";
        ' LoadIni and LoadMaster build the same path.
        qDb0Pth = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", 0, 0)
        ' The connection is created before the Try so the Catch block can still close it.
        Dim cn As New OleDbConnection
        Try
            qSql = "SELECT * FROM TblHed" _
                 & " WHERE [qIdz]='1000000000000000';"

            Dim cm As New OleDbCommand
            Dim dr As OleDbDataReader = Nothing
            ' If the open fails, the same ByRef error arguments are passed on to bMdb_Open, and
            ' the function returns False without running the query.
            If bMdb_Open(cn, qDb0Pth, "<DB_PASSWORD>", nRetErr, qRetErr) = False Then Exit Function
            With cm
                .Connection = cn
                .CommandText = qSql
                .CommandType = CommandType.Text
                dr = .ExecuteReader
            End With
            ' Only the first row is read; if no row matches, Header keeps whatever it held before
            ' and the function still returns True.
            If dr.Read() Then
                With Header
                    ' --- 入力 ---
                    ' 補助票
                    .qClpStrUse = CStr(dr.Item("qClpStrUse"))
                    .qClpStrNme = CStr(dr.Item("qClpStrNme"))
                    .qClpStrIme = CStr(dr.Item("qClpStrIme"))
                    .qClpDteUse = CStr(dr.Item("qClpDteUse"))
                    .ClipboardDateName = CStr(dr.Item("qClpDteNme"))
                    .qClpNumUse = CStr(dr.Item("qClpNumUse"))
                    .ClipboardAmountName = CStr(dr.Item("qClpNumNme"))
                    .ClipboardAmountKind = CStr(dr.Item("qClpNumKta"))
                    .ClipboardAmountComma = CStr(dr.Item("qClpNumCma"))
                    .qClpChkUse = CStr(dr.Item("qClpChkUse"))
                    .ClipboardFlagName = CStr(dr.Item("qClpChkNme"))
                    ' 履歴票
                    .bUseHstRowS = CBool(dr.Item("bUseHstRowS"))
                    .bUseHstChkS = CBool(dr.Item("bUseHstChkS"))
                    .bUseHstDteLast = CBool(dr.Item("bUseHstDteLast"))
                    .bUseHstSum = CBool(dr.Item("bUseHstSum"))
                    .qHstRowS = CStr(dr.Item("qHstRowS"))
                    .HistoryFlagCount = CStr(dr.Item("qHstChkS"))
                    .qHstDteLast = CStr(dr.Item("qHstDteLast"))
                    .qHstSum = CStr(dr.Item("qHstSum"))
                    .Extra1 = CStr(dr.Item("qExt1"))
                    .Extra2 = CStr(dr.Item("qExt2"))
                    .Extra3 = CStr(dr.Item("qExt3"))
                    ' TblHedを更新済
                    .bUseUpd = CBool(dr.Item("bUseUpd"))
                    .Update = CStr(dr.Item("qUpd"))
                    .Extra4 = CStr(dr.Item("qExt4"))
                    .Extra5 = CStr(dr.Item("qExt5"))
                    .Extra6 = CStr(dr.Item("qExt6"))
                    ' 集計
                    .bUseAahChk = CBool(dr.Item("bUseAahChk"))
                    .bUseAahDte = CBool(dr.Item("bUseAahDte"))
                    .bUseAahStr1 = CBool(dr.Item("bUseAahStr1"))
                    .bUseAahStr2 = CBool(dr.Item("bUseAahStr2"))
                    .bUseAahStr3 = CBool(dr.Item("bUseAahStr3"))
                    .bUseAahStr4 = CBool(dr.Item("bUseAahStr4"))
                    .bUseAahNum = CBool(dr.Item("bUseAahNum"))
                    .bUseAahSum = CBool(dr.Item("bUseAahSum"))
                    .SummaryFlag = CStr(dr.Item("qAahChk"))
                    .SummaryDate = CStr(dr.Item("qAahDte"))
                    .SummaryText1 = CStr(dr.Item("qAahStr1"))
                    .SummaryText2 = CStr(dr.Item("qAahStr2"))
                    .SummaryText3 = CStr(dr.Item("qAahStr3"))
                    .SummaryText4 = CStr(dr.Item("qAahStr4"))
                    .SummaryAmount = CStr(dr.Item("qAahNum"))
                    .SummaryTotalText = CStr(dr.Item("qAahSum"))
                    .bImeAahStr1 = CBool(dr.Item("bImeAahStr1"))
                    .bImeAahStr2 = CBool(dr.Item("bImeAahStr2"))
                    .bImeAahStr3 = CBool(dr.Item("bImeAahStr3"))
                    .bImeAahStr4 = CBool(dr.Item("bImeAahStr4"))
                    ' Kind columns are read as integers here, while the Clipboard section above
                    ' stores its kind and comma values as strings.
                    .SummaryAmountKind = CInt(dr.Item("nKtaAahNum"))
                    .SummaryTotalKind = CInt(dr.Item("nKtaAahSum"))
                    .SummaryAmountComma = CBool(dr.Item("bCmaAahNum"))
                    .SummaryTotalComma = CBool(dr.Item("bCmaAahSum"))
                    ' 補助出力
                    .bUseXpdRow = CBool(dr.Item("bUseXpdRow"))
                    .bUseXpdStr = CBool(dr.Item("bUseXpdStr"))
                    .bUseXpdDte = CBool(dr.Item("bUseXpdDte"))
                    .bUseXpdNum = CBool(dr.Item("bUseXpdNum"))
                    .bUseXpdChk = CBool(dr.Item("bUseXpdChk"))
                    .qXpdStr = CStr(dr.Item("qXpdStr"))
                    .ExpandDate = CStr(dr.Item("qXpdDte"))
                    .ExpandAmount = CStr(dr.Item("qXpdNum"))
                    .ExpandFlag = CStr(dr.Item("qXpdChk"))
                    .bImeXpdStr = CBool(dr.Item("bImeXpdStr"))
                    .nKtaXpdNum = CInt(dr.Item("nKtaXpdNum"))
                    .bCmaXpdNum = CBool(dr.Item("bCmaXpdNum"))
                    .ClipboardExpand = CStr(dr.Item("qClpXpd"))
                    ' --- 機能via存在 ---
                    .nHedNot = CInt(dr.Item("nHedNot"))                     ' 全商品
                    .HeaderBarcode = CInt(dr.Item("nHedBcd"))               ' ﾊﾞｰｺｰﾄﾞ関連
                    .HeaderZipCode1 = CInt(dr.Item("nHedZipZ1"))            ' 郵便番号
                    .HeaderAddressZip1 = CInt(dr.Item("nHedAdrZ1"))         ' 住所↑
                    .HeaderAddress2 = CInt(dr.Item("nHedAdr2"))             ' 住所2
                    .HeaderAddress3 = CInt(dr.Item("nHedAdr3"))             ' 住所3
                    .HeaderZipCode2 = CInt(dr.Item("nHedZipZ2"))            ' 〒↓
                    .HeaderAddressZip2 = CInt(dr.Item("nHedAdrZ2"))         ' 住所↓
                    .HeaderName1 = CInt(dr.Item("nHedNme1"))                ' 氏名1 情報漏洩
                    .HeaderName2 = CInt(dr.Item("nHedNme2"))                ' 氏名2  該当項目を
                    .HeaderName3 = CInt(dr.Item("nHedNme3"))                ' 氏名3   キーボード/U
                    .HeaderMail = CInt(dr.Item("nHedMal"))                  ' ﾒｰﾙ     操作入力不要
                    .nHedUrl = CInt(dr.Item("nHedUrl"))                     ' URL     （自動入力）
                    .HeaderPhone = CInt(dr.Item("nHedTel"))                 ' 電話
                    .HeaderSchedule = CInt(dr.Item("nHedSkd"))              ' 作成日
                    .nHedAge = CInt(dr.Item("nHedAge"))                     ' 年齢
                    .nHedYearS = CInt(dr.Item("nHedYearS"))                 ' 経過年
                    ' --- via内部用 ---
                    .ExtraFlag = CBool(dr.Item("bExtX"))                    ' 拡張
                    .ExtraCount = CInt(dr.Item("nExtX"))
                    ' The extra amount is read as Decimal, so a fractional value in the column
                    ' keeps its exact digits.
                    .ExtraAmount = CDec(dr.Item("jExtX"))
                    .ExtraText = CStr(dr.Item("qExt"))
                    .SpareExtraText = CStr(dr.Item("qExtX"))
                    .UpdateDateNumber = CInt(dr.Item("nUpdDte"))            ' 更新日付
                    .UpdateTimeNumber = CInt(dr.Item("nUpdTme"))            ' 時間
                End With
            End If
            dr.Close()
            cm.Dispose()
            ' A failed close still returns False, even though Header has already been fully
            ' assigned.
            If bMdb_Close(cn, nRetErr, qRetErr) = False Then Exit Function
        Catch Exc As Exception
            ' Inside a Catch the Err object reflects the caught exception, so its Number and
            ' Description are what the caller receives.
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            cn.Close()
            Exit Function
        End Try
        LoadHeader = True
    End Function

    ''' <summary>
    ''' Fills IniData from the TblIni row with the same fixed key, using the same open, read and
    ''' close pattern as LoadHeader.
    ''' </summary>
    Private Function LoadIni(Optional ByRef nRetErr As Integer = 0,
                             Optional ByRef qRetErr As String = "") As Boolean
        LoadIni = False

        Dim qDb0Pth As String = ""
        Dim qSql As String = ""
        qDb0Pth = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", 0, 0)
        Dim cn As New OleDbConnection
        Try
            qSql = "SELECT * FROM TblIni" _
               & " WHERE [qIdz]='1000000000000000';"


            Dim cm As New OleDbCommand
            Dim dr As OleDbDataReader = Nothing

            If bMdb_Open(cn, qDb0Pth, "<DB_PASSWORD>", nRetErr, qRetErr) = False Then Exit Function
            With cm
                .Connection = cn
                .CommandText = qSql
                .CommandType = CommandType.Text
                dr = .ExecuteReader
            End With
            If dr.Read() Then
                With IniData
                    .ComboStartAax = CInt(dr.Item("nCboSttAax"))
                    .nJumpAas = CInt(dr.Item("nJumpAas"))
                    ' A stored jump count of zero or less is replaced with a default; for example
                    ' 0 or -3 becomes 5, so later code never steps by a non-positive amount.
                    If .nJumpAas <= 0 Then
                        .nJumpAas = 5
                    End If
                    .nJumpPrv = CInt(dr.Item("nJumpPrv"))
                    ' The same guard gives a default of 2 to the preview jump; for example a
                    ' stored 0 becomes 2.
                    If .nJumpPrv <= 0 Then
                        .nJumpPrv = 2
                    End If
                    .nAasFixColS = CInt(dr.Item("nAasFixColS"))
                    .CheckFindImmediate = CBool(dr.Item("bChkFndIme"))
                    .CheckFindFuzzy = CBool(dr.Item("bChkFndFzy"))
                    .CheckImportFuzzy = CBool(dr.Item("bChkIpfFzy"))
                    .CheckImportAab = CBool(dr.Item("bChkIpfAab"))
                    .ComboBarcode = CInt(dr.Item("nCboBcd"))
                    .nBcfLen = CInt(dr.Item("nBcfLen"))
                    .CheckBarcodeCd = CBool(dr.Item("bChkBcdCD"))
                    .ComboBarcodeEdit = CInt(dr.Item("nCboBcfEdt"))
                    .CheckBarcodeAab = CBool(dr.Item("bChkBcfAab"))
                    .CheckAasHistory = CBool(dr.Item("bChkAasHis"))
                    .CheckAasUpdate = CBool(dr.Item("bChkAasUpd"))
                    .bChkZipPrf = CBool(dr.Item("bChkZipPrf"))
                    .bChkZipWid = CBool(dr.Item("bChkZipWid"))
                    .bChkMovTab = CBool(dr.Item("bChkMovTab"))
                    .CheckMoveEnter = CBool(dr.Item("bChkMovEnt"))
                    .nSkdDayS = CInt(dr.Item("nSkdDayS"))
                    .nCboImgMod = CInt(dr.Item("nCboImgMod"))
                    ' TrimEnd removes trailing whitespace from the stored text, so "abc   " is
                    ' kept as "abc".
                    .InvoiceCopy1 = CStr(dr.Item("qSirCop1")).TrimEnd()
                    .InvoiceCopy2 = CStr(dr.Item("qSirCop2")).TrimEnd()
                    .InvoiceCopy3 = CStr(dr.Item("qSirCop3")).TrimEnd()
                    .InvoicePeriod1 = CStr(dr.Item("qSirPer1")).TrimEnd()
                    .InvoicePeriod2 = CStr(dr.Item("qSirPer2")).TrimEnd()
                    .InvoicePeriod3 = CStr(dr.Item("qSirPer3")).TrimEnd()
                    .CheckDialogFinish = CBool(dr.Item("bChkDiaFin"))
                    .CheckConfirmDelete = CBool(dr.Item("bChkCnfDel"))
                    .MailAddress = CStr(dr.Item("qMlxMal")).TrimEnd()
                    .MailName = CStr(dr.Item("qMlxNme")).TrimEnd()
                    .MailTitle = CStr(dr.Item("qMlxTtl")).TrimEnd()
                    .CheckMailName = CBool(dr.Item("bChkMlxNme"))
                    .MailSmtpServer = CStr(dr.Item("qMlxSmtp")).TrimEnd()
                    .qMlxPort = CStr(dr.Item("qMlxPort")).TrimEnd()
                    .MailUser = CStr(dr.Item("qMlxUsr")).TrimEnd()
                    ' The stored password is passed through q_PwdDec after trimming, and the
                    ' result of that call is what IniData keeps.
                    .MailPassword = q_PwdDec(2, CStr(dr.Item("qMlxPwd")).TrimEnd(), False)
                    .CheckMailBcc = CBool(dr.Item("bChkMlxBcc"))
                    ' The body is not trimmed, unlike the other mail fields, so any trailing
                    ' spaces or line breaks in it are preserved.
                    .MailBody = CStr(dr.Item("qMlxBdy"))
                End With
            End If
            dr.Close()
            cm.Dispose()
            cm = Nothing
            If bMdb_Close(cn, nRetErr, qRetErr) = False Then Exit Function
        Catch Exc As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            cn.Close()
            Exit Function
        End Try
        LoadIni = True
    End Function

    ''' <summary>
    ''' Fills LocalData from a per-PC text file that holds one value per line. A missing file counts
    ''' as success.
    ''' </summary>
    Private Function LoadLocal(Optional ByRef nRetErr As Integer = 0,
                               Optional ByRef qRetErr As String = "") As Boolean
        LoadLocal = False

        Dim b_FilExs As Boolean
        Dim qLclPth As String
        Dim nAns As Integer = 0
        ' The file sits under the application path from q_AppPth(True), with the name GetFileName
        ' gives for "etc".
        qLclPth = q_AppPth(True) & ActionHelpers.GetFileName("etc", -1, 0)

        ' b_Dir1 reports through b_FilExs whether the file exists; if the check itself fails, the
        ' function returns False.
        If b_Dir1(qLclPth, b_FilExs, nRetErr, qRetErr) = False Then Exit Function
        If b_FilExs = False Then
            ' When the file is absent, LocalData is left untouched and b0Passive is not set, yet
            ' the function still succeeds.
            LoadLocal = True   ' 通常、初回実行時(鍵も無し、代入も無)
        Else
            Dim obj As StreamReader = Nothing
            Try                 ' 実存時、このファイルの構造が古い場合、例外と成り得る
                ' The file is decoded as Shift_JIS, so any text fields must be written back in the
                ' same encoding.
                obj = New StreamReader(qLclPth,
                                            Encoding.GetEncoding("shift_jis"))
                With LocalData
                    ' Values are matched purely by line position: each ReadLine takes the next
                    ' line, so adding, removing or reordering a field here must be mirrored
                    ' exactly in whatever writes this file.
                    .FolderPath = obj.ReadLine()
                    .FilePath = obj.ReadLine()
                    .CheckInvoiceCopy = CBool(obj.ReadLine())
                    .bChkPaper = CBool(obj.ReadLine())
                    .bChkPassive = CBool(obj.ReadLine())
                    .ComboBackup = CInt(obj.ReadLine())
                    .CheckSkyMdb = CBool(obj.ReadLine())
                    .CheckSkyTemplate = CBool(obj.ReadLine())
                    ' The five clipboard width values are kept as raw strings, with no conversion.
                    .ClipboardAasWidth = obj.ReadLine()
                    .ClipboardAabWidth = obj.ReadLine()
                    .ClipboardAahWidth = obj.ReadLine()
                    .ClipboardExpandWidth = obj.ReadLine()
                    .ClipboardMasWidth = obj.ReadLine()
                    .ImportHeader = CInt(obj.ReadLine())
                    .PrefixKind = CInt(obj.ReadLine())
                    .MasterFuzzy = CBool(obj.ReadLine())
                    .MasterLearn = CBool(obj.ReadLine())
                    .bMasDel = CBool(obj.ReadLine())
                    .ComboMarkField = CInt(obj.ReadLine())
                    .ComboMarkDate = CInt(obj.ReadLine())
                    .bAddHed = CBool(obj.ReadLine())
                    .bExpHst = CBool(obj.ReadLine())
                    .bExpUpd = CBool(obj.ReadLine())
                    .SortField1 = CInt(obj.ReadLine())
                    .SortOrder1 = CInt(obj.ReadLine())
                    .SortField2 = CInt(obj.ReadLine())
                    .SortOrder2 = CInt(obj.ReadLine())
                    .SortField3 = CInt(obj.ReadLine())
                    .SortOrder3 = CInt(obj.ReadLine())
                    .SortFieldHeader = CInt(obj.ReadLine())
                    .SortOrderHeader = CInt(obj.ReadLine())
                    .PrintChanged = CBool(obj.ReadLine())
                    .bPrnMono = CBool(obj.ReadLine())
                    .bPrvCustom = CBool(obj.ReadLine())
                    ' CDbl parses using the current culture, so the decimal separator in the file
                    ' must match the PC's settings.
                    .dPrvZoom = CDbl(obj.ReadLine())
                    .PreviewSmooth = CBool(obj.ReadLine())
                    .bPrvMono = CBool(obj.ReadLine())
                End With
                obj.Close()
                obj.Dispose()
                obj = Nothing
            Catch ObjExc As Exception
                ' The reader is closed first so the file is not left open whichever branch
                ' follows.
                If obj IsNot Nothing Then obj.Close()
                ' Error 13 is a type mismatch, for example "abc" on a Boolean line. In that case
                ' the fields read before the bad line keep their new values and the rest keep
                ' their old ones. Exit Function also skips the b0Passive assignment below.
                If Err.Number = 13 Then
                    LoadLocal = True
                    Exit Function
                End If
                ' For any other error the user is told that a minor file error occurred, that
                ' ignoring it is mostly harmless, and asked whether to continue; declining offers
                ' a look at the error and a retry.
                q0Msg = "ご使用PCで、軽微なファイルエラーがありました。" & vbCrLf & vbCrLf _
                      & "そのまま無視して続行しても、あまり問題ありません。" & vbCrLf & vbCrLf _
                      & "無視して、続行しますか？" & vbCrLf _
                      & "（無視しない場合、エラー内容の確認と再試行を選べます）"
                q0Ttl = "■ ファイルエラー ■"
                nAns = MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True)
                ' An answer of 2 returns False with the error details; any other answer falls
                ' through and treats the partial load as success.
                If nAns = 2 Then
                    With Err()
                        nRetErr = .Number
                        qRetErr = .Description
                    End With
                    Exit Function
                End If
            End Try
            ' The passive flag is copied into b0Passive only after a full read or a read the user
            ' chose to ignore.
            b0Passive = LocalData.bChkPassive
            LoadLocal = True
        End If
    End Function

    ''' <summary>
    ''' Reads the TblMas row for the kind already set in MasterData.Kind and fills in its row count
    ''' and clipboard text.
    ''' </summary>
    Private Function LoadMaster(Optional ByRef nRetErr As Integer = 0,
                                Optional ByRef qRetErr As String = "") As Boolean
        LoadMaster = False

        Dim qDb0Pth As String = ""
        Dim qSql As String = ""
        qDb0Pth = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", 0, 0)
        Dim cn As New OleDbConnection
        Try
            ' OleDb matches ? placeholders by position, not by name, so the name "@nKnd" below is
            ' only a label and the parameter order is what matters.
            qSql = "SELECT * FROM TblMas WHERE [nKnd]=?;"

            Dim cm As New OleDbCommand
            Dim dr As OleDbDataReader = Nothing

            If bMdb_Open(cn, qDb0Pth, "<DB_PASSWORD>", nRetErr, qRetErr) = False Then Exit Function
            With cm
                .Connection = cn
                .CommandText = qSql
                .CommandType = CommandType.Text
                ' The current MasterData.Kind is the query key; if it is unset, its default value
                ' is used as the key.
                .Parameters.AddWithValue("@nKnd", MasterData.Kind)
                dr = .ExecuteReader
            End With
            ' If no row has that kind, nRowS and Clipboard keep their previous values and the
            ' function still returns True.
            If dr.Read() Then
                With MasterData
                    .nRowS = CInt(dr.Item("nRowS"))
                    .Clipboard = CStr(dr.Item("qClp")).TrimEnd()
                End With
            End If
            dr.Close()
            cm.Dispose()
            cm = Nothing
            ' As in the other loaders, a failed close returns False even though MasterData has
            ' already been updated.
            If bMdb_Close(cn, nRetErr, qRetErr) = False Then Exit Function
        Catch Exc As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            cn.Close()
            Exit Function
        End Try
        LoadMaster = True
    End Function
#End Region

End Module
