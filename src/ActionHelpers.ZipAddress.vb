' Handles ribbon and menu actions for the customer screens. These include print previews of three
' sheets, enabling ribbon controls behind feature and license checks, running a search, converting
' phone numbers to digits, converting between postal codes and addresses, checking the row limit,
' confirming a save, checking whether a backup is due, filling in missing data files, locking a
' group and creating a new record. Most procedures share the module-level q0Msg, q0Ttl and n0Dmy
' variables to build and show message boxes. Every path that turns on the wait message with
' aZzc_Msg(True) ends at the abt label, which turns it off again. aZzc_ZipAdr finds the dictionary
' file and the linked header rows before it calls aZzc_ZipAdr1 or aZzc_ZipAdr2, and it then sets
' AppConfig.IsChanged, which ConfirmSaveChanges later checks.
Imports C1.Win.C1Ribbon
Imports FarPoint.Win.Spread


Imports C1.C1Zip

Partial Module ActionHelpers

    '----------------------------------------------------------------------------------------------------
    Sub PreviewFirstForm()

        ' Page setup for a preview: margins of 10 on every side, landscape, colour unless the
        ' monochrome preview option is on, smart print taken from the local setting, and the whole
        ' sheet printed.
        Dim oInf As New PrintInfo
        With oInf
            .Preview = True
            With .Margin
                .Left = 10
                .Top = 10
                .Right = 10
                .Bottom = 10
            End With
            .Orientation = PrintOrientation.Landscape
            .ShowColor = Not LocalData.bPrvMono
            .UseSmartPrint = LocalData.PreviewSmooth
            .PrintType = PrintType.All
        End With

        ' PrintInfo must be assigned to the active sheet before PrintSheet runs. Because Preview
        ' is True, PrintSheet opens a print preview instead of sending the sheet straight to the
        ' printer.
        With AppForms.o1FrmAab1.XssAab1
            .ActiveSheet.PrintInfo = oInf
            .PrintSheet(.ActiveSheet)
        End With
        
    End Sub
    
    '----------------------------------------------------------------------------------------------------
    Sub PreviewSecondForm()
        
        ' Uses the same settings as PreviewFirstForm but targets the other form's sheet. A change
        ' to the page setup has to be made in both procedures.
        Dim oInf As New PrintInfo
        With oInf
            .Preview = True
            With .Margin
                .Left = 10
                .Top = 10
                .Right = 10
                .Bottom = 10
            End With
            .Orientation = PrintOrientation.Landscape
            .ShowColor = Not LocalData.bPrvMono
            .UseSmartPrint = LocalData.PreviewSmooth
            .PrintType = PrintType.All
        End With
       
        With AppForms.o1FrmAah1.XssAah1
            .ActiveSheet.PrintInfo = oInf
            .PrintSheet(.ActiveSheet)
        End With
    
    End Sub
   
    '----------------------------------------------------------------------------------------------------
    Sub PrintRowRange()

        ' The row count is read now so that the requested end row can be clamped to the last row
        ' that exists.
        Dim nRowMax As Integer = AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount
        Dim oInf As New PrintInfo
        With oInf
            .Preview = True
            With .Margin
                .Left = 10
                .Top = 10
                .Right = 10
                .Bottom = 10
            End With
            .Orientation = PrintOrientation.Landscape
            .ShowColor = Not LocalData.bPrvMono
            .UseSmartPrint = LocalData.PreviewSmooth
            ' CellRange limits printing to the rows between RowStart and RowEnd.
            .PrintType = PrintType.CellRange
            '
            .RowStart = PrintHelpers.o1PrnT.nStt - 1
            ' nStt and nEnd are treated as 1-based row numbers and converted to 0-based indexes.
            ' For example, nStt=1 and nEnd=50 on a 40-row sheet give RowStart 0 and RowEnd 39,
            ' because the end is clamped to nRowMax-1.
            If .RowStart < 0 Then .RowStart = 0
            .RowEnd = PrintHelpers.o1PrnT.nEnd - 1
            If .RowEnd > (nRowMax - 1) Then .RowEnd = nRowMax - 1
        End With

        With AppForms.o1FrmAas1.XssAas1
            .ActiveSheet.PrintInfo = oInf
            .PrintSheet(.ActiveSheet)
        End With
        
    End Sub
    
    '----------------------------------------------------------------------------------------------------
    Sub SetRibbonEnabled(ByVal qKnd As String, ByVal oRbnGrp As RibbonGroup, ByVal oRbnBtn As RibbonButton, _
                        ByVal oRbnCbo As RibbonComboBox, ByVal bEna As Boolean)
    
        ' qKnd picks the control to update. Each case first forces the control off and exits when
        ' its license or feature check fails; otherwise it applies bEna. A qKnd value not listed
        ' here changes nothing.
        Select Case qKnd

            Case "bcd"
                With oRbnBtn
                    If Features.BarcodeEnabled = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

            ' For "brw", "mal", "mlx" and "mly", a zero o0App.nKndPay disables the button before
            ' the feature flag is even checked.
            Case "brw"
                With oRbnBtn
                    If o0App.nKndPay = 0 Then .Enabled = False : Exit Sub
                    If Features.BrowseEnabled = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
                    
            Case "chg"
                With oRbnBtn
                    If Features.ChangeTracking = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

            ' "fol" is turned off whenever o0App.nKndEdi is 2, whatever bEna says.
            Case "fol"
                With oRbnBtn
                    If o0App.nKndEdi = 2 Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

            ' "img" and "pdf" are turned off when their o1Max limit is zero.
            Case "img"
                With oRbnBtn
                    If o1Max.nImgS = 0 Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
                    
            Case "mal"
                With oRbnBtn
                    If o0App.nKndPay = 0 Then .Enabled = False : Exit Sub
                    If Features.MailEnabled = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
   
             Case "map"
                With oRbnBtn
                    If Features.bMap = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
                
            Case "mlx"
                With oRbnBtn
                    If o0App.nKndPay = 0 Then .Enabled = False : Exit Sub
                    If Features.MultiLineEntry = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

            Case "mly"
                With oRbnBtn
                    If o0App.nKndPay = 0 Then .Enabled = False : Exit Sub
                    If Features.MultiLineLayout = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

            ' Both keys follow one rule, so the two move buttons always share the same state.
            Case "mvh", "mvm"
                With oRbnBtn
                    If Features.MoveEnabled = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
                                        
            Case "pdf"
                With oRbnBtn
                    If o1Max.nPdfS = 0 Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
    
            Case "skd"
                With oRbnBtn
                    If Features.ScheduleEnabled = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With
    
            Case "tln"
                With oRbnBtn
                    If Features.TelephoneLine = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

            ' Only this case acts on the ribbon group, not on a button, so the group argument is
            ' read here and oRbnBtn is not.
            Case "zip"
                With oRbnGrp
                    If Features.bZipAdr = False Then .Enabled = False : Exit Sub
                    .Enabled = bEna
                End With

        End Select
                    
    End Sub

    '----------------------------------------------------------------------------------------------------
    Sub RunSearch()
        
        ' Schedule state is reset first. The label then shows a search-running message in light
        ' green, and BtnFlt1 is enabled while the search is active.
        ResetScheduleState()
       
        With AppForms.o1FrmAas1
            With .LblFlt1
                .Text = "条件検索実行中"
                .BackColor = Color.LightGreen
            End With
            With .BtnFlt1
                .Enabled = True
            End With
        End With
   
        ' The first argument is -1 here, while ConvertPhoneToNumbers passes a row number. If the
        ' load fails, FlowState is set to "abt" and o1FrmAaa1 is closed.
        If LoadAasSheet(-1, 0, 0, True) = False Then
            FlowState = "abt"
            AppForms.o1FrmAaa1.Close()
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    Sub ConvertPhoneToNumbers()

        ' A HeaderPhone of 0 means no text row is linked to the phone number. The user is told to
        ' link one first, and the procedure goes to abt.
        If AaxRecordLoader.Header.HeaderPhone = 0 Then
            q0Msg = "電話番号項目が設定されていません。" & _
            vbCrLf & _
            vbCrLf & _
            "先に、「基本入力」画面の（文字部）項目紐付けで、電話番号と紐付けしてください。"
            q0Ttl = "■ 電話番号数値化 ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
            GoTo abt
        End If

        q0Msg = "電話番号項目（文字" & AaxRecordLoader.Header.HeaderPhone.ToString & "行）で、" & _
        "（文字や記号を取り除いて）半角数値のみにします。" & _
        vbCrLf & _
        vbCrLf & _
        "※一度実行すると、元に戻せません。" & _
        vbCrLf & _
        vbCrLf & _
        "実行してよろしいですか？"
        q0Ttl = "■ 電話番号数値化 ■"
        ' The procedure continues only when the dialog returns 1. The message warns that the
        ' conversion cannot be undone.
        If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo abt

        ' The wait message goes up before any data is changed. Every later exit passes through
        ' abt, which takes it down.
        aZzc_Msg(True, "　電話番号数値化中です。しばらくお待ちください・・・")
        ' ProcessData with "tln" and the linked row number does the actual conversion. A False
        ' result skips the reload.
        If ProcessData("tln", AaxRecordLoader.Header.HeaderPhone, n0DmyA, 0, "") = False Then GoTo abt

        '電話番号更新後、再読込
        If LoadAasSheet(AppForms.o1FrmAas1.XssAas1.ActiveSheet.ActiveRowIndex + 1, 0, 0, True) = False Then
            ' The reload passes the active row index plus one. A failed reload ends the flow the
            ' same way as a failed load in RunSearch.
            FlowState = "abt"
            AppForms.o1FrmAaa1.Close()
        End If

        ' The completion dialog is shown only when the CheckDialogFinish option is on.
        If AaxRecordLoader.IniData.CheckDialogFinish = True Then
            q0Msg = "電話番号数値化が完了しました。"
            q0Ttl = "■ 電話番号数値化 ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
        End If
   
