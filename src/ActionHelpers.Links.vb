' Handles user actions on the main input screens. It links spreadsheet rows on the basic-input
' grid to header fields, and it opens the mailer or a map search from linked values. It also picks
' master values into grid cells, moves through the list grid, reads profile names from presets,
' prints a preview document and polls a remote maintenance flag. Link state lives in
' AaxRecordLoader.Header as one-based row numbers, where zero means unlinked; LinkItem and
' UnlinkItem change those fields and then call aZzc_LnkSet, which redraws the link columns from
' them and saves the header. Each prompt is built in the shared FormUtil.q0Msg and q0Ttl fields
' just before MessageForm.n_MsgBox is called, so no code may rely on their earlier content.
Partial Module ActionHelpers

    '***************************
    '*ローカルバックアップ処理等*
    '***************************
    Public Sub ClearLocalData()
        'ローカル暫定ファイルをフォルダーごとクリアします。
        FormUtil.q0Msg = "ローカルPCにあります、暫定データをクリアします。" & vbCrLf & vbCrLf & _
                      "クリアしてよろしいですか？"
        FormUtil.q0Ttl = "■ ローカルクリア ■"
        ' Only a return of 1 clears the folder. The notice that it is done appears only when
        ' CheckDialogFinish is set.
        If (MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) = 1) Then
            Call FormUtil.a_FolDelMak(FormUtil.o0App.qFolTmp)
            If (AaxRecordLoader.IniData.CheckDialogFinish) Then
                FormUtil.q0Msg = "ローカルPCの暫定データを クリアしました。"
                FormUtil.q0Ttl = "■ ローカルクリア ■"
                ' n0Dmy only absorbs the return value, since the notice needs no answer.
                FormUtil.n0Dmy = MessageForm.n_MsgBox(1, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears one link chosen by nKnd and nLnk: nKnd 1 is the text section with 14 fields, and nKnd
    ''' 2 is the age, years and notice section with 3 fields. qBtn is the caption of the clicked
    ''' link button. aZzc_LnkSet writes "－" on every unlinked row, so that caption means there is
    ''' nothing to clear, and only a notice is shown.
    ''' </summary>
    Public Sub UnlinkItem(ByVal nKnd As Integer, ByVal nLnk As Integer, ByVal qBtn As String)

        If (qBtn = "－") Then
            FormUtil.q0Msg = "項目が紐付けされていません。"
            FormUtil.q0Ttl = "■ 項目紐付け解除 ■"
            FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            Exit Sub
        End If

        FormUtil.q0Msg = qBtn & " 項目の紐付けを解除してよろしいですか？"
        FormUtil.q0Ttl = "■ 項目紐付け解除 ■"
        If (MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) = 1) Then

            With CurrentLink

                ' Zero is the unlinked value that aZzc_LnkSet tests for, so setting a field to 0
                ' drops it from the redraw. An nKnd or nLnk outside the listed cases changes
                ' nothing, but the redraw and save below still run.
                Select Case nKnd
                    Case 1
                        Select Case nLnk
                            Case 1
                                AaxRecordLoader.Header.HeaderZipCode1 = 0
                            Case 2
                                AaxRecordLoader.Header.HeaderAddressZip1 = 0
                            Case 3
                                AaxRecordLoader.Header.HeaderAddress2 = 0
                            Case 4
                                AaxRecordLoader.Header.HeaderAddress3 = 0
                            Case 5
                                AaxRecordLoader.Header.HeaderZipCode2 = 0
                            Case 6
                                AaxRecordLoader.Header.HeaderAddressZip2 = 0
                            Case 7
                                AaxRecordLoader.Header.HeaderName1 = 0
                            Case 8
                                AaxRecordLoader.Header.HeaderName2 = 0
                            Case 9
                                AaxRecordLoader.Header.HeaderName3 = 0
                            Case 10
                                AaxRecordLoader.Header.HeaderMail = 0
                            Case 11
                                AaxRecordLoader.Header.nHedUrl = 0
                            Case 12
                                AaxRecordLoader.Header.HeaderBarcode = 0
                            Case 13
                                AaxRecordLoader.Header.nHedNot = 0
                            Case 14
                                AaxRecordLoader.Header.HeaderPhone = 0
                        End Select
                    Case 2
                        Select Case nLnk
                            Case 1
                                AaxRecordLoader.Header.nHedAge = 0
                            Case 2
                                AaxRecordLoader.Header.nHedYearS = 0
                            Case 3
                                AaxRecordLoader.Header.HeaderSchedule = 0
                        End Select
                        '年齢、年数紐付け処理
                        Select Case nLnk
                            Case 1, 2
                                ' Age and years feed aZzc_AgeYearS, so it runs right after either
                                ' is cleared; aZzc_LnkSet calls it once more after redrawing.
                                Call ActionHelpers.aZzc_AgeYearS()
                        End Select
                End Select
                Call aZzc_LnkSet()

            End With
        End If
    End Sub

    ''' <summary>
    ''' Stores nRow as the one-based grid row of one header field, but only if the link request
    ''' reports entry. CurrentLink is reset and then filled with Kind and LinkNumber first, so the
    ''' values read back after the request belong to this call alone.
    ''' </summary>
    Public Sub LinkItem(ByVal nKnd As Integer, ByVal nLnk As Integer, ByVal nRow As Integer)

        '初期セット
        Call ResetLinkState()
        With CurrentLink
            .Kind = nKnd
            .LinkNumber = nLnk
        End With

        ' The "lnk1" request goes through AppForms.aZzb_Aaa, and CurrentLink.IsEntered is read
        ' only after this call returns, so the result must be in place by then.
        Call AppForms.aZzb_Aaa("lnk1")

        With CurrentLink
            If (.IsEntered) Then
                Select Case nKnd
                    Case 1
                        ' The field is picked from CurrentLink.LinkNumber as it stands after the
                        ' request, not from nLnk. A change made to it there decides which field
                        ' gets the row.
                        Select Case .LinkNumber
                            Case 1
                                AaxRecordLoader.Header.HeaderZipCode1 = nRow
                            Case 2
                                AaxRecordLoader.Header.HeaderAddressZip1 = nRow
                            Case 3
                                AaxRecordLoader.Header.HeaderAddress2 = nRow
                            Case 4
                                AaxRecordLoader.Header.HeaderAddress3 = nRow
                            Case 5
                                AaxRecordLoader.Header.HeaderZipCode2 = nRow
                            Case 6
                                AaxRecordLoader.Header.HeaderAddressZip2 = nRow
                            Case 7
                                AaxRecordLoader.Header.HeaderName1 = nRow
                            Case 8
                                AaxRecordLoader.Header.HeaderName2 = nRow
                            Case 9
                                AaxRecordLoader.Header.HeaderName3 = nRow
                            Case 10
                                AaxRecordLoader.Header.HeaderMail = nRow
                            Case 11
                                AaxRecordLoader.Header.nHedUrl = nRow
                            Case 12
                                AaxRecordLoader.Header.HeaderBarcode = nRow
                            Case 13
                                AaxRecordLoader.Header.nHedNot = nRow
                            Case 14
                                AaxRecordLoader.Header.HeaderPhone = nRow
                        End Select
                    Case 2
                        Select Case .LinkNumber
                            Case 1
                                AaxRecordLoader.Header.nHedAge = nRow
                            Case 2
                                AaxRecordLoader.Header.nHedYearS = nRow
                            Case 3
                                AaxRecordLoader.Header.HeaderSchedule = nRow
                        End Select
                End Select
                ' Redraw and save happen only when a link was entered; otherwise the header and
                ' the grid stay as they were.
                Call ActionHelpers.aZzc_LnkSet()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the link marks and buttons on the basic-input grid from the header fields, then
    ''' saves the header under "hed". Layout is suspended around the work so the many cell writes
    ''' are laid out once at ResumeLayout.
    ''' </summary>
    Public Sub aZzc_LnkSet()
        Dim aRow As Integer

        With AppForms.o1FrmAab1
            Call .SuspendLayout()
            'いったん削除
            Call SpreadReader.aXss_Cls(.XssAab1, AppConfig.z1ColAabHed1, AppConfig.z1RowAabStr1, AppConfig.z1ColAabHed1, AppConfig.z1RowAabStr2, True)
            Call SpreadReader.aXss_Cls(.XssAab1, AppConfig.z1ColAabHed2, AppConfig.z1RowAabDte1, AppConfig.z1ColAabHed2, AppConfig.z1RowAabChk2, True)
            'セット
            For aRow = AppConfig.z1RowAabStr1 To AppConfig.z1RowAabStr2
                ' Every row first gets the "－" button, and each nonzero field below then
                ' overwrites its own row. UnlinkItem relies on "－" meaning unlinked.
                Call SpreadReader.aXss_SetBtn(.XssAab1, AppConfig.z1ColAabLnk1, aRow, "－")
            Next

            For aRow = AppConfig.z1RowAabDte1 To AppConfig.z1RowAabDte2
                Call SpreadReader.aXss_SetBtn(.XssAab1, AppConfig.z1ColAabLnk2, aRow, "－")
            Next

            With .XssAab1.ActiveSheet
                ' Header fields hold one-based rows while SetValue takes a zero-based row, hence
                ' the minus one. Each field writes its code into sheet column index 2 and its
                ' label onto the button of the stored row; the codes 1 to 14 match nLnk in
                ' LinkItem for nKnd 1. For example, HeaderMail = 5 writes 10 to sheet row 4 and
                ' puts "メール" on the button of row 5.
                If (AaxRecordLoader.Header.HeaderZipCode1 <> 0) Then 'ZIP1
                    .SetValue(AaxRecordLoader.Header.HeaderZipCode1 - 1, 2, 1)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderZipCode1, "●郵便番号")
                End If

                If (AaxRecordLoader.Header.HeaderAddressZip1 <> 0) Then 'ADR1
                    .SetValue(AaxRecordLoader.Header.HeaderAddressZip1 - 1, 2, 2)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderAddressZip1, "●住所1")
                End If

                If (AaxRecordLoader.Header.HeaderAddress2 <> 0) Then 'ADR2
                    .SetValue(AaxRecordLoader.Header.HeaderAddress2 - 1, 2, 3)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderAddress2, "住所2")
                End If

                If (AaxRecordLoader.Header.HeaderAddress3 <> 0) Then 'ADR3
                    .SetValue(AaxRecordLoader.Header.HeaderAddress3 - 1, 2, 4)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderAddress3, "住所3")
                End If

                If (AaxRecordLoader.Header.HeaderZipCode2 <> 0) Then 'ZIP2
                    .SetValue(AaxRecordLoader.Header.HeaderZipCode2 - 1, 2, 5)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderZipCode2, "○郵便番号")
                End If

                If (AaxRecordLoader.Header.HeaderAddressZip2 <> 0) Then 'ADR2
                    .SetValue(AaxRecordLoader.Header.HeaderAddressZip2 - 1, 2, 6)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderAddressZip2, "○住所")
                End If

                If (AaxRecordLoader.Header.HeaderName1 <> 0) Then 'NME1
                    .SetValue(AaxRecordLoader.Header.HeaderName1 - 1, 2, 7)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderName1, "名前1")
                End If

                If (AaxRecordLoader.Header.HeaderName2 <> 0) Then 'NME2
                    .SetValue(AaxRecordLoader.Header.HeaderName2 - 1, 2, 8)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderName2, "名前2")
                End If

                If (AaxRecordLoader.Header.HeaderName3 <> 0) Then 'NME3
                    .SetValue(AaxRecordLoader.Header.HeaderName3 - 1, 2, 9)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderName3, "名前3")
                End If

                If (AaxRecordLoader.Header.HeaderMail <> 0) Then 'MAL
                    .SetValue(AaxRecordLoader.Header.HeaderMail - 1, 2, 10)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderMail, "メール")
                End If

                If (AaxRecordLoader.Header.nHedUrl <> 0) Then 'URL
                    .SetValue(AaxRecordLoader.Header.nHedUrl - 1, 2, 11)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.nHedUrl, "URL")
                End If

                If (AaxRecordLoader.Header.HeaderBarcode <> 0) Then 'BCD
                    .SetValue(AaxRecordLoader.Header.HeaderBarcode - 1, 2, 12)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderBarcode, "バーコード")
                End If

                If (AaxRecordLoader.Header.nHedNot <> 0) Then 'NOT
                    .SetValue(AaxRecordLoader.Header.nHedNot - 1, 2, 13)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.nHedNot, "重複禁止")
                End If

                If (AaxRecordLoader.Header.HeaderPhone <> 0) Then 'TEL
                    .SetValue(AaxRecordLoader.Header.HeaderPhone - 1, 2, 14)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk1, AaxRecordLoader.Header.HeaderPhone, "電話番号")
                End If

                If (AaxRecordLoader.Header.nHedAge <> 0) Then '年齢
                    ' The second section writes into sheet column index 10 with codes 1 to 3,
                    ' matching nLnk for nKnd 2, and puts its buttons in the second link column.
                    .SetValue(AaxRecordLoader.Header.nHedAge - 1, 10, 1)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk2, AaxRecordLoader.Header.nHedAge, "年齢")
                End If

                If (AaxRecordLoader.Header.nHedYearS <> 0) Then '年数
                    .SetValue(AaxRecordLoader.Header.nHedYearS - 1, 10, 2)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk2, AaxRecordLoader.Header.nHedYearS, "年数")
                End If

                If (AaxRecordLoader.Header.HeaderSchedule <> 0) Then 'お知らせ
                    .SetValue(AaxRecordLoader.Header.HeaderSchedule - 1, 10, 3)
                    Call SpreadReader.aXss_SetBtn(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabLnk2, AaxRecordLoader.Header.HeaderSchedule, "お知らせ")
                End If

            End With

            ' Runs after all marks are written, so it sees the current age and years links.
            Call aZzc_AgeYearS()

            Call .ResumeLayout()
        End With

        '起動プロセスに保存
        FormUtil.b0Dmy = AaxRecordLoader.SaveFile("hed", AaxRecordLoader.Header, False, Nothing)

    End Sub
    'メールソフト起動
    Public Sub OpenMailer()
        ' Opens the mail program addressed to the text of the row linked as mail address. Without
        ' that link it stops with a notice. With an empty address it asks whether to open the
        ' program with no recipient; otherwise it asks the user to confirm the shown address.
        Dim qMal As String = ""

        'メールアドレスフィールド設定
        If (AaxRecordLoader.Header.HeaderMail = 0) Then
            FormUtil.q0Msg = "メールアドレス項目が設定されていません。" &
                          vbCrLf & vbCrLf & "先に、「基本入力」画面の（文字部）項目紐付けで、メールアドレスと紐付けしてください。"
            FormUtil.q0Ttl = "■ メーラー起動 ■"
            FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            Exit Sub
        Else
            'アドレスゲット
            With AppForms.o1FrmAab1
                ' The address is the data-column text of the linked row, taken as it is, with no
                ' format check before it is shown and passed on.
                qMal = SpreadReader.qXss_GetTxt(.XssAab1, AppConfig.z1ColAabDat1, AaxRecordLoader.Header.HeaderMail)
            End With
        End If

        '確認処理
        If qMal = "" Then
            FormUtil.q0Msg = "メールアドレスが入力されていません。" &
                          vbCrLf & vbCrLf & "宛先空欄で、メールソフト（メーラー）を起動しますか？"
            FormUtil.q0Ttl = "■ メーラー起動 ■"
            ' This prompt passes False as the last argument where the other prompts pass True;
            ' either way, only a return of 1 goes on.
            If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, False) <> 1 Then
                Exit Sub
            End If
        Else
            FormUtil.q0Msg = "「" & qMal & "」を宛先にして、メールソフト（メーラー）を起動します。" &
                          vbCrLf & vbCrLf & "よろしいですか？"
            FormUtil.q0Ttl = "■ メーラー起動 ■"
            If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
                Exit Sub
            End If
        End If

        ' Only the recipient is filled; the other five arguments are passed empty.
        Call MessageForm.a_MailExe(qMal, "", "", "", "", "")

    End Sub

    Public Sub aZzc_Map()
        ' Builds a map place URL from the text of the linked address rows and opens it in the
        ' browser. The parts are joined with spaces in the order address 1, 2, 3, and any unlinked
        ' part (row 0) is skipped. Only indices 1 to 3 of nHed are used.
        Dim nErr As Integer = 0
        Dim qAds As String = ""
        Dim qErr As String = ""
        Dim qUrl As String = ""
        Dim nHed(4) As Integer

        With AaxRecordLoader.Header
            nHed(1) = .HeaderAddressZip1
            nHed(2) = .HeaderAddress2
            nHed(3) = .HeaderAddress3
        End With

        'グーグルマップ URL（Ｚ１_住所全部で指定）

        With AppForms.o1FrmAab1
            If (nHed(1) > 0) Then
                qAds = qAds & SpreadReader.qXss_GetTxt(.XssAab1, AppConfig.z1ColAabDat1, nHed(1)) & " "
            End If
            If (nHed(2) > 0) Then
                qAds = qAds & SpreadReader.qXss_GetTxt(.XssAab1, AppConfig.z1ColAabDat1, nHed(2)) & " "
            End If
            If (nHed(3) > 0) Then
                qAds = qAds & SpreadReader.qXss_GetTxt(.XssAab1, AppConfig.z1ColAabDat1, nHed(3))
            End If
        End With

        ' TrimEnd drops the trailing separator. When nothing is linked or every linked row is
        ' blank, no browser starts and no message appears. The address text is appended to the URL
        ' as it stands.
        If (qAds.TrimEnd <> "") Then
            qUrl = "https://www.google.co.jp/maps/place/" & qAds
            ' On failure b_UrlExe fills nErr and qErr, and both are shown so the user can check
            ' the address.
            If (Not MessageForm.b_UrlExe(qUrl, "", nErr, qErr)) Then
                FormUtil.q0Msg = "ブラウザー起動中にエラーがありました。" &
                              vbCrLf & vbCrLf & "エラー内容(" & nErr & ")： " & qErr &
                              vbCrLf & vbCrLf & "住所内容等をご確認ください。"
                FormUtil.q0Ttl = "■ ブラウザー起動エラー ■"
                FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
            End If
        End If

    End Sub


    '***********************************************************
    '*マーク制御※マークした行は、特定の計算等に利用できます。  *
    '***********************************************************
    Public Sub HandleSpreadCell(ByRef oXss As FarPoint.Win.Spread.FpSpread, ByVal nPrc As Integer, ByVal nCol As Integer, ByVal nRow As Integer)

        ' Handles a cell on one of four grids, told apart by control name, for master-value work.
        ' nPrc picks the action: 2 registers the cell's current text, 3 edits the master, and any
        ' other value calls the master and writes the chosen value back. MasterData is reset and
        ' then filled with Price = nPrc, a Kind code, a caption and the IME flag before the action
        ' runs.
        Dim aSelPrv As String = ""

        Call ResetMasterState()
        With AaxRecordLoader.MasterData
            .Price = nPrc
            Select Case oXss.Name
                Case "XssAab1" '２
                    ' Kind encodes the grid and the position. It is 1000 plus the row for XssAab1
                    ' and XssStr1, 2000 plus (column minus 2) for XssAah1, and 3000 plus the row
                    ' for XssXpd1; for example, column 5 of XssAah1 gives 2003.
                    .Kind = 1000 + nRow
                    .KindText = SpreadReader.qXss_GetTxt(oXss, AppConfig.z1ColAabNme1, nRow)
                    ' Cells is zero-based, so nRow - 1 is the clicked row. On this grid the IME
                    ' state comes from that row's column 1 cell, while the other grids take it
                    ' from header flags.
                    .Immediate = (oXss.ActiveSheet.Cells(nRow - 1, 1).ImeMode = ImeMode.On) 'IMEモード取得
                    If (nPrc = 2) Then
                        ' The text registered for nPrc 2 is read from the data column rather than
                        ' from nCol, and it ends with a line break.
                        aSelPrv = SpreadReader.qXss_GetTxt(oXss, AppConfig.z1ColAabDat1, nRow) & vbCrLf
                    End If

                Case "XssAah1" '３４５６
                    .Kind = 2000 + (nCol - 2)
                    .KindText = SpreadReader.qXss_GetHedNme(oXss, 1, nCol)
                    ' A column outside the four string columns leaves Immediate as
                    ' ResetMasterState set it.
                    Select Case nCol
                        Case AppConfig.z1ColAahStr1
                            .Immediate = AaxRecordLoader.Header.bImeAahStr1
                        Case AppConfig.z1ColAahStr2
                            .Immediate = AaxRecordLoader.Header.bImeAahStr2
                        Case AppConfig.z1ColAahStr3
                            .Immediate = AaxRecordLoader.Header.bImeAahStr3
                        Case AppConfig.z1ColAahStr4
                            .Immediate = AaxRecordLoader.Header.bImeAahStr4
                    End Select
                    If (nPrc = 2) Then
                        aSelPrv = SpreadReader.qXss_GetTxt(oXss, nCol, nRow) & vbCrLf
                    End If

                Case "XssXpd1"

                    .Kind = 3000 + nRow
                    .KindText = SpreadReader.qXss_GetTxt(oXss, AppConfig.z1ColXpdHed, nRow)
                    .Immediate = AaxRecordLoader.Header.bImeXpdStr
                    If (nPrc = 2) Then
                        aSelPrv = SpreadReader.qXss_GetTxt(oXss, nCol, nRow) & vbCrLf
                    End If

                Case "XssStr1" '他の計算式等で使用したい場合使い方を追加
                    .Kind = 1000 + nRow
                    .KindText = SpreadReader.qXss_GetHedNme(oXss, 2, 1)
                    ' XssStr1 always writes back to row 1. Kind was already computed from the row
                    ' passed in, so it still varies by row.
                    nRow = 1
            End Select

            ' A grid name not listed above still reaches this step, with only Price set after the
            ' reset.
            Select Case nPrc
                Case 2
                    Call aZzc_MasReg(aSelPrv)
                    Exit Sub
                Case 3
                    Call EditMaster()
                    Exit Sub
                Case Else
                    Call CallMaster()
                    ' The cell is written and the data marked changed only when the master call
                    ' reports Enter; otherwise the grid stays untouched.
                    If (.Enter) Then
                        Call SpreadReader.aXss_SetTxt(oXss, nCol, nRow, .Selection)
                        AppConfig.IsChanged = True
                    End If
            End Select
        End With
    End Sub


    Public Sub OpenCustomMailer()
        ' Runs the same linked-address checks as OpenMailer, but a filled address gets no
        ' confirmation, and the "mlx1" request to AppForms.aZzb_Aaa runs instead of the mail
        ' program. The address read here is used only for the empty check and is not passed on.
        Dim qMal As String = ""

        'メールアドレスフィールド設定
        If (AaxRecordLoader.Header.HeaderMail = 0) Then
            FormUtil.q0Msg = "メールアドレス項目が設定されていません。" &
                          vbCrLf & vbCrLf & "先に、「基本入力」画面の（文字部）項目紐付けで、メールアドレスと紐付けしてください。"
            FormUtil.q0Ttl = "■ 独自メーラー ■"
            FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            Exit Sub
        Else
            'アドレスゲット
            With AppForms.o1FrmAab1
                qMal = SpreadReader.qXss_GetTxt(.XssAab1, AppConfig.z1ColAabDat1, AaxRecordLoader.Header.HeaderMail)
            End With
        End If

        '確認処理
        If qMal = "" Then
            FormUtil.q0Msg = "メールアドレスが入力されていません。" &
                          vbCrLf & vbCrLf & "宛先空欄で、「独自メーラー」を起動しますか？"
            FormUtil.q0Ttl = "■ 独自メーラー ■"
            If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, False) <> 1 Then
                Exit Sub
            End If
        End If

        Call AppForms.aZzb_Aaa("mlx1")

    End Sub

    '****************
    '弊社メンテナンス情報
    '****************
    Public Sub CheckMaintenance(ByVal oLbl As Label, ByRef oTmr As Timer)

        ' Polls the remote maintenance file, and any non-empty reply means maintenance is on: the
        ' label is shown and a notice is displayed. aAns is taken only when b_WebHttpGet returns
        ' True, so both an empty reply and a failed request hide the label.
        Dim aAns As String = ""
        Dim aGet As String = ""
        Dim nPn = 1

        Dim nErr As Integer = 0
        Dim aErb As String = ""
        If (FormUtil.b_WebHttpGet(nPn,
                               "https://www.vendor.example/kob7/kob7mnt.dat",
                               aAns, nErr, aErb)) Then
            aGet = aAns
        End If

        If (aGet = "") Then
            oLbl.Visible = False
        Else
            ' The timer is stopped while the notice is open and restarted afterwards, so it cannot
            ' call this method again and stack a second notice while the first waits for the user.
            ' When no maintenance is found the timer is not touched.
            oTmr.Enabled = False
            oLbl.Visible = True
            FormUtil.q0Msg = "弊社サーバーが、現在メンテナンス中です。" & vbCrLf &
                          "ご迷惑をおかけいたしまして、誠に申し訳ございません。" & vbCrLf & vbCrLf &
                          "事前告知がある場合は 定期メンテナンスで、ない場合は" & _
                          " サーバー障害等の緊急メンテナンスとなります。" & vbCrLf & vbCrLf &
                          "現在処理中のオペレーションは 速やかにそれを終了し、" & _
                          "メンテナンス終了まで しばらくお待ちいただけますよう" & _
                          "お願い申しあげます。" & vbCrLf & vbCrLf &
                          "誠に申し訳ございませんが、ご理解の程お願い申しあげます。" & vbCrLf & vbCrLf &
                          "※メンテナンス終了後は、「初期接続」ウインドウ下部の『顧客番７』最新情報でその説明を記させていただきます。"

            FormUtil.q0Ttl = "■ 弊社サーバーメンテ中 ■"

            FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 120, True)

            oTmr.Enabled = True
        End If

    End Sub

    '*******************
    '*状況表示・メッセージ*
    '*******************          
    Public Sub aZzc_Msg(ByVal bMsg As Boolean, Optional ByVal qMsg As String = "　しばらくお待ちください・・・")
        ' Pass True with a message before long work and False after it. Refresh paints the status
        ' text and the wait cursor at once, before the following work starts; clearing them does
        ' no explicit repaint.
        With AppForms.o1FrmAaa1
            Select Case bMsg
                Case True
                    .StaLbl1.Text = qMsg
                    .Cursor = Cursors.WaitCursor
                    .Refresh()
                Case Else
                    .StaLbl1.Text = ""
                    .Cursor = Cursors.Default
            End Select
        End With
    End Sub

    '***************************
    '*ナビゲート制御（一覧処理）*
    '***************************    
    Public Sub aZzc_NavDsp()
        ' Shows the list position as the one-based current row over the row count, with thousands
        ' separators; row index 1233 of 5000 rows shows "1,234/5,000".
        Dim nRow As Integer = 0, nMax As Integer = 0

        With AppForms.o1FrmAas1.XssAas1.ActiveSheet
            nRow = .ActiveRowIndex + 1
            nMax = .RowCount
        End With
        AppForms.o1FrmAaa1.LblNav1.Text = Format(nRow, "###,###,##0") & "/" & Format(nMax, "###,###,##0")
    End Sub
    '
    Public Sub aZzc_NavMov(ByVal nKnd As Integer)
        ' Moves the active row of the list grid. nKnd 11 goes to the first row, 12 goes back
        ' nJumpAas rows, 13 goes back one, 21 goes forward one, 22 goes forward nJumpAas rows and
        ' 23 goes to the last row. Any other value leaves nMov at 0, which is clamped to row 1.
        Dim nCol As Integer = 0, nMov As Integer = 0
        Dim nRow As Integer = 0, nMax As Integer = 0

        With AppForms.o1FrmAas1.XssAas1.ActiveSheet
            nCol = .ActiveColumnIndex + 1
            nRow = .ActiveRowIndex + 1
            nMax = .RowCount
        End With
        Select Case nKnd
            Case 11 : nMov = 1
            Case 12 : nMov = nRow - AaxRecordLoader.IniData.nJumpAas
            Case 13 : nMov = nRow - 1

            Case 21 : nMov = nRow + 1
            Case 22 : nMov = nRow + AaxRecordLoader.IniData.nJumpAas
            Case 23 : nMov = nMax
        End Select

        ' Clamps the target to 1..nMax. For example, row 3 with a jump of 10 and nKnd 12 gives -7,
        ' which becomes 1. On an empty sheet the first case matches, so nMov becomes 1.
        Select Case nMov
            Case Is < 1 : nMov = 1
            Case Is > nMax : nMov = nMax
        End Select

        ' When the target is the current row there is nothing to leave, so the cell is placed
        ' again with no save prompt and no reload.
        If (nMov = nRow) Then
            Select Case AppConfig.AaaKind
                Case "aas"
                    Call SpreadReader.aXss_CelMve(AppForms.o1FrmAas1.XssAas1, nCol, nMov, True, False, False)
                Case Else
                    Call SpreadReader.aXss_CelMve(AppForms.o1FrmAas1.XssAas1, nCol, nMov, False, False, False)
            End Select
        Else

            Call AppForms.o1FrmAaa1.Focus()
            ' The move happens only when ConfirmSaveChanges returns True; otherwise the grid stays
            ' on the old row.
            If ConfirmSaveChanges() = True Then
                Select Case AppConfig.AaaKind
                    Case "aas"
                        Call SpreadReader.aXss_SelFoc(AppForms.o1FrmAas1.XssAas1, nCol, nMov)
                    Case Else
                        Call SpreadReader.aXss_CelMve(AppForms.o1FrmAas1.XssAas1, nCol, nMov, False, False, False)
                End Select
                Call aZzc_NavDsp()

                '「aas」に対する「aab」でなければ処理しない
                If (AppConfig.AaaKind <> "aas") Then
                    ' LeaveDateColumn runs before LoadAaxToTop, so the date column is left before
                    ' the data for the new row is loaded.
                    Call LeaveDateColumn()
                    Call LoadAaxToTop(True) 'データロード
                End If
            End If
        End If
    End Sub

    '***************
    ''プリンター名称＊
    '***************       
    Public Sub LoadClipboardNames()
        ' Fills AppConfig.ProfileNames(1 to 20) from the twenty preset clipboard strings. Each
        ' string is split into rows, and the first field of its second row becomes the name. A
        ' preset with fewer than two rows, or whose second row yields no field, leaves that entry
        ' unchanged.
        Dim nCol As Integer = 0
        Dim nRow As Integer = 0
        Dim nLop As Integer = 0
        Dim aClp As String = ""
        Dim aArf(0) As String
        Dim aArg(0) As String

        ' One Try covers the whole loop, so an exception ends it, and the names after the failing
        ' preset keep their earlier values.
        Try
            With AaxRecordLoader.Preset
                For nLop = 1 To 20
                    Select Case nLop
                        Case 1 : aClp = .Clipboard01
                        Case 2 : aClp = .Clipboard02
                        Case 3 : aClp = .Clipboard03
                        Case 4 : aClp = .Clipboard04
                        Case 5 : aClp = .Clipboard05
                        Case 6 : aClp = .Clipboard06
                        Case 7 : aClp = .Clipboard07
                        Case 8 : aClp = .Clipboard08
                        Case 9 : aClp = .Clipboard09
                        Case 10 : aClp = .Clipboard10
                        Case 11 : aClp = .Clipboard11
                        Case 12 : aClp = .Clipboard12
                        Case 13 : aClp = .Clipboard13
                        Case 14 : aClp = .Clipboard14
                        Case 15 : aClp = .Clipboard15
                        Case 16 : aClp = .Clipboard16
                        Case 17 : aClp = .Clipboard17
                        Case 18 : aClp = .Clipboard18
                        Case 19 : aClp = .Clipboard19
                        Case 20 : aClp = .Clipboard20
                    End Select
                    ' aArg and aArf are used from index 1, so aArg(2) is the second row and
                    ' aArf(1) is its first field.
                    Call FormUtil.a_ClpAryRow(aClp, nRow, aArg)
                    If (nRow >= 2) Then 'Z02名は２行目以降に存在
                        Call FormUtil.a_ClpAryCol(aArg(2), nCol, aArf)
                        If (nCol >= 1) Then
                            AppConfig.ProfileNames(nLop) = aArf(1)
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
        End Try

    End Sub

    '**********************************
    ''C1PDF,XDOCのボタン出力処理(共通)＊
    '********************************** '
    Public Sub aZzc_PrnPdf(ByRef oXpv As C1.Win.C1Preview.C1PrintPreviewControl, ByRef oXpd As C1.C1Preview.C1PrintDocument, ByVal nKnd As Integer)
        ' Prints the preview document for nKnd 1; any other value does nothing. When the local
        ' settings ask for a changed printer, it switches printer first, and if the switch fails
        ' it neither prints nor switches back.
        Dim bPrnChg As Boolean = False
        Dim aPrinterSettings As Printing.PrinterSettings 'プリンタ制御用オブジェクト

        Dim aPaper As Printing.PaperKind           '変更前のサイズ設定用

        Select Case nKnd
            Case 1
                Try
                    If (AaxRecordLoader.LocalData.PrintChanged) Then
                        bPrnChg = ChangePrinter(1) '設定プリンターに変更
                        If (bPrnChg = False) Then Exit Select
                    End If

                    '-----------------------------
                    aPrinterSettings = New Printing.PrinterSettings

                    ' The preview pane's printer settings replace the new object, so the print
                    ' uses that printer, with the page setup overridden below.
                    aPrinterSettings = oXpv.PreviewPane.PrinterSettings
                    aPaper = oXpd.PageLayout.PageSettings.PaperKind
                    With aPrinterSettings
                        ' The paper size whose kind matches the document's page becomes the
                        ' default, and if none matches, the printer's default size stays.
                        ' Landscape follows the document, and color is the inverse of the mono
                        ' flag.
                        For Each aPaperSize As Printing.PaperSize In .PaperSizes
                            If (aPaperSize.Kind = aPaper) Then
                                .DefaultPageSettings.PaperSize = aPaperSize
                            End If
                        Next

                        .DefaultPageSettings.Landscape = oXpd.PageLayout.PageSettings.Landscape

                        .DefaultPageSettings.Color = Not (AaxRecordLoader.LocalData.bPrnMono)
                    End With
                    ' The copy count comes from the shared print settings in PrintHelpers.o1PrnT.
                    aPrinterSettings.Copies = PrintHelpers.o1PrnT.nCpyS  '部数

                    '-------------------
                    Call oXpd.Print(aPrinterSettings, True)
                Catch ex As Exception
                End Try
                ' The switch back to the standard printer runs after the Try, so a failed print
                ' also gets it, but only if the earlier switch succeeded.
                If (AaxRecordLoader.LocalData.PrintChanged) Then
                    If (bPrnChg) Then bPrnChg = ChangePrinter(2) '標準プリンターに設定変更
                End If

        End Select
    End Sub

End Module
