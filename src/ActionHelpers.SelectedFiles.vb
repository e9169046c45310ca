' Runs the customer-file actions started from the main screen: copying, deleting or moving
' selected rows, searching the grids for text, opening a folder in Explorer, styling forms,
' mapping delimiter codes, switching the working group and loading header settings into arrays.
' Copy, delete and move share one sequence: set Operation.Kind, open the "flx1" dialog, confirm
' through MessageForm.n_MsgBox, fill identifiers with LoadIdentifiers, then call ProcessFile with
' the same kind code. When more than one group is allowed, copy and move ask for a target group
' with the "selg" dialog and call TryAcquireGroup. When o0App.nKndEdi is 2, they download the
' target group's "bas" file before the work and upload it afterward. o0App.nGrpNow, the Operation
' and CurrentSelection states, and the shared q0Msg/q0Ttl message fields tie these routines
' together.
Option Strict Off
Option Explicit On

Partial Module ActionHelpers '顧客ファイルの汎用機能
#Region "メンバー変数（＊＊型Structureに基づく変数の宣言）"
#End Region

    ''' <summary>
    ''' Copies the selected rows into the current group, or into a group the user picks when
    ''' GroupLimit is not 1. Each early exit goes to ExitSub, which makes the closing
    ''' bSky_UseSttEnd(2, ...) call and clears the wait message.
    ''' </summary>
    Public Sub CopyCustomerFiles()
        Dim bChk As Boolean = False '
        Dim nRet As Integer = 0 '
        Dim nGrpGet As Integer = 0 '
        Dim qMsg2 As String = "" '
        Dim qMsg4 As String = "" '
        Dim qMsg As String = "" '
        Dim qFtpPth As String = "" '
        ' Holds one slot at first; it is handed to LoadIdentifiers and then to ProcessFile
        ' together with the selection array.
        Dim qIdzCmtA(0) As String '
        ResetSlaState()
        With Operation
            .Kind = "cpy"
            aZzb_Aaa("flx1")
            ' Under Option Strict Off, the integer SelectionCount acts as a Boolean here, so a
            ' count of zero skips the whole copy, the same as a cancelled dialog.
            If .IsEntered AndAlso .SelectionCount Then
                Select Case o1Max.GroupLimit

                    Case 1
                        ' A False return aborts without a message. A True return with bChk False
                        ' means the added rows would exceed the per-group limit.
                        If Not bZzc_AasRowPls(o0App.nGrpNow, .SelectionCount, bChk) Then GoTo ExitSub

                        If Not bChk Then
                            ' The "###,###,##0" pattern groups digits with commas, so a count of
                            ' 12345 shows as "12,345".
                            q0Msg = "顧客ファイルを" & " 選択分（" & Format(.SelectionCount, "###,###,##0") & "行）" & "コピーすると、最大1グループ保存数（" & Format(o1Max.nAasRowS, "###,###,##0") & "）をこえるため、顧客ファイルをコピーできません。" & vbCrLf _
                                & vbCrLf _
                                & "最大1グループ保存数までの範囲で、再度選択しなおしてください。"
                            q0Ttl = "■ 最大1グループ保存数オーバー ■"
                            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                            GoTo ExitSub
                        End If
                        '---MsgBox（表示）---Ｓ
                        q0Msg = "顧客ファイル" & "選択分（" & Format(.SelectionCount, "###,###,##0") & "行）" & "コピーします。" & vbCrLf _
                            & vbCrLf _
                            & "顧客ファイルをコピーしてよろしいですか？"
                        q0Ttl = "■ 顧客ファイルコピー ■"
                        ' Only a return value of 1 from the confirmation box lets the copy go
                        ' ahead; any other value ends at ExitSub.
                        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub
                        '---MsgBox（表示）---Ｅ

                        nGrpGet = o0App.nGrpNow '同一グループにコピー

                    Case Else
                        ' Clears the earlier selection state before CurrentSelection is seeded and
                        ' the group-selection dialog runs.
                        ResetSelectState()
                        With CurrentSelection
                            ' Puts the current group number into the selection before the "selg"
                            ' dialog is opened.
                            .Selection = o0App.nGrpNow 'カーソル関数に元符送り
                            aZzb_Aaa("selg")
                            If Not .IsEntered Then GoTo ExitSub 'キャンセル中止
                            nGrpGet = .Selection
                            aZzc_Msg(True, "　しばらくお待ちください・・・")
                            ' Stops the copy if the chosen target group cannot be acquired.
                            If Not TryAcquireGroup(nGrpGet) Then GoTo ExitSub
                            If nGrpGet <> o0App.nGrpNow Then
                                ' The start call (mode 1) is made only for a different target
                                ' group. ExitSub makes the matching mode-2 call on every path.
                                b0Dmy = bSky_UseSttEnd(1, _
                                                          o0App.qNbx, o0App.nGrpNow, nGrpGet, "", 0, "")
                                ' With edit kind 2, the target group's "bas" file is fetched from
                                ' the server folder built from qFtpSkyDat and qNbx, before the
                                ' row-count check on that group. A failed download ends the copy
                                ' with no retry.
                                Select Case o0App.nKndEdi
                                    Case 2 'データは、相手グループをDL 
                                        qFtpPth = o0SksA(o0App.nSvrNbr).qFtpSkyDat & o0App.qNbx & "/"
                                        If Not bSky_DwlFilEch(o0App.nSvrNbr, _
                                                                  qFtpPth, _
                                                                  GetDataFolder(), _
                                                                  GetFileName("bas", _
                                                                                  nGrpGet, 0), _
                                                                  nRet, qMsg) Then
                                            GoTo ExitSub
                                        End If
                                End Select
                            End If
                        End With 'CurrentSelection
                        'CurrentSelectionと併記（もし、コピー先と元が一致してたら、廃棄しないため）
                        If Not bZzc_AasRowPls(nGrpGet, .SelectionCount, bChk) Then GoTo ExitSub
                        ' Hides the wait message that was shown before the group was acquired,
                        ' once the capacity check on the target group has run, so the dialogs that
                        ' follow are not covered by it.
                        aZzc_Msg(False, "　しばらくお待ちください・・・")
                        '---MsgBox（表示）---Ｓ
                        If nGrpGet = o0App.nGrpNow Then
                            ' For the same group, the label reads "same group" and the overflow
                            ' prefix stays empty. For another group, both carry the quoted group
                            ' name; for example, a group named A gives qMsg4 = "「A」グループに".
                            qMsg2 = "同一グループ"
                            qMsg4 = ""
                        Else
                            qMsg2 = "「" & o0GrpA(nGrpGet).qGrp & "」グループ"
                            qMsg4 = qMsg2 & "に"
                        End If
                        ' Copy checks the limit even when the target is the current group, because
                        ' the copied rows are added to that group.
                        If Not bChk Then
                            q0Msg = qMsg4 & "顧客ファイル" & "をコピーすると、最大1グループ保存数（" & Format(o1Max.nAasRowS, "###,###,##0") & "）をこえるため、顧客ファイルをコピーできません。"
                            q0Ttl = "■ 最大1グループ保存数オーバー ■"
                            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                            GoTo ExitSub
                        End If
                        q0Msg = "顧客ファイル" & "を選択分（" & Format(.SelectionCount, "###,###,##0") & "行）" & "、" & qMsg2 & "に" & "コピーします。" & vbCrLf _
                            & vbCrLf _
                            & "顧客ファイルをコピーしてよろしいですか？"
                        q0Ttl = "■ 顧客ファイルコピー ■"
                        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub
                        '---MsgBox（表示）---Ｅ
                End Select
                aZzc_Msg(True, "　しばらくお待ちください・・・")
                ' The selection count and array fill qIdzCmtA before ProcessFile receives the same
                ' three values.
                LoadIdentifiers(.SelectionCount, .SelectionArray, qIdzCmtA)
                ' The source is always the current group and the destination is nGrpGet, which
                ' equals the current group when GroupLimit is 1.
                If Not ProcessFile("cpy", o0App.nGrpNow, nGrpGet, .SelectionCount, qIdzCmtA, .SelectionArray) Then GoTo ExitSub
                ' Only a cross-group copy under edit kind 2 sends the changed target "bas" file
                ' back to the server.
                If nGrpGet <> o0App.nGrpNow Then
                    Select Case o0App.nKndEdi
                        Case 2 'データは、相手グループをコピーした後、バックアップ
                            qFtpPth = o0SksA(o0App.nSvrNbr).qFtpSkyDat & o0App.qNbx & "/"
' Retry point: each time b_ErrRetry returns True, the upload is attempted again. Declining the
' retry leaves through ExitSub without the completion message.
RtyUpl:
                            If Not bSky_UplFilEch(o0App.nSvrNbr, qFtpPth, _
                                                  GetDataFolder(), GetFileName("bas", nGrpGet, 0), nRet, qMsg) Then
                                If MessageForm.b_ErrRetry(nRet, "クラウドエラー", qMsg) Then GoTo RtyUpl
                                GoTo ExitSub
                            End If
                    End Select
                End If
                ' Refreshes the navigation display before the optional completion message, which
                ' appears only when CheckDialogFinish is set.
                aZzc_NavDsp()
                If IniData.CheckDialogFinish Then
                    '---MsgBox（表示）---Ｓ
                    q0Msg = "顧客ファイルを" & " コピーしました。"
                    q0Ttl = "■ 顧客ファイルコピー ■"
                    n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
                    '---MsgBox（表示）---Ｅ
                End If
            End If '.IsEntered AndAlso .SelectionCount
        End With 'Operation
ExitSub:
        ' Runs on success, on cancel and on failure alike, so the mode-2 call is made even when no
        ' mode-1 call happened earlier.
        b0Dmy = bSky_UseSttEnd(2, o0App.qNbx, o0App.nGrpNow, 0, "", 0, "")
        aZzc_Msg(False, "　しばらくお待ちください・・・")
    End Sub

    ''' <summary>
    ''' Deletes the selected rows from the current group. There is no group choice and no server
    ''' transfer, and ProcessFile gets the current group as both source and destination.
    ''' </summary>
    Public Sub aZzc_FlxDel()
        Dim qIdzCmtA(0) As String '
        ResetSlaState()
        With Operation
            .Kind = "del"
            aZzb_Aaa("flx1")
            If .IsEntered AndAlso .SelectionCount Then
                '---MsgBox（表示）---Ｓ
                q0Msg = "顧客ファイル" & "を選択分（" & Format(.SelectionCount, "###,###,##0") & "行）" & "、削除します。" & vbCrLf _
                    & vbCrLf _
                    & "顧客ファイルを削除してよろしいですか？"
                q0Ttl = "■ 顧客ファイル削除 ■"
                If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub
                '---MsgBox（表示）---Ｅ

                aZzc_Msg(True, "　しばらくお待ちください・・・")
                LoadIdentifiers(.SelectionCount, .SelectionArray, qIdzCmtA)
                ' The completion message and the sheet reload happen only when ProcessFile reports
                ' success.
                If ProcessFile("del", o0App.nGrpNow, o0App.nGrpNow, .SelectionCount, qIdzCmtA, .SelectionArray) Then
                    If IniData.CheckDialogFinish Then
                        '---MsgBox（表示）---Ｓ
                        q0Msg = "顧客ファイルを" & " 削除しました。"
                        q0Ttl = "■ 顧客ファイル削除 ■"
                        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
                        '---MsgBox（表示）---Ｅ
                    End If
                    ' Reloads the customer sheet after deletion. If the reload fails, FlowState is
                    ' set to "abt" and the main form is closed.
                    If Not LoadAasSheet(-1, 0, 0, True) Then '顧客ファイルを中断
                        FlowState = "abt"
                        o1FrmAaa1.Close()
                    End If
                End If
            End If '.IsEntered AndAlso .SelectionCount
        End With 'Operation
ExitSub:
        aZzc_Msg(False, "　しばらくお待ちください・・・")
    End Sub

    ''' <summary>
    ''' Moves the selected rows, following the same flow as CopyCustomerFiles with kind "mve". The
    ''' difference is where the row limit is checked: with GroupLimit 1 there is no check at all,
    ''' and otherwise the overflow message blocks only a move into a different group.
    ''' </summary>
    Public Sub MoveCustomerFiles()
        Dim bChk As Boolean = False '
        Dim nRet As Integer = 0 '
        Dim nGrpSet As Integer = 0 '
        Dim qMsg2 As String = "" '
        Dim qMsg4 As String = "" '
        Dim qMsg As String = "" '
        Dim qFtpPth As String = "" '
        Dim qIdzCmtA(0) As String '
        ResetSlaState()
        With Operation
            .Kind = "mve"
            aZzb_Aaa("flx1")
            If .IsEntered AndAlso .SelectionCount Then
                Select Case o1Max.GroupLimit

                    Case 1
                        '---MsgBox（表示）---Ｓ
                        q0Msg = "顧客ファイル" & "選択分（" & Format(.SelectionCount, "###,###,##0") & "行）" & "移動します。" & vbCrLf _
                            & vbCrLf _
                            & "顧客ファイルを移動してよろしいですか？"
                        q0Ttl = "■ 顧客ファイル移動 ■"
                        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub
                        '---MsgBox（表示）---Ｅ

                        nGrpSet = o0App.nGrpNow '同一グループに移動

                    Case Else
                        ResetSelectState()
                        With CurrentSelection
                            .Selection = o0App.nGrpNow 'カーソル関数に元符送り
                            aZzb_Aaa("selg")
                            If Not .IsEntered Then GoTo ExitSub 'キャンセル中止
                            ' The chosen group becomes the move target; a value equal to the
                            ' current group means a move within the group.
                            nGrpSet = .Selection
                            aZzc_Msg(True, "　しばらくお待ちください・・・")
                            If Not TryAcquireGroup(nGrpSet) Then GoTo ExitSub
                            If nGrpSet <> o0App.nGrpNow Then
                                b0Dmy = bSky_UseSttEnd(1, _
                                                          o0App.qNbx, o0App.nGrpNow, nGrpSet, "", 0, "")
                                Select Case o0App.nKndEdi
                                    Case 2 'データは、相手グループをDL
                                        qFtpPth = o0SksA(o0App.nSvrNbr).qFtpSkyDat & o0App.qNbx & "/"
                                        ' With edit kind 2, the target group's file is downloaded
                                        ' before its row count is checked. A failure ends the move
                                        ' with no retry.
                                        If Not bSky_DwlFilEch(o0App.nSvrNbr, _
                                                              qFtpPth, _
                                                              GetDataFolder(), _
                                                              GetFileName("bas", _
                                                                          nGrpSet, 0), _
                                                              nRet, qMsg) Then
                                            GoTo ExitSub
                                        End If
                                End Select
                            End If
                        End With 'CurrentSelection
                        'Operationと併記（もしコピー先と元が一致してたら、デリートエンプティ登録しないため）
                        If Not bZzc_AasRowPls(nGrpSet, .SelectionCount, bChk) Then GoTo ExitSub
                        aZzc_Msg(False, "　しばらくお待ちください・・・")
                        If nGrpSet = o0App.nGrpNow Then
                            qMsg2 = "同一グループ"
                            qMsg4 = ""
                        Else
                            qMsg2 = "「" & o0GrpA(nGrpSet).qGrp & "」グループ"
                            qMsg4 = qMsg2 & "に"
                            ' The limit is enforced only inside the different-group branch. A move
                            ' inside the current group goes on even when bChk is False.
                            If Not bChk Then
                                '---MsgBox（表示）---Ｓ
                                q0Msg = qMsg4 & "顧客ファイル" & "を移動すると、最大1グループ保存数（" & Format(o1Max.nAasRowS, "###,###,##0") & "）をこえるため、顧客ファイルを移動できません。"
                                q0Ttl = "■ 最大1グループ保存数オーバー ■"
                                n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                                '---MsgBox（表示）---Ｅ
                                GoTo ExitSub
                            End If
                        End If
                        q0Msg = "顧客ファイル" & "を選択分（" & Format(.SelectionCount, "###,###,##0") & "行）" & "、" & qMsg2 & "に" & "移動します。" & vbCrLf _
                            & vbCrLf _
                            & "顧客ファイルを移動してよろしいですか？"
                        q0Ttl = "■ 顧客ファイル移動 ■"
                        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub
                        '---MsgBox（表示）---Ｅ
                End Select
                aZzc_Msg(True, "　しばらくお待ちください・・・")
                LoadIdentifiers(.SelectionCount, .SelectionArray, qIdzCmtA)
                ' The upload, navigation refresh and completion message all depend on ProcessFile
                ' succeeding. A failure falls through to ExitSub silently.
                If ProcessFile("mve", o0App.nGrpNow, nGrpSet, .SelectionCount, qIdzCmtA, .SelectionArray) Then
                    If nGrpSet <> o0App.nGrpNow Then
                        Select Case o0App.nKndEdi
                            Case 2 'データは、相手グループをコピーした後、バックアップ
                                qFtpPth = o0SksA(o0App.nSvrNbr).qFtpSkyDat & o0App.qNbx & "/"