abt:
        aZzc_Msg(False, "　しばらくお待ちください・・・")

    End Sub
    
    '----------------------------------------------------------------------------------------------------
    Sub ApplySpreadColors(ByRef oXss As FarPoint.Win.Spread.FpSpread, _
                    Optional ByVal nHedColS As Integer = 1, Optional ByVal nHedRowS As Integer = 1)

        ' The array has indexes 0 to 12. Only indexes 1–6, 10 and 11 are filled; the rest keep
        ' Color's default value when aXss_ClrXss reads them.
        ReDim o0XssClrA(12)
        o0XssClrA(01) = Color.GhostWhite
        o0XssClrA(02) = Color.DarkGray
        o0XssClrA(03) = Color.DimGray
        o0XssClrA(04) = Color.Gainsboro
        o0XssClrA(05) = Color.DimGray
        o0XssClrA(06) = Color.Gainsboro
        '
        o0XssClrA(10) = BackgroundColor
        o0XssClrA(11) = Color.SteelBlue
        '
        aXss_ClrXss(oXss, o0XssClrA, nHedColS, nHedRowS)
        
    End Sub
    
    '----------------------------------------------------------------------------------------------------

    Sub aZzc_ZipAdr(ByVal nNbr As Integer, ByVal nKnd As Integer)
    
        ' bExs and qPthFil are still set after the dictionary search loop ends. Together they
        ' record which file, if any, was found.
        Dim bExs As Boolean = False
        Dim nAboZ As Integer = 0, nCurZ As Integer = 0, nLenZ As Integer = 0
        Dim qPthPrg As String = "", qPthFil As String = ""

        With AaxRecordLoader.Header
            ' nNbr 2 selects the second postal-code and address pair; any other value selects the
            ' first.
            Select Case nNbr
                Case 2
                    nCurZ = .HeaderZipCode2
                    nAboZ = .HeaderAddressZip2
                Case Else
                    nCurZ = .HeaderZipCode1
                    nAboZ = .HeaderAddressZip1
            End Select
        End With
        
        '郵便番号辞書 探し
        qPthPrg = q_AppPth(True)
        ' Candidate files run from zip99 down to zip39 in the application folder. The
        ' highest-numbered file that exists wins: if zip45 and zip60 both exist, zip60 is used. A
        ' candidate for which b_Dir1 fails is skipped.
        For nLenZ = 99 To 39 Step -1
            qPthFil = qPthPrg & "zip" & nLenZ.ToString & ".mde"
            If b_Dir1(qPthFil, bExs, 0, "") = True Then
                If bExs = True Then Exit For 'nLenZ と qPthFil で確定
            End If
        Next
        ' If no candidate exists, bExs stays False and qPthFil is left holding the zip39 path, so
        ' the procedure has to stop here.
        If bExs = False Then
            q0Msg = "郵便番号辞書ファイルがないか、エラーのため 同機能を利用できません。"
            q0Ttl = "■ 郵便番号住所変換機能 ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
            Exit Sub
        End If

        '項目紐付けがされていない場合、中断
        If nCurZ = 0 Or nAboZ = 0 Then
            q0Msg = "郵便番号と住所の項目が設定されていません。" & _
            vbCrLf & _
            vbCrLf & _
            "「項目設定」で、郵便番号と住所項目を設定してください。"
            q0Ttl = "■ 郵便番号住所変換機能 ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
            Exit Sub
        End If
        
        ' nKnd 2 looks up a postal code from an address; any other value looks up an address from
        ' a postal code.
        Select Case nKnd
            Case 2
                aZzc_ZipAdr2(qPthFil, nCurZ, nAboZ)
            Case Else
                aZzc_ZipAdr1(qPthFil, nCurZ, nAboZ)
        End Select
       
        ' This is set after either conversion returns, whatever its outcome, because the two
        ' sub-procedures report nothing back. As a result, ConfirmSaveChanges will offer to save.
        AppConfig.IsChanged = True

    End Sub
    
    '----------------------------------------------------------------------------------------------------
    Sub aZzc_ZipAdr1(ByVal qPthFil As String, ByVal nHedZ As Integer, ByVal nHedA As Integer)

        ' qCndA starts with one element. Candidates are read from index 1 up to nRet after the
        ' lookup.
        Dim nErr As Integer = 0, nCnd As Integer = 0, nRet As Integer = 0
        Dim qMsg As String = "", qZip As String = ""
        Dim qCndA(0) As String
        
        With AppForms.o1FrmAab1
            ' Reads column 2 of the record sheet, the column both conversions read and write.
            qZip = SpreadReader.qXss_GetTxt(.XssAab1, z1ColAabDat1, nHedZ) 'from 郵便番号列
        End With
        ' When the postal-code cell is empty, the user is told so and the cursor moves to that
        ' cell so the code can be typed in.
        If qZip = "" Then
            q0Msg = "郵便番号データがありません。"
            q0Ttl = "■ 郵便番号住所変換機能 ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)    '選択ﾓｰﾄﾞにする
            With AppForms.o1FrmAab1
                SpreadReader.aXss_CelMve(.XssAab1, z1ColAabDat1, nHedZ, True, False, False)   'nHedZ CELL を選択させる
            End With
            Exit Sub
        End If
        
        q0Msg = "郵便番号（" & qZip & "）より 住所を変換します。" & vbCrLf & vbCrLf & "よろしいですか？"
        q0Ttl = "■ 郵便番号住所変換機能 ■"
        ' Nothing is looked up unless the user confirms with result 1.
        If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then Exit Sub
                    
