Imports C1.Win.C1Ribbon

Public Class MainWindowForm
    Inherits Form

    Friend WithEvents XssHed1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents LblGrp1 As New Label
    Friend WithEvents LblIdz1 As New Label
    Friend WithEvents LblNav1 As New Label
    Friend WithEvents PnlLft1 As New Panel
    Friend WithEvents PnlMid1 As New Panel
    Friend WithEvents StaLbl1 As New ToolStripStatusLabel
    Friend WithEvents BcdBcd1 As New C1.Win.BarCode.C1BarCode

    '（リボンのコマンド）キー → ボタン、制限種類、使える画面
    Private ReadOnly oRbnBtnD As New Dictionary(Of String, RibbonButton)
    ''' <summary>
    ''' Keyed like oRbnBtnD and holds the restriction kind handed to SetRibbonEnabled, with "" for
    ''' none.
    ''' </summary>
    Private ReadOnly oRbnKndD As New Dictionary(Of String, String)
    ''' <summary>
    ''' Matched with Contains against AppConfig.AaaKind, so a value such as "aabaah" allows both
    ''' input screens, and "" allows every screen.
    ''' </summary>
    Private ReadOnly oRbnScrD As New Dictionary(Of String, String)

    Public Sub New()
        InitializeComponent()

        ' 三つの画面（一覧選択・基本入力・履歴入力）を中央パネルの子フォームとして持つ
        AppForms.o1FrmAas1 = New CustomerListForm
        AppForms.o1FrmAab1 = New InspectionSheetForm
        AppForms.o1FrmAah1 = New HistoryForm
        ' TopLevel must be False before a form can go into the panel's controls, because WinForms
        ' refuses to add a top-level form as a child.
        For Each oFrm As Form In {AppForms.o1FrmAas1, AppForms.o1FrmAab1, AppForms.o1FrmAah1}
            oFrm.TopLevel = False
            oFrm.FormBorderStyle = FormBorderStyle.None
            oFrm.Dock = DockStyle.Fill
            oFrm.Visible = False
            PnlMid1.Controls.Add(oFrm)
        Next
        ' "" means no screen has been shown yet, and aAaa_Aaa then skips the save prompt.
        AppConfig.AaaKind = ""
    End Sub

    '---------------------------------------------------------------------------
    '   画面切替　qKnd = "aas":一覧選択 "aab":基本入力 "aah":履歴入力
    '---------------------------------------------------------------------------
    Public Sub aAaa_Aaa(qKnd As String)

        ' Read before AaaKind is overwritten, because the save prompt and the reload choice both
        ' depend on the previous screen.
        Dim qOld As String = AppConfig.AaaKind
        Dim oFrm As Form
        Dim qTtl As String

        Dim bRld As Boolean = False

        ' 一覧へ戻るときは、編集中の顧客を保存するか聞き（取消なら今の画面のまま）、一覧を読み直す
        If qKnd = "aas" AndAlso qOld <> "aas" AndAlso qOld <> "" Then
            If Not ActionHelpers.ConfirmSaveChanges() Then Exit Sub
            bRld = True
        End If

        Select Case qKnd
            Case "aas" : oFrm = AppForms.o1FrmAas1 : qTtl = "一覧選択"
            Case "aah" : oFrm = AppForms.o1FrmAah1 : qTtl = "履歴入力"
            ' Any unknown code opens the basic input screen and is stored as "aab".
            Case Else : qKnd = "aab" : oFrm = AppForms.o1FrmAab1 : qTtl = "基本入力"
        End Select

        AppConfig.AaaKind = qKnd
        For Each oScr As Form In {AppForms.o1FrmAas1, AppForms.o1FrmAab1, AppForms.o1FrmAah1}
            If oScr IsNot oFrm Then oScr.Visible = False
        Next
        oFrm.Visible = True
        oFrm.BringToFront()
        ApplyFormStyle(Me, StaLbl1, qTtl, "")
        ' The button for the screen being shown is disabled and the other two are enabled.
        BtnAas1.Enabled = qKnd <> "aas"
        BtnAab1.Enabled = qKnd <> "aab"
        BtnAah1.Enabled = qKnd <> "aah"
        ' Must come after AaaKind is set above, because usability is computed from it.
        aRbn_Ena()

        ' 一覧から入るときは一覧の選択行の顧客を読み込む（失敗すれば LoadAaxToTop が一覧へ戻す）
        If qKnd <> "aas" AndAlso (qOld = "aas" OrElse qOld = "") Then
            ActionHelpers.LoadAaxToTop(True)
        ElseIf bRld Then
            ' 保存した内容を一覧に出す（選択は表示中の ID の行）
            If Not ActionHelpers.LoadAasSheet(0, 0, 0, True) Then AppConfig.FlowState = "abt" : Me.Close()
        End If

    End Sub

    '---------------------------------------------------------------------------
    '   表示・終了
    '---------------------------------------------------------------------------
    Private Sub MainWindowForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Handlers that check b0Evt, such as CboFix1_SelectedIndexChanged, do nothing during
        ' setup, so setting the combo below writes nothing back to Ini.
        FormUtil.b0Evt = False
        With FormUtil.o0App
            LblApp1.Text = ActionHelpers.qZzc_AppNme(.nKndPay <> 0, .qEdi, .nIstS)
            LblGrp1.Text = FormUtil.o0GrpA(.nGrpNow).qGrp
        End With
        ActionHelpers.aZzc_ClrBakPaint()
        ActionHelpers.ApplySpreadColors(AppForms.o1FrmAas1.XssAas1, 1, 1)
        ActionHelpers.ApplySpreadColors(AppForms.o1FrmAah1.XssAah1, 1, 1)
        ActionHelpers.ChooseQuickSearchColumns(False)
        ActionHelpers.aZzc_AasFixCol(AppForms.o1FrmAas1.XssAas1)
        ' The saved index is clamped into the combo's range, so 7 with five items gives 4 and -1
        ' gives 0.
        CboFix1.SelectedIndex = Math.Min(Math.Max(AaxRecordLoader.IniData.nAasFixColS, 0), CboFix1.Items.Count - 1)

        ' 一覧・基本入力・履歴入力の列幅（一覧の列幅は以後 LoadAasSheet が読込ごとに取得・設定する）
        SpreadReader.aXss_ColWidFil(AppForms.o1FrmAas1.XssAas1, 1, z1ColAasIdz, AaxRecordLoader.LocalData.ClipboardAasWidth)
        SpreadReader.aXss_ColWidFil(AppForms.o1FrmAab1.XssAab1, 1, z1ColAabLnx2, AaxRecordLoader.LocalData.ClipboardAabWidth)
        SpreadReader.aXss_ColWidFil(AppForms.o1FrmAah1.XssAah1, 1, z1ColAahSum, AaxRecordLoader.LocalData.ClipboardAahWidth)

        ' 一覧・基本入力・履歴入力の項目設定（一覧の読込を含む）と、基本入力のボタン・項目紐付け
        AppForms.o1FrmAab1.aAab_Btn()
        ActionHelpers.FormatHeaders(0)
        ' An abort here skips everything below, so no screen is shown and b0Evt stays False.
        If AppConfig.FlowState = "abt" Then Exit Sub
        ActionHelpers.aZzc_LnkSet()

        ' AaaKind is still "" here, so the list is shown without a save prompt or a reload.
        aAaa_Aaa("aas")
        ActionHelpers.aZzc_NavDsp()
        FormUtil.b0Evt = True

    End Sub

    Private Sub MainWindowForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F3：次を検索
        If e.KeyCode = Keys.F3 AndAlso oRbnBtnD("fnx").Enabled Then e.Handled = True : aAaa_Cmd("fnx")
    End Sub

    Private Sub MainWindowForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' エラーでの強制終了（"abt"/"end"）は聞かずに閉じる
        If AppConfig.FlowState = "abt" OrElse AppConfig.FlowState = "end" Then Exit Sub
        ' Cancelling the save prompt keeps the window open.
        If Not ActionHelpers.ConfirmSaveChanges() Then e.Cancel = True : Exit Sub
        ' 画面で変えた Ini（列固定・簡易検索の項目）を終了時に保存
        FormUtil.b0Dmy = AaxRecordLoader.SaveFile("ini", Nothing, False, Nothing)
    End Sub

    '---------------------------------------------------------------------------
    '   左パネル：画面切替・ナビゲート・グループ
    '---------------------------------------------------------------------------
    Private Sub BtnScr_Click(sender As Object, e As EventArgs) Handles BtnAas1.Click, BtnAab1.Click, BtnAah1.Click
        ' Each screen button's Tag holds its screen code.
        aAaa_Aaa(CStr(CType(sender, Control).Tag))
    End Sub

    Private Sub BtnNav_Click(sender As Object, e As EventArgs) _
        Handles BtnNav11.Click, BtnNav12.Click, BtnNav13.Click, BtnNav21.Click, BtnNav22.Click, BtnNav23.Click
        ' Tag holds the numeric navigate code passed to aZzc_NavMov.
        ActionHelpers.aZzc_NavMov(CInt(CType(sender, Control).Tag))
    End Sub

    Private Sub LblGrp1_Click(sender As Object, e As EventArgs) Handles LblGrp1.Click, BtnGrp1.Click
        aAaa_Cmd("grp")
    End Sub

    '---------------------------------------------------------------------------
    '   リボン
    '---------------------------------------------------------------------------
    ' ボタンを一つ加える。qKnd は SetRibbonEnabled の種類（"" は制限なし）、qScr は使える画面
    Private Sub aRbn_Add(oGrp As RibbonGroup, qKey As String, qTxt As String, qKnd As String, qScr As String)
        Dim oBtn As New RibbonButton(qTxt)
        ' Rbn_Click reads this Tag to find the command. A repeated key replaces the dictionary
        ' entries, so aRbn_Ena then sets only the newest button.
        oBtn.Tag = qKey
        AddHandler oBtn.Click, AddressOf Rbn_Click
        oGrp.DropDownItems.Add(oBtn)
        oRbnBtnD(qKey) = oBtn
        oRbnKndD(qKey) = qKnd
        oRbnScrD(qKey) = qScr
    End Sub

    ' 画面と製品の制限に合わせて、各コマンドの使用可否を設定する
    Private Sub aRbn_Ena()
        Dim bEna As Boolean
        For Each qKey As String In oRbnBtnD.Keys
            ' Contains with an empty AaaKind is always True, so before any screen is shown every
            ' screen-limited command counts as usable.
            bEna = oRbnScrD(qKey) = "" OrElse oRbnScrD(qKey).Contains(AppConfig.AaaKind)
            If oRbnKndD(qKey) = "" Then
                oRbnBtnD(qKey).Enabled = bEna
            Else
                ' Restricted commands pass the screen result to SetRibbonEnabled, which sets the
                ' final state.
                ActionHelpers.SetRibbonEnabled(oRbnKndD(qKey), Nothing, oRbnBtnD(qKey), Nothing, bEna)
            End If
        Next
        ' The postal code group is usable only on the basic input screen.
        ActionHelpers.SetRibbonEnabled("zip", RbnZip1, Nothing, Nothing, AppConfig.AaaKind = "aab")
        CboFix1.Enabled = AppConfig.AaaKind = "aas"
    End Sub

    ' 画面上のボタンからリボンのコマンドを押す（使えないときは何もしない）
    Public Sub aRbn_Clk(qKey As String)
        ' Keys starting with "z" are the postal code and address commands, and they also need
        ' RbnZip1 enabled. The key must have been added by aRbn_Add.
        If oRbnBtnD(qKey).Enabled AndAlso (qKey.StartsWith("z") = False OrElse RbnZip1.Enabled) Then aAaa_Cmd(qKey)
    End Sub

    Private Sub Rbn_Click(sender As Object, e As EventArgs)
        aAaa_Cmd(CStr(CType(sender, ToolStripItem).Tag))
    End Sub

    Private Sub CboFix1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboFix1.SelectedIndexChanged
        ' Changes made during startup, while b0Evt is False, are ignored.
        If Not FormUtil.b0Evt Then Exit Sub
        AaxRecordLoader.IniData.nAasFixColS = CboFix1.SelectedIndex
        ActionHelpers.aZzc_AasFixCol(AppForms.o1FrmAas1.XssAas1)
    End Sub

    '---------------------------------------------------------------------------
    '   コマンド実行
    '---------------------------------------------------------------------------
    Public Sub aAaa_Cmd(qKey As String)

        Dim bOk As Boolean = False

        Select Case qKey
            '■顧客ファイル
            Case "new"
                ' 新規作成の前に編集中の顧客を保存するか聞く。作成した顧客を選んで基本入力へ
                If Not ActionHelpers.ConfirmSaveChanges() Then Exit Sub
                ' Cleared so that only a value set during creation counts as a new customer to
                ' select.
                AppConfig.IdzNewCopy = ""
                If ActionHelpers.bZzc_FilNew() AndAlso AppConfig.IdzNewCopy <> "" Then
                    ' A failed list reload ends the application.
                    If Not ActionHelpers.LoadAasSheet(-2, 0, 0, True) Then
                        AppConfig.FlowState = "abt" : Me.Close() : Exit Sub
                    End If
                    ' From the list, switching to aab loads the selected customer. From aab or aah
                    ' no switch reloads, so LoadAaxToTop is called directly.
                    If AppConfig.AaaKind = "aas" Then
                        aAaa_Aaa("aab")
                    Else
                        ActionHelpers.LoadAaxToTop(True)
                    End If
                End If
            Case "cpy" : ActionHelpers.CopyCustomerFile()
            Case "mve" : ActionHelpers.MoveCustomerFile()
            Case "del" : ActionHelpers.aZzc_FilDel()
            Case "flc" : ActionHelpers.CopyCustomerFiles()
            Case "flm" : ActionHelpers.MoveCustomerFiles()
            Case "fld" : ActionHelpers.aZzc_FlxDel()
            Case "grp"
                ' グループを変える前に一覧へ戻る（編集中なら保存を聞く）
                aAaa_Aaa("aas")
                If AppConfig.AaaKind = "aas" Then ActionHelpers.ChangeGroup()
            Case "tln" : ActionHelpers.ConvertPhoneToNumbers()
            Case "imp" : ActionHelpers.RunImportExport(11)
            Case "exp" : ActionHelpers.RunImportExport(12)
            Case "ahi" : ActionHelpers.RunImportExport(21)
            Case "ahe" : ActionHelpers.RunImportExport(22)
            Case "sav"
                ' IsChanged is cleared and the list reloaded only after the save succeeds.
                If AaxRecordLoader.SaveFile("aax", Nothing, False, Nothing) Then
                    AppConfig.IsChanged = False
                    bOk = ActionHelpers.LoadAasSheet(0, 0, 0, True)
                End If
            Case "end" : Me.Close()

            '■検索
            Case "fnd" : ActionHelpers.FindText(True)
            Case "fnx" : ActionHelpers.FindText(False)
            Case "ipf" : ActionHelpers.ChooseQuickSearchColumns(True)
            Case "sch" : AppForms.aZzb_Aaa("sch1")
            Case "flt"
                ActionHelpers.ClearFilter(True, "条件検索で絞り込み中です。", True)

            '■表示・印刷
            Case "prr"
                ActionHelpers.ResetPrintState()
                With AppForms.o1FrmAas1.XssAas1.ActiveSheet
                    ' Passes the row count and the 1-based active row.
                    If PrintHelpers.b_PrnRng(.RowCount, .ActiveRowIndex + 1) Then ActionHelpers.PrintRowRange()
                End With
            Case "prb" : ActionHelpers.PreviewFirstForm()
            Case "prh" : ActionHelpers.PreviewSecondForm()
            Case "prv" : AppForms.aZzb_Aaa("prv1")
            Case "clr"
                Using oDia As New ColorDialog
                    oDia.Color = AppConfig.BackgroundColor
                    ' The colour is stored and repainted only when the dialog returns OK.
                    If oDia.ShowDialog(Me) = DialogResult.OK Then
                        AppConfig.BackgroundColor = oDia.Color
                        ActionHelpers.aZzc_ClrBakPaint()
                    End If
                End Using

            '■基本入力
            Case "img" : ActionHelpers.aZzc_AabImgSet()
            Case "imc" : ActionHelpers.aZzc_AabImgCls()
            Case "imd" : ActionHelpers.aZzc_AabImgDsp()
            Case "zza1" : ActionHelpers.aZzc_ZipAdr(1, 1)
            Case "zaz1" : ActionHelpers.aZzc_ZipAdr(1, 2)
            Case "zza2" : ActionHelpers.aZzc_ZipAdr(2, 1)
            Case "zaz2" : ActionHelpers.aZzc_ZipAdr(2, 2)
            Case "brw" : ActionHelpers.LaunchBrowser()
            Case "map" : ActionHelpers.aZzc_Map()
            Case "mal" : ActionHelpers.OpenMailer()
            Case "mlx" : ActionHelpers.OpenCustomMailer()
            Case "bcd" : aBcd_Dsp()

            '■履歴入力
            Case "rcp" : ActionHelpers.CopyHistoryRow()
            Case "rct" : ActionHelpers.aZzc_AahRowCut()
            Case "rps" : ActionHelpers.aZzc_AahRowPst()
            Case "rdl" : ActionHelpers.aZzc_AahRowDel()
            Case "rin" : ActionHelpers.aZzc_AahRowIns()
            Case "rup" : ActionHelpers.aZzc_AahRowMve(1)
            Case "rdn" : ActionHelpers.aZzc_AahRowMve(2)
            Case "rln" : ActionHelpers.aZzc_AahRowLN()
            Case "sum" : ActionHelpers.aZzc_AahSum()
            Case "hmc", "hmr", "hme"
                ' 履歴の文字列（3-6列）の選択候補：1 選ぶ 2 登録 3 編集
                With AppForms.o1FrmAah1.XssAah1.ActiveSheet
                    ' Uses 1-based columns: only cells between z1ColAahStr1 and z1ColAahStr4 act,
                    ' and any other cell is ignored.
                    If .ActiveColumnIndex + 1 >= z1ColAahStr1 AndAlso .ActiveColumnIndex + 1 <= z1ColAahStr4 Then
                        ' The third letter picks the mode from "cre": hmc gives 1, hmr gives 2 and
                        ' hme gives 3.
                        ActionHelpers.HandleSpreadCell(AppForms.o1FrmAah1.XssAah1, "cre".IndexOf(qKey(2)) + 1,
                                                       .ActiveColumnIndex + 1, .ActiveRowIndex + 1)
                    End If
                End With

            '■ツール・ヘルプ
            Case "hed" : AppForms.aZzb_Aaa("hed1")
            Case "mvh" : AppForms.aZzb_Aaa("mvh1")
            Case "tmp" : ActionHelpers.ClearLocalData()
            Case "fol", "fos"
                ' エクスプローラーは別のプログラム：起動できないときは知らせて続ける
                Try
                    ' "fol" passes 2 and "fos" passes 1.
                    ActionHelpers.OpenFolderInExplorer(Me, If(qKey = "fol", 2, 1))
                Catch ex As Exception
                    FormUtil.q0Msg = "フォルダーを開けませんでした。" & vbCrLf & vbCrLf & "エラー内容： " & ex.Message
                    FormUtil.q0Ttl = "■ フォルダーを開く ■"
                    ' Shown as an error message that closes itself after 30 seconds.
                    FormUtil.n0Dmy = MessageForm.n_MsgBox(4, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
                End Try
            ' The help topic is the screen code plus "1", for example "aab1".
            Case "hlp" : ActionHelpers.ShowHelp(Me, AppConfig.AaaKind & "1")
            Case "wqa" : ActionHelpers.OpenWebSite(True, AppConfig.QuestionUrl)
            Case "wup" : ActionHelpers.OpenWebSite(True, AppConfig.z1UrlUpd)
            Case "wby" : ActionHelpers.OpenWebSite(True, AppConfig.z1UrlBuy)
        End Select

        ' 一覧の選択行が変わる操作のあとはナビゲート表示を合わせる
        If AppConfig.FlowState <> "abt" Then ActionHelpers.aZzc_NavDsp()

    End Sub

    ' バーコード項目の内容を、設定の種類のバーコードで表示する
    Private Sub aBcd_Dsp()
        Dim bOk As Boolean = False
        Dim oImg As Image
        Dim nRow As Integer = AaxRecordLoader.Header.HeaderBarcode
        ' Row 0 means the header names no barcode item.
        If nRow = 0 Then
            FormUtil.q0Msg = "バーコード項目が設定されていません。"
            FormUtil.q0Ttl = "■ バーコード ■"
            FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            Exit Sub
        End If
        ' Encodes the data-column text at that row. A False bOk after the call is treated as data
        ' that cannot become the chosen barcode type.
        oImg = ActionHelpers.oZzc_BcdImg(AaxRecordLoader.IniData.ComboBarcode,
                    SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, z1ColAabDat1, nRow), bOk)
        If Not bOk Then
            FormUtil.q0Msg = "このデータはバーコードにできません。"
            FormUtil.q0Ttl = "■ バーコード ■"
            FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            Exit Sub
        End If
        ' Using disposes the temporary window once the modal ShowDialog returns.
        Using oFrm As New Form
            oFrm.Text = "■ バーコード ■"
            oFrm.StartPosition = FormStartPosition.CenterParent
            ' The client area is the image plus a 24-pixel margin each way, with the image centred
            ' on white.
            oFrm.ClientSize = New Size(oImg.Width + 24, oImg.Height + 24)
            oFrm.Controls.Add(New PictureBox With {.Image = oImg, .Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.CenterImage, .BackColor = Color.White})
            oFrm.ShowDialog(Me)
        End Using
    End Sub

End Class