' Retry point for the target-file upload. b_ErrRetry decides whether to loop back here or to give
' up.
RtyUpl:
                                If Not bSky_UplFilEch(o0App.nSvrNbr, qFtpPth, _
                                                      GetDataFolder(), _
                                                      GetFileName("bas", _
                                                                  nGrpSet, 0), _
                                                      nRet, qMsg) Then
                                    If MessageForm.b_ErrRetry(nRet, "クラウドエラー", qMsg) Then GoTo RtyUpl
                                    GoTo ExitSub
                                End If
                        End Select
                    End If
                    aZzc_NavDsp()
                    If IniData.CheckDialogFinish Then
                        '---MsgBox（表示）---Ｓ
                        q0Msg = "顧客ファイルを" & " 移動しました。"
                        q0Ttl = "■ 顧客ファイル移動 ■"
                        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
                        '---MsgBox（表示）---Ｅ
                    End If
                End If
            End If '.IsEntered AndAlso .SelectionCount
        End With 'Operation
ExitSub:
        b0Dmy = bSky_UseSttEnd(2, o0App.qNbx, o0App.nGrpNow, 0, "", 0, "")
        aZzc_Msg(False, "　しばらくお待ちください・・・")
    End Sub

    ''' <summary>
    ''' Searches forward from the cursor for FindText1 and wraps around, in the "aas" or "aah" grid
    ''' as chosen by AaaKind. Any other AaaKind leaves bFnd False, so the not-found message appears.
    ''' </summary>
    Public Sub FindText(ByVal bDia As Boolean)
        '単一検索－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Dim bFnd As Boolean = False '検索最中フラグ（呼び元リターン）
        Dim bChkFzy As Boolean = False '全角半角等曖昧検索フラグ
        Dim nD As Integer = 0 '（Ａ）開始列項目
        Dim nC As Integer = 0 '（Ａ）現在列項目
        Dim nCS As Integer = 0 '（Ａ）現在行項目St
        Dim nR As Integer = 0 '（Ａ）現在行項目
        Dim nMax As Integer = 0 '（Ａ）最大行項目
        Dim qDat As String = "" '選択文字列
        With Find
            ' The entered flag is reset first, so it shows True only if the "fnd1" dialog
            ' completes on this call.
            .IsEntered = False '利用者のシフトノーエスケープバック時に活用
            ' An empty search string forces the dialog even when the caller passed bDia False.
            If .FindText1 = "" Then
                bDia = True
            End If
            If bDia Then
                aZzb_Aaa("fnd1")
                If Not .IsEntered Then GoTo ExitSub '検索文字列ダイアで中止
            End If
        End With
        qDat = Find.FindText1
        ' The fuzzy flag is passed to n_Instr for every comparison.
        bChkFzy = IniData.CheckFindFuzzy
        Select Case AaaKind
            Case "aas"
                '検索文字列との比較対象はアクティブシートのみ
                With o1FrmAas1.XssAas1.ActiveSheet
                    '順検索（上から）
                    nMax = .RowCount
                    ' nCS is the 1-based active row, and the scan starts on the next row. Example:
                    ' RowCount 5 with active index 2 gives nCS 3, and rows 4, 5, 1, 2 and 3 are
                    ' checked in that order. The active row is checked last, across all its
                    ' columns.
                    nCS = .ActiveRowIndex + 1 'カレント行の項目
                    nR = nCS
                    Do
                        nR += 1 '次の行
                        If nR > nMax Then
                            nR = 1
                        End If
                        '列項目はいつも同じ
                        For nC = z1ColAasStr01 To z1ColAasStr36
                            ' GetValue takes 0-based row and column indices, hence the subtraction
                            ' of 1 from the 1-based loop counters.
                            If n_Instr(CType(.GetValue(nR - 1, nC - 1), String), _
                                       qDat, bChkFzy, 1) > 0 Then
                                SpreadReader.aXss_SelFoc(o1FrmAas1.XssAas1, nC, nR)
                                bFnd = True
                                ' The jump leaves both the column loop and the row loop as soon as
                                ' one cell matches.
                                GoTo FoundedFndSlj 'Exit Do
                            End If
                        Next nC
                    Loop Until nR = nCS