zip:
        ' Mode 1 looks up an address from a postal code. The two IniData options and the "："
        ' separator are passed through unchanged. On success, nRet holds the match count and qCndA
        ' holds the matches.
        If AccessDatabase.bMdb_ZipAdr(1, AaxRecordLoader.IniData.bChkZipPrf, AaxRecordLoader.IniData.bChkZipWid, _
                            qPthFil, qZip, "：", nRet, qCndA, nErr, qMsg) = False Then
            ' Retries by jumping back while b_ErrRetry returns True. nErr is passed in each time,
            ' so that call decides when to stop.
            If My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qMsg) = True Then GoTo zip
            Exit Sub
        End If
        
        ' With no match the user gets a message. With one match it is written straight to the
        ' address row. With several, the user chooses one.
        Select Case nRet
        
            Case 0
                q0Msg = "郵便番号に合う 住所が見つかりませんでした。"
                q0Ttl = "■ 郵便番号住所変換機能 ■"
                n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
              
            Case 1
                With AppForms.o1FrmAab1
                    SpreadReader.aXss_SetTxt(.XssAab1, z1ColAabDat1, nHedA, qCndA(1))    'to 住所列
                End With
               
            Case Else ' 1＜多

                ' The matches are joined one per line, each ending in CRLF; with nRet=3, ClipText
                ' holds three lines. The selection starts on the first entry.
                Dim oClp As New System.Text.StringBuilder
   
                ResetSelectState()
                With CurrentSelection
                    .Kind = "zip"
                    .Display = "郵便番号住所変換"
                    .Selection = 1
                    .SelectionCount = nRet
                  
                    For nCnd = 1 To nRet
                        oClp.Append(qCndA(nCnd) & vbCrLf)
                    Next
                    .ClipText = oClp.ToString
                End With
              
                ' aZzb_Aaa("sel1") shows the selection list held in CurrentSelection. If IsEntered
                ' is False the user cancelled and nothing is written; otherwise SelectionText goes
                ' to the address row.
                aZzb_Aaa("sel1")
                With CurrentSelection
                    If .IsEntered = False Then Exit Sub
                    With AppForms.o1FrmAab1
                        SpreadReader.aXss_SetTxt(.XssAab1, z1ColAabDat1, nHedA, CurrentSelection.SelectionText)    'to 住所列
                    End With
                End With

        End Select
    
    End Sub
    
    '----------------------------------------------------------------------------------------------------
    Sub aZzc_ZipAdr2(ByVal qPthFil As String, ByVal nHedZ As Integer, ByVal nHedA As Integer)

        ' Works like aZzc_ZipAdr1 in the opposite direction: it reads the address row, looks up in
        ' mode 2 and writes to the postal-code row.
        Dim nErr As Integer = 0, nCnd As Integer = 0, nRet As Integer = 0
        Dim qMsg As String = "", qAdr As String = ""
        Dim qCndA(0) As String
        
        With AppForms.o1FrmAab1
            qAdr = SpreadReader.qXss_GetTxt(.XssAab1, z1ColAabDat1, nHedA) 'from 住所列
        End With
        ' When the address is empty, the user is told so and the cursor moves to the address cell,
        ' as in the postal-code case.
        If qAdr = "" Then
            q0Msg = "住所データがありません。"
            q0Ttl = "■ 郵便番号住所変換機能 ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)    '選択ﾓｰﾄﾞにする
            With AppForms.o1FrmAab1
                SpreadReader.aXss_CelMve(.XssAab1, z1ColAabDat1, nHedA, True, False, False)   'nHedA CELL を選択させる
            End With
            Exit Sub
        End If
        
        q0Msg = "住所（" & qAdr & "）より 郵便番号を変換します。" & vbCrLf & vbCrLf & "よろしいですか？"
        q0Ttl = "■ 郵便番号住所変換機能 ■"
        If My.Forms.MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then Exit Sub
        
