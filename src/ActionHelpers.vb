' Editing commands for the spreadsheet grids on several forms. The AAB routines count check marks,
' steer the cursor out of a date column, and delete, show or replace a row's PNG image named from
' an ID cell on the AAS grid. The AAH routines cut, copy, paste, insert, delete and move rows of
' the history grid through the o1Row row clipboard. The row count of that grid is held fixed while
' they do so. After each edit they recount the check column header and rebuild the running totals
' with aZzc_AahSum. The module-level structures hold state these routines and other code share,
' such as the clipboard and the row limit.
Partial Module ActionHelpers

    Public Features As FncStr
    Public Find As FndStr
    ''' <summary>
    ''' nAahRowS is the history row limit: the insert and paste warnings, the move-down boundary and
    ''' aZzc_AahRowLN all test against it.
    ''' </summary>
    Public o1Max As MaxStr
    ''' <summary>
    ''' Acts as the row clipboard: ClipText holds one copied history row and nClpRowS is set to 1
    ''' once it is filled, which aZzc_AahRowPst requires before pasting.
    ''' </summary>
    Public o1Row As RowStr
    Public SearchData As SchStr
    Public ScheduleData As SkdStr

    Public CurrentTransfer As DioStr
    Public CurrentLink As LnkStr
    Public CurrentSelection As SelStr
    Public Operation As SlaStr

    ''' <summary>
    ''' Adds to nRetChkS rather than resetting it, so callers must pass 0 for a plain count. Rows
    ''' are 1-based here and shifted to the sheet's 0-based index.
    ''' </summary>
    Public Sub CheckAabRows(ByRef nRetChkS As Integer)

        Dim nRow As Integer = 0

        Dim shtXss1 As FarPoint.Win.Spread.SheetView = o1FrmAab1.XssAab1.ActiveSheet

        For nRow = z1RowAabChk1 To z1RowAabChk2
            Try
                ' Any cell CBool cannot convert throws and is skipped by the empty Catch, so it is
                ' simply not counted.
                If CBool(shtXss1.GetValue((nRow - 1), 9)) = True Then
                    shtXss1.SetValue((nRow - 1), 9, True)
                    nRetChkS += 1
                End If
            Catch ex As Exception

            End Try
        Next

        shtXss1 = Nothing

        ' The total is shown on the second grid, not the checked one.
        Call aXss_SetTxt(o1FrmAab1.XssAab2, 1, z1RowAabChkS, "チェック数：" & nRetChkS)

    End Sub

    ''' <summary>
    ''' When the cursor sits in date column z1ColAabDat2 within the date rows, it is moved to index
    ''' 1, the second column, of the same row. Any exception is swallowed.
    ''' </summary>
    Public Sub LeaveDateColumn()

        Dim nCol As Integer

        Try
            Dim shtXss1 As FarPoint.Win.Spread.SheetView = o1FrmAab1.XssAab1.ActiveSheet

            ' ActiveColumnIndex is 0-based while the z1 constants are 1-based, hence the +1;
            ' ActiveRowIndex is converted the same way below.
            nCol = shtXss1.ActiveColumnIndex + 1

            If nCol = z1ColAabDat2 Then
                Dim nRow As Integer = shtXss1.ActiveRowIndex + 1
                If nRow >= z1RowAabDte1 AndAlso nRow <= z1RowAabDte2 Then
                    shtXss1.ActiveColumnIndex = 1

                End If
            End If

            shtXss1 = Nothing

            Exit Sub

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes the image file for the ID in the AAS grid's active row
    ''' and clears the image cell at (0,0) of XssAab2.
    ''' </summary>
    Public Sub aZzc_AabImgCls()

        Dim nMsg As Integer = 0
        Dim qMsg As String = ""
        Dim qObj As String = ""

        q0Msg = "画像を消去します。" & vbNewLine & vbNewLine &
                "消去してよろしいですか？"
        q0Ttl = "■ 画像消去 ■"

        If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

            With o1FrmAas1
                ' The file name is the ID column value plus "_00.png" in q1FolImg. The same scheme
                ' is used in aZzc_AabImgDsp and aZzc_AabImgSet, so all three work on the same
                ' file.
                qObj = qXss_Idz(.XssAas1, z1ColAasIdz, .XssAas1.ActiveSheet.ActiveRowIndex + 1)
            End With

            If b_FilDel(q1FolImg & qObj & "_00.png", nMsg, qMsg) Then

                o1FrmAab1.XssAab2.ActiveSheet.SetValue(0, 0, Nothing)

            Else
                q0Msg = "ファイルエラーです。" & vbNewLine & vbNewLine &
                        "　＜ご不便をおかけして申し訳ございません＞" & vbNewLine & vbNewLine &
                        "エラー内容(" & nMsg.ToString & ")： " & qMsg
                q0Ttl = "■ ファイルエラー ■"
                n0Dmy = My.Forms.MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the active row's image with b_UrlExe only when b_Dir1 reports through bRet that the
    ''' file exists. If it does not exist, nothing is shown.
    ''' </summary>
    Public Sub aZzc_AabImgDsp()

        Dim bRet As Boolean = False
        Dim qFilFull As String = ""
        Dim qObjFil As String = ""
        Dim nErr As Integer, qErr As String = ""

        With o1FrmAas1
            qObjFil = qXss_Idz(.XssAas1, z1ColAasIdz, .XssAas1.ActiveSheet.ActiveRowIndex + 1)
        End With

        qFilFull = q1FolImg & qObjFil & "_00.png"

        If b_Dir1(qFilFull, bRet, 0, "") Then
            If bRet Then
                Try
                    ' A failed open is turned into a raised error so the single Catch below builds
                    ' the message from its code and text.
                    If Not MessageForm.b_UrlExe(qFilFull, "", nErr, qErr) Then Err.Raise(nErr, , qErr)
                Catch ex As Exception
                    ' In Visual Basic a Catch block also fills Err, so Number and Description here
                    ' describe the failure b_UrlExe returned.
                    With Err()
                        q0Msg = "画像表示エラーです。" & vbNewLine & vbNewLine &
                        "　＜ご不便をおかけして申し訳ございません＞" & vbNewLine & vbNewLine &
                        "エラー内容(" & .Number.ToString & ")： " & .Description & vbNewLine & vbNewLine &
                        "エラー内容をご確認ください。"
                        q0Ttl = "■ 画像表示エラー ■"
                        n0Dmy = My.Forms.MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                    End With
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick an image, resizes it into a timestamped temp PNG, shows it in XssAab2 and
    ''' copies it over the row's "_00.png" file.
    ''' </summary>
    Public Sub aZzc_AabImgSet()

        Dim nMsg As Integer = 0
        Dim qMsg As String = ""
        Dim qObj As String = ""
        Dim qObjFil As String = ""
        Dim qObjNew As String = ""
        Dim qFolNew As String = ""

        ' Naming the temp file from the current date and time keeps successive calls from reusing
        ' one file name.
        Dim qDstImg As String = o0App.qFolTmp & n_Dte("now") & n_Tme("now") & ".png"

        ' Static keeps the dialog's start folder between calls. LocalData.FolderPath is read only
        ' once.
        Static qFolBas As String = LocalData.FolderPath

        If b_DiaFilOpn(21, qFolBas, "", qObjNew, False, "") Then

            With o1FrmAas1
                qObjFil = qXss_Idz(.XssAas1, z1ColAasIdz, .XssAas1.ActiveSheet.ActiveRowIndex + 1)
                qObj = q1FolImg & qObjFil & "_00.png"
            End With

            ' Keeps retrying the resize until it succeeds or the user declines a retry in
            ' b_ErrRetry; declining leaves the sheet and the stored image unchanged.
            While b_ImgChgSiz(7, qObjNew, qDstImg, nMsg, qMsg) = False

                If My.Forms.MessageForm.b_ErrRetry(nMsg, "ファイルエラー", qMsg) = False Then
                    Exit Sub
                End If

            End While

            ' The preview is set before the copy, so if the copy then fails the sheet shows the
            ' new image while the file on disk is unchanged.
            Call aXss_SetImgFil(o1FrmAab1.XssAab2, 1, z1RowAabPicImg, qDstImg, 2)

            If b_FilCpy(True, qDstImg, qObj, nMsg, qMsg) = False Then
                q0Msg = "ファイルエラーです。" & vbNewLine & vbNewLine &
                        "　＜ご不便をおかけして申し訳ございません＞" & vbNewLine & vbNewLine &
                        "エラー内容(" & nMsg.ToString & ")： " & qMsg
                q0Ttl = "■ ファイルエラー ■"
                n0Dmy = My.Forms.MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                Exit Sub
            End If

            ' Splits the chosen path to take its folder, so the next dialog opens where this image
            ' was picked. This happens only after a successful copy.
            b0Dmy = b_FilDiv(qObjNew, qFolNew, "", "", "", 0, "")
            qFolBas = qFolNew

        End If

    End Sub

    ''' <summary>
    ''' Counts checked rows in column 0 over every row of the history sheet and writes the total
    ''' under the SummaryFlag caption in the check column header. Like CheckAabRows it adds onto the
    ''' value passed in; callers here pass the literal 0.
    ''' </summary>
    Public Sub UpdateHeaderCheckCount(ByRef nRetChkS As Integer)

        Dim nRow As Integer = 0
        Dim qMsg As String = ""

        Dim shtXss1 As FarPoint.Win.Spread.SheetView
        shtXss1 = o1FrmAah1.XssAah1.ActiveSheet
        For nRow = 1 To shtXss1.RowCount
            Try
                If CBool(shtXss1.GetValue((nRow - 1), 0)) = True Then
                    shtXss1.SetValue((nRow - 1), 0, True)
                    nRetChkS += 1
                End If
            Catch ex As Exception

            End Try
        Next

        shtXss1 = Nothing

        qMsg = Header.SummaryFlag & vbNewLine & "（計：" & nRetChkS.ToString & "）"

        With o1FrmAah1
            Call aXss_SetHedCol(.XssAah1, z1ColAahChk, qMsg)
        End With

    End Sub

    ''' <summary>
    ''' Gathers the filled row count, checked count, last date and last running total from the
    ''' history grid. Each result is added to or left as passed when nothing is found, so callers
    ''' should initialise them.
    ''' </summary>
    Public Sub ReadHistoryInfo(ByRef nRetRowS As Integer, ByRef nRetChkS As Integer, ByRef nRetDteLast As Integer, ByRef qRetDteLast As String, ByRef dRetSum As Double)

        Dim nRow As Integer = 0
        Dim dteXss As Date

        Dim shtXss1 As FarPoint.Win.Spread.SheetView
        shtXss1 = o1FrmAah1.XssAah1.ActiveSheet

        nRetRowS = nZzc_AahExiRowS()

        For nRow = shtXss1.RowCount To 1 Step -1
            Try
                If CBool(shtXss1.GetValue((nRow - 1), 0)) Then
                    nRetChkS += 1
                End If
            Catch ex As Exception

            End Try
        Next

        ' Scans upward so the first convertible date that is not z0DteNon is the latest filled
        ' row. Cells CDate cannot convert throw and are passed over.
        For nRow = shtXss1.RowCount To 1 Step -1
            Try
                dteXss = CDate(shtXss1.GetValue((nRow - 1), 1))
                If dteXss.ToShortDateString <> z0DteNon Then
                    nRetDteLast = n_Dte(dteXss.ToShortDateString)
                    qRetDteLast = q_Dte(nRetDteLast, False, 11)
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next

        ' Column 7 holds the running total written by aZzc_AahSum, so the lowest non-zero value is
        ' the grand total. For example, totals 100, 100, 150 yield 150.
        For nRow = shtXss1.RowCount To 1 Step -1
            Try
                If shtXss1.GetValue((nRow - 1), 7) <> 0 Then
                    dRetSum = CDbl(shtXss1.GetValue((nRow - 1), 7))
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next

        shtXss1 = Nothing

    End Sub

    ''' <summary>
    ''' Copies the active history row into the row clipboard for a later aZzc_AahRowPst.
    ''' </summary>
    Public Sub CopyHistoryRow()

        Dim nCelRow As Integer = 0

        nCelRow = o1FrmAah1.XssAah1.ActiveSheet.ActiveRowIndex + 1

        With o1Row

            .nClpRowS = 1
            ' The copied span runs from the check column to z1ColAahNum, all on the active row.
            .ClipText = qXss_GetClp(o1FrmAah1.XssAah1, z1ColAahChk, nCelRow, z1ColAahNum, nCelRow, False)

        End With

        ' The notice shows only when IniData.CheckConfirmDelete is set. The copy is made either way.
        If IniData.CheckConfirmDelete Then
            q0Msg = "現在の履歴行（" & nCelRow.ToString & "行目）を行コピーしました。"
            q0Ttl = "■ 履歴行コピー ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 30, True)
        End If

    End Sub

    ''' <summary>
    ''' Like CopyHistoryRow but also deletes the row after confirmation. The sequence is shared with
    ''' aZzc_AahRowDel.
    ''' </summary>
    Public Sub aZzc_AahRowCut()

        Dim nCelCol As Integer = 0
        Dim nCelRow As Integer = 0

        Call aXss_CelNow(o1FrmAah1.XssAah1, nCelCol, nCelRow)

        q0Msg = "現在の履歴行（" & nCelRow.ToString & "行目）を切り取り、行クリップボードにコピーします。" & vbNewLine & vbNewLine &
                "行切り取りを実行してよろしいですか？"
        q0Ttl = "■ 行切り取り ■"

        If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then
            With o1FrmAah1
                .XssAah1.SuspendLayout()

                ' Before the row changes, the active cell is placed in the sum column of the same
                ' row. The original column is restored afterwards.
                Call aXss_CelMve(.XssAah1, z1ColAahSum, nCelRow, False, False, False)

                With o1Row
                    .nClpRowS = 1
                    .ClipText = qXss_GetClp(o1FrmAah1.XssAah1, z1ColAahChk, nCelRow, z1ColAahNum, nCelRow, False)
                End With

                Call aXss_RowEdt(.XssAah1, "del", nCelRow, 1, Nothing)

                ' The delete dropped one row, so one is added back at the end, keeping the sheet's
                ' row count constant.
                .XssAah1.ActiveSheet.RowCount += 1

                Call aXss_CelMve(.XssAah1, nCelCol, nCelRow, True, False, False)

                Call UpdateHeaderCheckCount(0)

                ' Totals are rebuilt because every row below the cut has shifted up.
                Call aZzc_AahSum()
                .XssAah1.ResumeLayout()
                IsChanged = True
            End With
        End If

    End Sub

    ''' <summary>
    ''' Same sequence as aZzc_AahRowCut without filling the row clipboard.
    ''' </summary>
    Public Sub aZzc_AahRowDel()

        Dim nCelCol As Integer = 0
        Dim nCelRow As Integer = 0

        Call aXss_CelNow(o1FrmAah1.XssAah1, nCelCol, nCelRow)

        q0Msg = "現在の履歴行（" & nCelRow.ToString & "行目）を削除します。" & vbNewLine & vbNewLine &
                "行削除を実行してよろしいですか？"
        q0Ttl = "■ 行削除 ■"

        If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then
            With o1FrmAah1
                .XssAah1.SuspendLayout()

                Call aXss_CelMve(.XssAah1, z1ColAahSum, nCelRow, False, False, False)

                Call aXss_RowEdt(.XssAah1, "del", nCelRow, 1, Nothing)

                .XssAah1.ActiveSheet.RowCount += 1

                Call aXss_CelMve(.XssAah1, nCelCol, nCelRow, True, False, False)

                Call UpdateHeaderCheckCount(0)

                Call aZzc_AahSum()
                .XssAah1.ResumeLayout()
                IsChanged = True
            End With
        End If

    End Sub

    ''' <summary>
    ''' Inserts a blank history row at the cursor. The sheet keeps its fixed size, so when the grid
    ''' is already full the last row is pushed off, and the user must confirm that first.
    ''' </summary>
    Public Sub aZzc_AahRowIns()

        Dim nCelCol As Integer = 0
        Dim nCelRow As Integer = 0

        If nZzc_AahExiRowS() >= o1Max.nAahRowS Then
            q0Msg = "履歴行が最大数（" & Format(o1Max.nAahRowS, "###,###,##0") & "）に達していますので、行挿入すると最後の行が消失します。" & vbNewLine & vbNewLine &
                    "行挿入を実行してよろしいですか？"
            q0Ttl = "■ 行挿入 ■"
            If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then
                Exit Sub
            End If
        End If

        With o1FrmAah1

            .XssAah1.SuspendLayout()

            Call aXss_CelNow(.XssAah1, nCelCol, nCelRow)

            Call aXss_CelMve(.XssAah1, z1ColAahSum, nCelRow, False, False, False)

            Call aXss_RowEdt(.XssAah1, "ins", nCelRow, 1, Nothing)

            ' Removing one row after the insert keeps the row count fixed, so the bottom row is
            ' the one lost.
            .XssAah1.ActiveSheet.RowCount -= 1

            ' The new row has no formatting, so the sum cell gets the header's numeric format and
            ' is locked, matching the other rows.
            Call aXss_FmtNum(.XssAah1, z1ColAahSum, nCelRow, Header.SummaryTotalComma, True, True, True, Header.SummaryTotalKind, False, 0, 0, True)

            Call aXss_CelLok(.XssAah1, z1ColAahSum, nCelRow, Nothing)

            Call aXss_CelMve(.XssAah1, nCelCol, nCelRow, True, False, False)

            Call UpdateHeaderCheckCount(0)

            Call aZzc_AahSum()
            .XssAah1.ResumeLayout()
            IsChanged = True
        End With

    End Sub

    ''' <summary>
    ''' Moves the cursor to column 1 of the first empty row after the filled ones. When the grid is
    ''' full it goes to the last allowed row instead.
    ''' </summary>
    Public Sub aZzc_AahRowLN()

        Dim nRetRowE As Integer = 0

        nRetRowE = nZzc_AahExiRowS()

        With o1FrmAah1
            If nRetRowE < o1Max.nAahRowS Then
                Call aXss_CelMve(.XssAah1, 1, (nRetRowE + 1), True, False, False)
            Else
                Call aXss_CelMve(.XssAah1, 1, o1Max.nAahRowS, True, False, False)
            End If
        End With

    End Sub

    ''' <summary>
    ''' nKnd 1 moves the active row up and 2 moves it down; any other value does nothing. Moving
    ''' above row 1 or below nAahRowS is refused with a notice.
    ''' </summary>
    Public Sub aZzc_AahRowMve(ByVal nKnd As Integer)

        Dim nCelCol As Integer = 0
        Dim nCelRow As Integer = 0
        Dim nCelRowNew As Integer = 0
        Dim qClp As String = ""

        Call aXss_CelNow(o1FrmAah1.XssAah1, nCelCol, nCelRow)

        Select Case nKnd
            Case 1
                If nCelRow = 1 Then
                    q0Msg = "最上行のため、行上移動できません。"
                    q0Ttl = "■ 行移動 ■"
                    n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
                    Exit Sub
                Else
                    nCelRowNew = (nCelRow - 1)
                End If

            Case 2
                If nCelRow = o1Max.nAahRowS Then
                    q0Msg = "最下行のため、行下移動できません。"
                    q0Ttl = "■ 行移動 ■"
                    n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
                    Exit Sub
                Else
                    nCelRowNew = (nCelRow + 1)
                End If

            Case Else
                Exit Sub
        End Select

        With o1FrmAah1

            .XssAah1.SuspendLayout()

            Call aXss_CelMve(.XssAah1, z1ColAahSum, nCelRow, False, False, False)

            ' The row is copied, deleted and re-inserted at the target. For example, moving row 3
            ' down: after deleting it the old row 4 becomes row 3, and inserting at 4 places the
            ' copy below it, swapping the two.
            qClp = qXss_GetClp(o1FrmAah1.XssAah1, z1ColAahChk, nCelRow, z1ColAahNum, nCelRow, False)

            Call aXss_RowEdt(.XssAah1, "del", nCelRow, 1, Nothing)

            Call aXss_RowEdt(.XssAah1, "ins", nCelRowNew, 1, Nothing)

            Call aXss_SetClp(.XssAah1, z1ColAahChk, nCelRowNew, z1ColAahNum, nCelRowNew, qClp, False, True)

            Call aXss_FmtNum(.XssAah1, z1ColAahSum, nCelRowNew, Header.SummaryTotalComma, True, True, True, Header.SummaryTotalKind, False, 0, 0, True)

            Call aXss_CelLok(.XssAah1, z1ColAahSum, nCelRowNew, Nothing)

            Call aXss_CelMve(.XssAah1, nCelCol, nCelRowNew, True, False, False)

            Call UpdateHeaderCheckCount(0)

            ' Passing True clears running totals below the last amount row, since a move can leave
            ' a stale total beneath it.
            Call aZzc_AahSum(True)
            .XssAah1.ResumeLayout()
            IsChanged = True
        End With

    End Sub

    ''' <summary>
    ''' Pastes the row clipboard as a new row at the cursor. The fixed-size rules are the same as in
    ''' aZzc_AahRowIns.
    ''' </summary>
    Public Sub aZzc_AahRowPst()

        Dim nCelCol As Integer = 0
        Dim nCelRow As Integer = 0

        If o1Row.nClpRowS = 0 Then
            q0Msg = "行クリップボードに 行データがありません。" & vbNewLine & vbNewLine &
                    "行コピー及び行切り取りを実行後、行貼り付けを実行してください。"
            q0Ttl = "■ 行貼り付け ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
            Exit Sub
        End If

        If nZzc_AahExiRowS() >= o1Max.nAahRowS Then
            q0Msg = "履歴行が最大数（" & Format(o1Max.nAahRowS, "###,###,##0") & "）に達していますので、行貼り付けを実行すると最後の行が消失します。" & vbNewLine & vbNewLine &
                    "行貼り付けを実行してよろしいですか？"
            q0Ttl = "■ 行貼り付け ■"
            If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then
                Exit Sub
            End If
        End If

        With o1FrmAah1

            .XssAah1.SuspendLayout()

            Call aXss_CelNow(.XssAah1, nCelCol, nCelRow)

            Call aXss_CelMve(.XssAah1, z1ColAahSum, nCelRow, False, False, False)

            Call aXss_RowEdt(.XssAah1, "ins", nCelRow, 1, Nothing)

            .XssAah1.ActiveSheet.RowCount -= 1

            ' The paste span ends at z1ColAahSum, while copy and cut fill the clipboard from check
            ' through z1ColAahNum.
            Call aXss_SetClp(.XssAah1, z1ColAahChk, nCelRow, z1ColAahSum, nCelRow, o1Row.ClipText, False, True)

            Call aXss_FmtNum(.XssAah1, z1ColAahSum, nCelRow, Header.SummaryTotalComma, True, True, True, Header.SummaryTotalKind, False, 0, 0, True)

            Call aXss_CelLok(.XssAah1, z1ColAahSum, nCelRow, Nothing)

            Call aXss_CelMve(.XssAah1, nCelCol, nCelRow, True, False, False)

            Call UpdateHeaderCheckCount(0)

            Call aZzc_AahSum()
            .XssAah1.ResumeLayout()
            IsChanged = True
        End With

    End Sub

    ''' <summary>
    ''' Rewrites column 7 as the running total of column 6 from the first row down to the last row
    ''' with a non-zero amount. For example, amounts 100, 0, 50 give totals 100, 100, 150. Rows
    ''' after that are cleared only when bClsRest is True.
    ''' </summary>
    Public Sub aZzc_AahSum(Optional ByVal bClsRest As Boolean = False)

        ' b0Evt is False while cells are rewritten here and is set back to True at the end.
        b0Evt = False

        Dim nRow As Integer = 0
        Dim nRowLst As Integer = 0
        Dim xTtl As Decimal = 0

        Dim shtXss1 As FarPoint.Win.Spread.SheetView
        shtXss1 = o1FrmAah1.XssAah1.ActiveSheet

        ' Scans upward for the last row with a non-zero amount. Cells that cannot be compared with
        ' 0 throw and are skipped. If no row qualifies, nRowLst stays 0 and no totals are written.
        For nRow = shtXss1.RowCount To 1 Step -1
            Try
                If shtXss1.GetValue((nRow - 1), 6) <> 0 Then
                    nRowLst = nRow
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next

        For nRow = 1 To nRowLst
            ' A Decimal accumulator adds the amounts, and each row's total is written as the loop
            ' passes it.
            xTtl += shtXss1.GetValue((nRow - 1), 6)
            shtXss1.SetValue((nRow - 1), 7, xTtl)
        Next

        If bClsRest Then
            For nRow = (nRowLst + 1) To shtXss1.RowCount
                Call shtXss1.SetValue((nRow - 1), 7, "")
            Next
        End If

        shtXss1 = Nothing

        b0Evt = True
    End Sub

    ''' <summary>
    ''' Freezes the first column plus IniData.nAasFixColS more, and colours the frozen headers.
    ''' </summary>
    Public Sub aZzc_AasFixCol(ByRef oXss As FarPoint.Win.Spread.FpSpread)

        Dim nCol As Integer = 0

        With oXss.ActiveSheet
            ' Both branches give nAasFixColS + 1, so a setting of 0 freezes just the first column.
            If IniData.nAasFixColS = 0 Then
                .FrozenColumnCount = 1
            Else
                .FrozenColumnCount = IniData.nAasFixColS + 1
            End If

            ' Only headers of columns 2 to 12 are restyled; column 1's header is left as is. For
            ' example, a setting of 3 freezes 4 columns: headers 2–4 become maroon bold and 5–12
            ' black regular.
            For nCol = 2 To 12
                If nCol <= .FrozenColumnCount Then
                    With .ColumnHeader.Cells(0, (nCol - 1))
                        .ForeColor = Color.Maroon
                        .Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Bold)
                    End With
                Else
                    With .ColumnHeader.Cells(0, (nCol - 1))
                        .ForeColor = Color.Black
                        .Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular)
                    End With
                End If
            Next

        End With

    End Sub

End Module