FoundedFndSlj:
                End With 'o1FrmAas1.XssAas1.ActiveSheet
                aZzc_NavDsp()
            ' The "aah" grid is searched cell by cell, from column z1ColAahStr1 through
            ' z1ColAahStr4 and then on to the next row, wrapping at nAahRowS.
            Case "aah"
                '検索文字列との比較対象は、アクティブシートのメイン部のみ
                With o1FrmAah1.XssAah1.ActiveSheet
                    '順検索（上から）
                    nC = .ActiveColumnIndex + 1
                    nR = .ActiveRowIndex + 1
                    ' A cursor left of the searchable columns is treated as if it sat on the last
                    ' column of the previous row, so the first cell checked is column Str1 of the
                    ' current row. Example: row 1 gives nR 0, which wraps to nAahRowS; the first
                    ' step then moves to row 1, column Str1.
                    If nC < z1ColAahStr1 Then
                        nR = nR - 1
                        If nR = 0 Then
                            nR = o1Max.nAahRowS
                        End If
                        nC = z1ColAahStr4
                    End If
                    ' The start cell is saved, and the loop stops after coming back to it, so the
                    ' cursor cell is the last one compared.
                    nD = nC
                    nCS = nR
                    '順検索
                    Do
                        nC = nC + 1
                        If nC > z1ColAahStr4 Then
                            nC = z1ColAahStr1
                            nR = nR + 1
                        End If
                        ' After the row increment, the scan wraps from the last row back to row 1.
                        If nR > o1Max.nAahRowS Then
                            nR = 1
                        End If
                        If n_Instr(CType(.GetValue(nR - 1, nC - 1), String), _
                                   qDat, bChkFzy, 1) > 0 Then
                            ' Moves the cursor to the matching cell. The "aas" branch uses
                            ' aXss_SelFoc and refreshes the navigation display; this branch does
                            ' neither.
                            SpreadReader.aXss_CelMve(o1FrmAah1.XssAah1, nC, nR, True, False, False)
                            bFnd = True
                            Exit Do
                        End If
                    Loop Until nR = nCS And nC = nD
                End With 'o1FrmAah1.XssAah1.ActiveSheet
        End Select
        If Not bFnd Then
            q0Msg = "検索文字列が見つかりません。"
            q0Ttl = "■ 検索不合致 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
        End If