adr:
        ' Failures go through b_ErrRetry, as in aZzc_ZipAdr1. Any result other than a retry ends
        ' the procedure with nothing written.
        If AccessDatabase.bMdb_ZipAdr(2, AaxRecordLoader.IniData.bChkZipPrf, AaxRecordLoader.IniData.bChkZipWid, _
                            qPthFil, qAdr, "：", nRet, qCndA, nErr, qMsg) = False Then
            If My.Forms.MessageForm.b_ErrRetry(nErr, "ファイルエラー", qMsg) = True Then GoTo adr
            Exit Sub
        End If
        
        ' Whether there is one match or the user picks one of several, only the leftmost 8
        ' characters of the text reach the postal-code row. Any text after the code in a match is
        ' dropped.
        Select Case nRet
        
            Case 0
                q0Msg = "住所に合う 郵便番号が見つかりませんでした。"
                q0Ttl = "■ 郵便番号住所変換機能 ■"
                n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)
                
            Case 1
                With AppForms.o1FrmAab1
                    SpreadReader.aXss_SetTxt(.XssAab1, z1ColAabDat1, nHedZ, q_StrLft(qCndA(1), 8, 0))    'to 郵便番号列 8桁抽出
                End With
                
            Case Else ' 1＜多
                
                ' The selection list is built exactly as in aZzc_ZipAdr1, so the same dialog
                ' handles both directions.
                Dim oClp As New System.Text.StringBuilder
                
                ResetSelectState()
                With CurrentSelection
                    .Kind = "zip"
                    .Display = "郵便番号住所変換"
                    .Selection = 1
                    .SelectionCount = nRet
                    
                    For nCnd = 1 To nRet
                        oClp.Append(qCndA(nCnd) & vbCrLf)
                    Next
                    .ClipText = oClp.ToString()
                End With
                
                aZzb_Aaa("sel1")
                With CurrentSelection
                    If .IsEntered = False Then Exit Sub
                    With AppForms.o1FrmAab1
                        SpreadReader.aXss_SetTxt(.XssAab1, z1ColAabDat1, nHedZ, q_StrLft(CurrentSelection.SelectionText, 8, 0))   'to 郵便番号列 8桁抽出
                    End With
                End With
        
        End Select
        
    End Sub
    
    '----------------------------------------------------------------------------------------------------

    Function bZzc_AasRowPls(ByVal nGrp As Integer, ByVal nPls As Integer, _
                            ByRef bRetOk As Boolean) As Boolean

        ' The return value tells whether the row count could be found. bRetOk tells whether adding
        ' nPls rows stays within o1Max.nAasRowS. For example, 990 rows plus 20 against a limit of
        ' 1000 gives 1010, so bRetOk is False while the function still returns True. Landing
        ' exactly on the limit is allowed.
        bZzc_AasRowPls = False
        
        Dim nRowNow As Integer = 0 '今の行数
        ' The current group's count comes from the visible sheet. For any other group, ProcessData
        ' with "aas" fills nRowNow; if that fails, the function returns False and leaves bRetOk
        ' untouched.
        If nGrp = o0App.nGrpNow Then
            nRowNow = AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount
        Else
            Dim qMsg As String = ""
            If ProcessData("aas", nGrp, n0DmyA, nRowNow, qMsg) = False Then Exit Function
        End If
        
        If (nRowNow + nPls) > o1Max.nAasRowS Then
            bRetOk = False
        Else
            bRetOk = True
        End If

        Return True
    
    End Function
    
    '----------------------------------------------------------------------------------------------------
    Function ConfirmSaveChanges() As Boolean
    
        ' Returns True only when the caller may go on: when there were no changes, when the user
        ' saved, or when the user chose to discard. A cancel or a failed save returns False and
        ' leaves IsChanged set.
        ConfirmSaveChanges = False
        
        AppForms.o1FrmAaa1.Focus()
        
        If AppConfig.IsChanged = True Then
        
            q0Msg = "現在編集した 顧客のデータが保存されていません。" & _
            vbCrLf & _
            vbCrLf & _
            "保存しますか？"
            q0Ttl = "■ 保存 ■"
            ' Result 1 saves through SaveFile("aax"). Result 2 goes on without saving. Any other
            ' result cancels.
            Select Case My.Forms.MessageForm.n_MsgBox(-2, q0Msg, q0Ttl, 30, True)
                Case 1
                
                    aZzc_Msg(True, "　しばらくお待ちください・・・")
                    If SaveFile("aax", Nothing, False, Nothing) = False Then GoTo abt
                    
                Case 2
                
                    'そのまま終了へ
                Case Else
                    GoTo abt
                    
            End Select
            
        End If
        
        ' IsChanged is cleared only on paths that go on, so a later check won't ask about the same
        ' edits again.
        AppConfig.IsChanged = False
        ConfirmSaveChanges = True
    
