' Holds the loaded header, settings, local, preset and master data as shared module fields, and
' routes short kind codes to worker functions that load, save, create, import, reorder, copy, move
' or delete data. Each public entry point runs its worker inside a retry loop. When a worker
' returns False, its error number and message go to MessageForm.b_ErrRetry, and the worker runs
' again for as long as that call returns True. bZzf_Not uses the same retry pattern around a
' duplicate check driven by Header.nHedNot.
Partial Module AaxRecordLoader

    ''' <summary>
    ''' Shared header state; bZzf_Not reads nHedNot from it, while SaveFile's "hed" case is given
    ''' its own header argument instead.
    ''' </summary>
    Public Header As HedStr
    Public IniData As IniStr
    Public LocalData As LclStr
    Public Preset As PrsStr
    Public MasterData As MasStr
    Public PresetList As PrsStr

    Public Function ProcessData(ByVal qKnd As String, ByVal nKnd As Integer, ByVal nDatA() As Integer, ByRef nRetDat As Integer, ByRef qRetDat As String) As Boolean
        Dim bRtn As Boolean
        Dim nErr As Integer
        Dim qErr As String

        ' The error fields are cleared only once, before the first attempt, so a retry passes in
        ' whatever the previous attempt left in them.
        nErr = 0 : qErr = ""
        Do
            Select Case qKnd
                Case "aas" : bRtn = TryCountRowsInDatabase(nKnd, nRetDat, nErr, qErr)
                Case "grj" : bRtn = TryRefreshGroupInfo(nErr, qErr)
                Case "imp" : bRtn = TryImportClipboard(qRetDat, nErr, qErr)
                ' Exit Do leaves the loop before the Loop While test runs, so a failed "mvh" move
                ' is returned at once with no retry prompt.
                Case "mvh" : bRtn = TryMoveData(nDatA, nErr, qErr) : Exit Do
                Case "mvi" : bRtn = SaveHeaderLayout(nDatA, nErr, qErr)
                Case "mvm" : bRtn = ReorderMasterTable(nDatA, nErr, qErr)
                Case "shc" : bRtn = LoadPatternClip(nKnd, qRetDat, nErr, qErr)
                Case "shr" : bRtn = SavePatternFile(nKnd, qRetDat, nErr, qErr)
                Case "tln" : bRtn = NormalizeDigitColumn(nKnd, nErr, qErr)
            End Select
        Loop While Not bRtn AndAlso My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)
        ' The result is True only if some attempt succeeded; otherwise it is False, reached after
        ' the user stops retrying.
        Return bRtn
    End Function

    '//  ファイル操作
    Public Function ProcessFile(ByVal qKnd As String, ByVal nGrpNow As Integer, ByVal nGrpPrc As Integer, ByVal nIdzS As Integer, ByVal qIdzA() As String, ByVal nRowA() As Integer) As Boolean
        Dim bRtn As Boolean
        Dim nErr As Integer
        Dim qErr As String

        nErr = 0 : qErr = ""
        Do
            Select Case qKnd
                Case "cpy"
                    ' For "cpy", the same group as source and target uses CopyOrMoveRecords, while
                    ' different groups use TransferRecords; for example, groups 3 and 3 copy
                    ' within group 3, but 3 and 5 transfer. The first argument is False here and
                    ' True for "mve".
                    If nGrpNow = nGrpPrc Then
                        bRtn = CopyOrMoveRecords(False, nGrpNow, nIdzS, qIdzA, nRowA, nErr, qErr)
                    Else
                        bRtn = TransferRecords(False, nGrpNow, nGrpPrc, nIdzS, qIdzA, nRowA, nErr, qErr)
                    End If
                Case "del"
                    ' Deletion works only within the current group, so nGrpPrc is not used.
                    bRtn = DeleteRecords(nGrpNow, nIdzS, qIdzA, nRowA, nErr, qErr)
                Case "mve"
                    If nGrpNow = nGrpPrc Then
                        bRtn = CopyOrMoveRecords(True, nGrpNow, nIdzS, qIdzA, nRowA, nErr, qErr)
                    Else
                        bRtn = TransferRecords(True, nGrpNow, nGrpPrc, nIdzS, qIdzA, nRowA, nErr, qErr)
                    End If
            End Select
        Loop While Not bRtn AndAlso My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)
        Return bRtn
    End Function

    '//  ファイル読込
    Public Function LoadFile(ByVal qKnd As String) As Boolean
        Dim bRtn As Boolean
        Dim nErr As Integer
        Dim qErr As String
        nErr = 0 : qErr = ""
        Do
            ' Each kind code selects exactly one loader.
            Select Case qKnd
                Case "aas" : bRtn = LoadAasSheet(nErr, qErr)
                Case "aax" : bRtn = LoadAaxRecord(nErr, qErr)
                Case "hed" : bRtn = LoadHeader(nErr, qErr)
                Case "ini" : bRtn = LoadIni(nErr, qErr)
                Case "lcl" : bRtn = LoadLocal(nErr, qErr)
                Case "mas" : bRtn = LoadMaster(nErr, qErr)
                Case "prs" : bRtn = LoadPresets(nErr, qErr)
            End Select
        Loop While Not bRtn AndAlso My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)
        Return bRtn
    End Function

    '//  ファイル新規作成
    Public Function bZzf_New(ByVal qKnd As String) As Boolean
        Dim bRtn As Boolean
        Dim nErr As Integer
        Dim qErr As String
        nErr = 0 : qErr = ""
        Do
            Select Case qKnd
                ' Only the "aax" and "tpl" kinds are handled.
                Case "aax" : bRtn = bZzf_NewAax(nErr, qErr)
                Case "tpl" : bRtn = bZzf_NewTpl(nErr, qErr)
            End Select
        Loop While Not bRtn AndAlso My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)
        Return bRtn
    End Function

    Public Function bZzf_Not() As Boolean
        Dim bDup As Boolean = False
        Dim nErr As Integer = 0
        Dim qErr As String = ""
        Dim qDat As String = ""
        Dim qKnm As String = ""

        ' Returns True, meaning no conflict, when the feature is off or the header names no
        ' no-duplicate item (nHedNot = 0).
        If Not ActionHelpers.Features.bNot Then Return True
        If Header.nHedNot = 0 Then Return True
        AppForms.o1FrmAaa1.Focus()

        ' The loop body is empty because the check itself is the loop condition, repeated while it
        ' fails and the user asks to retry. If the user declines, bDup is tested as it stands.
        Do
        Loop While Not CheckDuplicateValue(Header.nHedNot, bDup, qKnm, qDat, nErr, qErr) AndAlso My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)
        ' The message names the no-duplicate item (qKnm) and the clashing value (qDat) so the user
        ' can correct the entry.
        If bDup Then
            FormUtil.q0Msg = "重複禁止項目に、すでに同一データがあります。" & vbCrLf & vbCrLf & vbCrLf
            FormUtil.q0Msg = FormUtil.q0Msg & "　　重複禁止項目： " & qKnm & vbCrLf & vbCrLf
            FormUtil.q0Msg = FormUtil.q0Msg & "　　重複データ： " & qDat & vbCrLf & vbCrLf & vbCrLf
            FormUtil.q0Msg = FormUtil.q0Msg & "別のデータを入力し直してください。"
            FormUtil.q0Ttl = "■ 重複禁止 ■"
            ' The dialog result is discarded, and False tells the caller to reject the input.
            FormUtil.n0Dmy = My.Forms.MessageForm.n_MsgBox(4, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
            Return False
        End If
        Return True
    End Function

    '//  ファイル上書き保存
    Public Function SaveFile(ByVal qKnd As String, ByVal oHed As HedStr,
                                        Optional ByVal bCnv As Boolean = False,
                                        Optional ByRef oXss As FarPoint.Win.Spread.FpSpread = Nothing) As Boolean
        Dim bRtn As Boolean
        Dim nErr As Integer
        Dim qErr As String

        nErr = 0 : qErr = ""
        Do
            ' oHed is used only by "hed", oXss only by "chg", and bCnv only by "hed", "ini", "mas"
            ' and "prs".
            Select Case qKnd
                Case "aax" : bRtn = UpdateRecord(nErr, qErr)
                Case "chg" : bRtn = SaveChangedRows(oXss, nErr, qErr)
                Case "hed" : bRtn = SaveHeader(oHed, bCnv, nErr, qErr)
                Case "ini" : bRtn = SaveIniData(bCnv, nErr, qErr)
                Case "lcl" : bRtn = SaveLocalSettings(nErr, qErr)
                Case "mas" : bRtn = SaveMaster(bCnv, nErr, qErr)
                Case "prs" : bRtn = SaveParams(bCnv, nErr, qErr)
                Case "tpl" : bRtn = SaveTemplate(nErr, qErr)
            End Select
        Loop While Not bRtn AndAlso My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)
        Return bRtn
    End Function

End Module