ExitSub:
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then opens the data folder (nKnd 2) or the application folder (any
    ''' other value) in Explorer and closes the given form. The prompt tells the user the
    ''' application will close.
    ''' </summary>
    Public Sub OpenFolderInExplorer(ByVal oFrm As Form, _
            ByVal nKnd As Integer)
        Dim qPth As String = "" '
        Dim qKnd As String = "" '
        Select Case nKnd
            Case 2
                qKnd = "データ"
            Case Else
                qKnd = "ソフト"
        End Select
        '---MsgBox（表示）---Ｓ
        q0Msg = "Windows" & " ファイル管理できるよう、『顧客番７』" & _
            "を終了して" & "『顧客番７』" & qKnd & "フォルダーを開きます。" & vbCrLf _
                & vbCrLf _
                & "『顧客番７』" & "を終了して、実行してよろしいですか？"
        q0Ttl = "■ " & "『顧客番７』" & qKnd & "フォルダーを開く ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub
        '---MsgBox（表示）---Ｅ

        Select Case nKnd
            Case 2
                qPth = o0App.qFolDatE
            Case Else
                qPth = q_AppPth(False)
        End Select
        ' The "/e," switch opens Explorer with its folder-tree view, at the chosen path.
        Process.Start("EXPLORER.EXE", "/e, " & qPth)
        ' The form is closed only after Explorer has been started. A cancelled prompt skips both
        ' steps.
        oFrm.Close()
ExitSub:
    End Sub

    ''' <summary>
    ''' Sets the status label text, builds the form caption from a fixed application-name prefix and
    ''' the bracketed title, and applies the shared BackgroundColor.
    ''' </summary>
    Public Sub ApplyFormStyle(ByRef oFrm As Form, _
                           ByRef oStaLbl As ToolStripStatusLabel, _
                           ByVal qFrmTtl As String, _
                           ByVal qStaMsg As String)
        oStaLbl.Text = qStaMsg
        With oFrm
            .Text = "『顧客番７』" & "－「" & qFrmTtl & "」"
            .BackColor = BackgroundColor
        End With
    End Sub

    ''' <summary>
    ''' Turns the two numeric settings into a field separator and a quote mark. Separator codes 2 to
    ''' 5 give a comma, a semicolon, a space or a full-width space, and any other code gives a tab.
    ''' Quote codes 2 and 3 give a double or a single quote, and any other code gives none. For
    ''' example, (3, 2) returns ";" and a double quote.
    ''' </summary>
    Public Sub aZzc_GetMrk(ByVal nMrkFld As Integer, _
              ByVal nMrkDat As Integer, _
              ByRef qRetMrkFld As String, _
              ByRef qRetMrkDat As String)
        Select Case nMrkFld
            Case 2
                qRetMrkFld = ","
            Case 3
                qRetMrkFld = ";"
            Case 4
                qRetMrkFld = " "
            Case 5
                qRetMrkFld = "　"
            Case Else
                qRetMrkFld = Chr(9)
        End Select
        Select Case nMrkDat
            Case 2
                qRetMrkDat = """"
            Case 3
                qRetMrkDat = "'"
            Case Else
                qRetMrkDat = ""
        End Select
    End Sub

    ''' <summary>
    ''' Saves the current group, lets the user pick another group, moves the group files over for
    ''' the current edit kind, then makes the new group current and reloads the sheet. When bExe is
    ''' set, ExitSub closes the main form with FlowState "abt".
    ''' </summary>
    Public Sub ChangeGroup()
        Dim bExe As Boolean = False '処理中断
        Dim nRet As Integer = 0 '更新フォーム戻値
        Dim nGrpSet As Integer = 0 '
        Dim qMsg As String = "" '
        Dim qFilNme As String = "" '
        Dim qGrp As String = "" '
        Dim qFtpPth As String = "" '
        ' The previous group number is kept for the LoadAasSheet call, which receives both the old
        ' and the new group.
        Dim nGrpNowOld As Integer = o0App.nGrpNow '

        '現在グループの行数を転送前設定
        o0GrpA(o0App.nGrpNow).nFilS = o1FrmAas1.XssAas1.ActiveSheet.RowCount

        ' An empty return string counts as a successful save. Any other return skips the switch
        ' and only clears the wait message.
        If SaveOrLoadGroup("sve", o0App.nGrpNow, o0GrpA(o0App.nGrpNow).nFilS, nRet, qMsg) = "" Then
            '保存成功
            ResetSelectState()
            With CurrentSelection
                .Selection = o0App.nGrpNow 'カーソル関数に元符送り
                aZzb_Aaa("selg")
                If Not .IsEntered Then GoTo ExitSub 'キャンセル中止
                nGrpSet = .Selection
                qGrp = .SelectionText
                aZzc_Msg(True, "　しばらくお待ちください・・・")
                If Not TryAcquireGroup(nGrpSet) Then GoTo ExitSub
                Select Case o0App.nKndEdi
                    Case 2
                        'まず切り替え前をUPL
                        qFilNme = GetFileName("bas", o0App.nGrpNow, 0)
                        ' The Do loop is a retry: a failure with a Yes from b_ErrRetry jumps to
                        ' the label before Loop and repeats the upload, while success reaches Exit
                        ' Do.
                        Do
                            If Not bSky_UseUpl(qFilNme, nRet, qMsg) Then
                                If MessageForm.b_ErrRetry(nRet, "ファイルエラー", qMsg) Then
                                    GoTo RetryUplSlj '再試行
                                Else
                                    bExe = True
                                    GoTo ExitSub '再試行、しない
                                End If
                            End If
                            Exit Do
RetryUplSlj:
                        Loop
                        'その後、切り替え後をＤＬ
                        qFilNme = GetFileName("bas", nGrpSet, 0)
                        Do
                            If bSky_UseDwl(qFilNme, nGrpSet, nRet, qMsg) Then
                                Exit Do
                            Else
                                If MessageForm.b_ErrRetry(nRet, "ファイルエラー", qMsg) Then
                                    GoTo RetryDwlSlj '再試行
                                Else
                                    bExe = True
                                    GoTo ExitSub '再試行、しない
                                End If
                            End If
RetryDwlSlj:
                        Loop
                    ' For other edit kinds, the end call for the old group comes first and the
                    ' start call for the new group follows, both using qClpSkv. A failure leaves
                    ' without setting bExe.
                    Case Else
                        With o0App
                            qFtpPth = o0SksA(.nSvrNbr).qFtpEvrDat & .qNbx & "/"
                            '旧グループをクリップボードへ
                            If Not bSky_UseSttEnd(2, .qNbx, 0, 0, .qClpSkv, nRet, qMsg) Then GoTo ExitSub
                            '新グループをDL
                            If Not bSky_UseSttEnd(1, .qNbx, nGrpSet, 0, .qClpSkv, nRet, qMsg) Then GoTo ExitSub
                        End With
                End Select 'o0App.nKndEdi
                ' The current group changes only after every transfer step has succeeded, so an
                ' early exit leaves o0App.nGrpNow on the old group.
                o0App.nGrpNow = nGrpSet
                '現在グループコメントをACP
                o1FrmAaa1.LblGrp1.Text = qGrp
                ' A failed reload sets bExe, so ExitSub closes the main form.
                If Not LoadAasSheet(-1, nGrpNowOld, o0App.nGrpNow, False) Then
                    '破棄されたので中止
                    bExe = True
                End If
            End With 'CurrentSelection
        End If

ExitSub:
        aZzc_Msg(False, "　しばらくお待ちください・・・")
        If bExe Then
            FlowState = "abt"
            o1FrmAaa1.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills caller-supplied arrays from the Header clip strings. nKndHed picks the header kind: 1
    ''' for the string fields, 2 for dates, 3 for amounts, 4 for flags. nKndGet is a code listing
    ''' which arrays to fill: 1 for the use flags, 2 for the names, 3 for the sub-item flags, and 45
    ''' for the units together with the comma flags. For example, 12 fills the use flags and the
    ''' names, and 1245 fills all four amount arrays. Arrays that are not selected are left
    ''' untouched.
    ''' </summary>
    Public Sub LoadHeaderArrays(ByVal nKndHed As Integer, _
           ByVal nKndGet As Integer, _
           ByRef bRetUseA() As Boolean, _
           ByRef qRetNmeA() As String, _
           ByRef bRetImeA() As Boolean, _
           ByRef nRetKtaA() As Integer, _
           ByRef bRetCmaA() As Boolean)
        ' ii is the upper bound for reading qGet after each a_ClpAryRow call, and the values are
        ' read from index 1.
        Dim ii As Integer = 0 '取得件数
        Dim jj As Integer = 0 '
        Dim qGet(0) As String '
        Select Case nKndHed
            Case 1 '--------------------------------------------------------------------------------ttt
                '○名前宛名
                '[利用有無]
                Select Case nKndGet
                    Case 1, _
                         12, _
                         123
                        ' ReDim to 37 gives indices 0 to 36. Index 0 is never written, and entries
                        ' past 36 in the clip row are ignored.
                        ReDim bRetUseA(37)
                        a_ClpAryRow(Header.qClpStrUse, ii, qGet)
                        For jj = 1 To ii
                            If jj > 36 Then Exit For
                            bRetUseA(jj) = b_Cchg(qGet(jj))
                        Next jj
                End Select
                '[項目名]
                Select Case nKndGet
                    Case 2, _
                         12, _
                         123
                        ReDim qRetNmeA(37)
                        a_ClpAryRow(Header.qClpStrNme, ii, qGet)
                        For jj = 1 To ii
                            If jj > 36 Then Exit For
                            qRetNmeA(jj) = qGet(jj)
                        Next jj
                End Select
                '[子項目]
                Select Case nKndGet
                    Case 3, _
                         123
                        ReDim bRetImeA(37)
                        a_ClpAryRow(Header.qClpStrIme, ii, qGet)
                        For jj = 1 To ii
                            If jj > 36 Then Exit For
                            bRetImeA(jj) = b_Cchg(qGet(jj))
                        Next jj
                End Select
            Case 2 '--------------------------------------------------------------------------------ddd
                '○誕生日
                '[利用有無]
                Select Case nKndGet
                    Case 1, _
                         12
                        ' Date, amount and flag headers size the Boolean arrays to 13 (indices 0
                        ' to 12) and copy at most 12 entries.
                        ReDim bRetUseA(13)
                        a_ClpAryRow(Header.qClpDteUse, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            bRetUseA(jj) = b_Cchg(qGet(jj))
                        Next jj
                End Select
                '[項目名]
                Select Case nKndGet
                    Case 2, _
                         12
                        ' The names array is still sized to 37 here, but only indices 1 to 12 are
                        ' filled; the remaining elements keep their default value from the ReDim.
                        ReDim qRetNmeA(37)
                        a_ClpAryRow(Header.ClipboardDateName, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            qRetNmeA(jj) = qGet(jj)
                        Next jj
                End Select
            Case 3 '--------------------------------------------------------------------------------nnn
                '○数値
                '[利用有無]
                Select Case nKndGet
                    Case 1, _
                         12, _
                         1245
                        ReDim bRetUseA(13)
                        a_ClpAryRow(Header.qClpNumUse, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            bRetUseA(jj) = b_Cchg(qGet(jj))
                        Next jj
                End Select
                '[項目名]
                Select Case nKndGet
                    Case 2, _
                         12, _
                         1245
                        ReDim qRetNmeA(37)
                        a_ClpAryRow(Header.ClipboardAmountName, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            qRetNmeA(jj) = qGet(jj)
                        Next jj
                End Select
                '[単位]
                Select Case nKndGet
                    ' Code 45 fills only the units and the comma flags, while 1245 also matches
                    ' the two Select blocks above.
                    Case 45, _
                         1245
                        ReDim nRetKtaA(37)
                        a_ClpAryRow(Header.ClipboardAmountKind, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            ' Each unit text is converted with n_Cchg, and the flag texts
                            ' elsewhere with b_Cchg, before being stored.
                            nRetKtaA(jj) = n_Cchg(qGet(jj))
                        Next jj
                        '[見分]
                        ReDim bRetCmaA(13)
                        a_ClpAryRow(Header.ClipboardAmountComma, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            bRetCmaA(jj) = b_Cchg(qGet(jj))
                        Next jj
                End Select
            Case 4 '--------------------------------------------------------------------------------ccc
                '○チェック
                '[利用有無]
                Select Case nKndGet
                    Case 1, _
                         12
                        ReDim bRetUseA(13)
                        a_ClpAryRow(Header.qClpChkUse, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            bRetUseA(jj) = b_Cchg(qGet(jj))
                        Next jj
                End Select
                '[項目名]
                Select Case nKndGet
                    Case 2, _
                         12
                        ReDim qRetNmeA(37)
                        a_ClpAryRow(Header.ClipboardFlagName, ii, qGet)
                        For jj = 1 To ii
                            If jj > 12 Then Exit For
                            qRetNmeA(jj) = qGet(jj)
                        Next jj
                End Select
        End Select
    End Sub


End Module