abt:
        aZzc_Msg(False, "　しばらくお待ちください・・・")
 
    End Function
    
    '----------------------------------------------------------------------------------------------------
    Function IsBackupDue() As Boolean

        ' Compares the last backup date with today against an interval chosen by the ComboBackup
        ' setting.
        IsBackupDue = False

        Dim nDay As Integer = 0
        Dim qCldBakDte As String = "", qCldTdyDte As String = ""
        
        qCldBakDte = o0App.qCldBak
        ' When no backup has ever been recorded, a fixed old date is used, so the first check is
        ' always due.
        If qCldBakDte = "" Then qCldBakDte = "2001/01/01"
        qCldTdyDte = q_Dte(-1, False, 11)

        ' Setting 1 gives 0 days, which is due on every check. Any value not listed, including 2,
        ' means daily.
        Select Case LocalData.ComboBackup
            Case 1 '毎回
                nDay = 0
            Case 3 '3日置き
                nDay = 3
            Case 4 '週間
                nDay = 7
            Case 5 '2週間
                nDay = 14
            Case 6 '月間
                nDay = 30
            Case 7 '2カ月間
                nDay = 60
            Case 8 '四半期
                nDay = 90
            Case Else '毎日
                nDay = 1
        End Select
        
        ' For example, a weekly setting (7) with the last backup 5 days ago gives 5 < 7, so
        ' nothing is due; at 7 days or more a backup is due.
        If DateDiff(DateInterval.Day, Date.Parse(qCldBakDte), Date.Parse(qCldTdyDte)) >= nDay Then
            IsBackupDue = True
        Else
            IsBackupDue = False
        End If
        
    End Function
    
    '----------------------------------------------------------------------------------------------------
    Function bZzc_DatFill(ByVal qFol As String) As Boolean

        ' For each file index from -2 to nMax, any file missing from qFol is copied from the
        ' template folder; files that already exist are left alone. qFol is joined to the file
        ' name with no separator added, so it must already end with one.
        bZzc_DatFill = False
        Dim bExs As Boolean = False
        
        Dim nErr As Integer = 0, nMax As Integer = 0, nAt0 As Integer = 0
        Dim qMsg As String = "", qFilDan As String = "", qFilFrm As String = ""
        
        qFilFrm = o0App.qFolTpl
        
        nMax = o1Max.GroupLimit
        ' A license text containing "Pro" raises the upper index to 30. The loop then covers 33
        ' files, indexes -2 through 30.
        If InStr(o0App.qPay, "Pro") > 0 Then nMax = 30
        
        For nAt0 = -2 To nMax
        
            qFilDan = GetFileName("bas", nAt0, 0)
            
            ' The first failed check or copy stops the loop. The message at abt then shows nErr
            ' and qMsg from that call.
            If b_Dir1(qFol & qFilDan, bExs, nErr, qMsg) = False Then GoTo abt
            If bExs = False Then
                If b_FilCpy(False, qFilFrm & qFilDan, qFol & qFilDan, nErr, qMsg) = False Then
                    GoTo abt
                End If
            End If
            '
        Next
        
        bZzc_DatFill = True
abt:
        If bZzc_DatFill = False Then
            q0Msg = "データ補充でエラーがありました。" & _
            vbCrLf & _
            vbCrLf & _
            "エラー内容(" & nErr.ToString & ")： " & qMsg
            q0Ttl = "■ データ補充エラー ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
        End If
        
    End Function
    
    '----------------------------------------------------------------------------------------------------
    Function TryAcquireGroup(ByVal nGrp As Integer) As Boolean

        ' Returns True only when nSky_UseCnf returns 1. Results -1 and -2 mean another PC, named
        ' in qUse, holds the group. Any other result is shown as an error together with nErr and
        ' qMsg.
        TryAcquireGroup = False
        Dim nErr As Integer = 0, qMsg As String = "", qUse As String = ""
        
        Select Case CloudSync.nSky_UseCnf(o0App.qNbx, nGrp, qUse, nErr, qMsg)
           
            Case 1
                
            Case -2, -1
            
                q0Msg = "目的のグループ（" & nGrp.ToString & "）「" & o0GrpA(nGrp).qGrp & _
                "」は、他のPC（" & qUse & "）で使用されています。" & vbCrLf & vbCrLf & _
                "そのPCの使用終了を待つか、他のグループに変更してください。"
                q0Ttl = "■ 排他管理 ■"
                n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                Exit Function
                
            Case Else
                q0Msg = "排他管理で、エラーが発生しました。" & vbCrLf & vbCrLf & _
                "エラー内容(" & nErr.ToString & ")： " & qMsg & vbCrLf & vbCrLf & _
                "エラー内容を確認して、ご対応ください。"
                q0Ttl = "■ 排他管理エラー ■"
                n0Dmy = My.Forms.MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                Exit Function
        End Select
       
        TryAcquireGroup = True
    
    End Function
    
    '----------------------------------------------------------------------------------------------------
    Function bZzc_FilNew() As Boolean
    
        ' Reaching the row limit shows a message but still returns True, so callers treat it as
        ' handled, not as a failure. Only a failed bZzf_New("aax") returns False.
        bZzc_FilNew = False
        
        '1グループ保存数チェック
        If AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount >= o1Max.nAasRowS Then
            ' The limit is shown with thousands separators; a limit of 1000 appears as "1,000".
            q0Msg = "1グループ保存数（" & Format(o1Max.nAasRowS, "###,###,##0") & _
            "）をこえるため、これ以上新規作成できません。"
            q0Ttl = "■ 1グループ保存数オーバー ■"
            n0Dmy = My.Forms.MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
            bZzc_FilNew = True
            GoTo abt
        End If
 
        aZzc_Msg(True, "　しばらくお待ちください・・・")
        If bZzf_New("aax") = False Then GoTo abt
        
        bZzc_FilNew = True
        
abt:
        aZzc_Msg(False, "　しばらくお待ちください・・・")
 
    End Function
    

End Module
