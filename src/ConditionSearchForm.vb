' Lets the user build a grid of search conditions and turns them into an SQL WHERE clause stored
' in SearchData.Sql. Each row holds a chosen item number and its condition settings in hidden
' columns 6 to 9, next to read-only display text in columns 2 and 4. On Load, aSch_Prp formats the
' form and grid; on Shown, aSch_SetCon restores the last grid from SearchData's per-column clip
' strings. Button cells open item selection ("sel1") or condition entry ("sch2") through aZzb_Aaa,
' exchanging values via CurrentSelection and SearchData. The search button saves the grid back,
' builds the SQL, calls RunSearch and closes; b0Evt stays False from Load until Shown finishes.
Option Strict On
Option Explicit On

Imports FarPoint.Win
Imports FarPoint.Win.Spread

''' <summary>
''' 共通条件検索
''' </summary>
''' <remarks></remarks>
Public Class ConditionSearchForm

    ''' <summary>
    ''' 条件検索タイトル
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2FrmTtl As String = "条件検索"

    ''' <summary>
    ''' 条件検索メッセージ
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2FrmMsg As String = _
        "　条件検索する項目と その内容を指定し、条件検索実行してください。"

    ''' <summary>
    ''' 条件列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColCls As Integer = 1

    ''' <summary>
    ''' 条件検索の項目列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColHedN As Integer = 2

    ''' <summary>
    ''' 項目列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColHedS As Integer = 3

    ''' <summary>
    ''' 条件検索の内容列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColConD As Integer = 4

    ''' <summary>
    ''' 条件列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColConS As Integer = 5

    ''' <summary>
    ''' 条件検索の項目番号(隠し）列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColHidHed As Integer = 6

    ''' <summary>
    ''' 条件検索の内容1(隠し）列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColHidCon1 As Integer = 7

    ''' <summary>
    ''' 条件検索の内容2(隠し）列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColHidCon2 As Integer = 8

    ''' <summary>
    ''' 条件許可番号(隠し）列位置
    ''' </summary>
    ''' <remarks></remarks>
    Private Const z2ColHidNbr As Integer = 9


    '---------------------------------------------------------------------------
    '   フォーム
    '---------------------------------------------------------------------------
    '（フォーム)
    Private Sub sch1_FormClosing( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs _
        ) Handles Me.FormClosing

        'フォーカスを親ウインドウに（子ウインドウを隠すごまかし）
        Me.Focus()

    End Sub

    '（ロード時）
    Private Sub sch1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'フォームの初期処理（開始）
        b0Evt = False

        'フォームの設定
        a_FrmHid(Me, True)

        '項目に対する書式の設定
        aSch_Prp()

    End Sub

    '（表示後）
    Private Sub sch1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        '条件検索の「戻し」パターンの作成
        aSch_SetCon()

        'フォームの再表示
        a_FrmCtr(Me, False)

        '条件検索の項目に移動
        aXss_CelMve(ResultSpread, z2ColHedS, 1, True, False, False)

        'マウスポインタを元に戻す
        Me.Cursor = Cursors.Default

        'フォームの初期処理（終了）
        b0Evt = True

    End Sub

    '（パターン呼出）
    Private Sub BtnCll1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BtnCll1.Click

        'パターン呼出
        aSch_Ptn(2)

    End Sub

    '（閉じる）
    Private Sub BtnClo1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BtnClo1.Click

        '終了
        Me.Close()

    End Sub

    '（ヘルプ）
    Private Sub BtnHlp1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles HelpButton.Click

        'ヘルプの表示
        ShowHelp(Me, "sch1")

    End Sub

    '（パターン登録）
    Private Sub BtnReg1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BtnReg1.Click

        'パターン登録
        aSch_Ptn(1)

    End Sub

    '（条件検索実行）
    Private Sub BtnSch1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles BtnSch1.Click

        '検索条件の作成
        aSch_SetDat()

        '検索実行
        RunSearch()

        '終了
        Me.Close()

    End Sub


    '---------------------------------------------------------------------------
    '   スプレッド
    '---------------------------------------------------------------------------
    '（ボタンクリック）
    Private Sub XssSch1_ButtonClicked( _
        ByVal sender As Object, _
        ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs _
        ) Handles ResultSpread.ButtonClicked

        '検索条件プロシージャの選択
        With e
            ' Spread reports zero-based column and row, so adding 1 converts them to the 1-based
            ' positions used by the column constants and the aXss helpers.
            aSch_Btn(.Column + 1, .Row + 1)
        End With

    End Sub

    ''' <summary>
    ''' 検索条件プロシージャの選択
    ''' </summary>
    ''' <param name="nCol">列位置</param>
    ''' <param name="nRow">行位置</param>
    ''' <remarks></remarks>
    Private Sub aSch_Btn(ByVal nCol As Integer, ByVal nRow As Integer)

        ' A value of 0 means the row has no item chosen; the condition branch checks this before
        ' opening the condition dialog.
        Dim nHed As Integer = 0
        ' Every branch acts on the sheet's active row, converted to 1-based, rather than on the
        ' nRow parameter.
        Dim nRowPos As Integer = ResultSpread.ActiveSheet.ActiveRowIndex + 1

        '検索条件プロシージャの選択
        Select Case nCol

            '条件クリア
            Case z2ColCls

                ' Clearing asks for confirmation first; any reply from n_MsgBox other than 1
                ' leaves the row untouched.
                q0Msg = _
                    "条件の" & nRowPos.ToString & "行目をクリアします。" & vbCrLf & vbCrLf & _
                    "クリアしてよろしいですか？"
                q0Ttl = "■ 条件クリア ■"

                '　応答されなかったら終了
                If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then Exit Sub

                ' Clears the visible item name, the visible condition text, and the hidden columns
                ' 6 through 9 in one range; columns 1, 3 and 5 are not touched.
                aXss_Cls(ResultSpread, z2ColHedN, nRowPos, z2ColHedN, nRowPos, True)
                aXss_Cls(ResultSpread, z2ColConD, nRowPos, z2ColConD, nRowPos, True)
                aXss_Cls(ResultSpread, z2ColHidHed, nRowPos, z2ColHidNbr, nRowPos, True)

                '条件検索－項目選択
            Case z2ColHedS

                '項目選択（新規）
                ResetSelectState()
                ' CurrentSelection passes state to and from the "sel1" dialog. It is reset, then
                ' Kind, Display and the starting Selection are set before the call, and IsEntered,
                ' SelectionText and Selection are read after it returns.
                With CurrentSelection
                    .Kind = "hedS"
                    .Display = "項目選択"
                    .Selection = nXss_GetNum(ResultSpread, z2ColHidHed, nRowPos)
                    ' A blank or zero hidden item number reads as 0, so the list opens at item 1
                    ' instead.
                    If .Selection < 1 Then .Selection = 1

                    '項目選択
                    aZzb_Aaa("sel1")

                    '値のセット
                    If .IsEntered Then
                        ' The item name goes to the visible column and the item number to hidden
                        ' column 6, which aSch_SetDat and the condition branch later read.
                        aXss_SetTxt(ResultSpread, z2ColHedN, nRowPos, .SelectionText)
                        aXss_SetTxt(ResultSpread, z2ColHidHed, nRowPos, .Selection.ToString)

                        '　　（項目が変わったら、指定状態をクリアする）
                        aXss_Cls(ResultSpread, z2ColConD, nRowPos, z2ColConD, nRowPos, True)
                        ' This runs whenever the dialog reports an entry, even if the same item
                        ' was picked again. The old condition code and values would not match a
                        ' different item's kind, and the cursor then moves to the condition
                        ' button.
                        aXss_Cls(ResultSpread, z2ColHidCon1, nRowPos, z2ColHidNbr, nRowPos, True)
                        aXss_CelMve(ResultSpread, z2ColConS, nRowPos, True, False, False)
                    End If

                End With


                '条件検索－検索指定
            Case z2ColConS

                '検索条件の項目の読取
                nHed = nXss_GetNum(ResultSpread, z2ColHidHed, nRowPos)

                '項目の報告
                If nHed = 0 Then
                    ' Condition entry needs an item number, because the "sch2" dialog and
                    ' aSch_SetDat both choose their condition codes by item.
                    q0Msg = _
                        "条件検索の項目が選択されていません。" & vbCrLf & vbCrLf & _
                        "まず、条件検索の項目を選択してください。"
                    q0Ttl = "■ 項目未選択 ■"
                    ' The reply is discarded; whatever the answer, the cursor goes back to the
                    ' item column and the handler exits.
                    n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)

                    'カーソル移動
                    aXss_CelMve(ResultSpread, z2ColHedS, nRowPos, True, False, False)

                    Exit Sub

                End If

                '指定状態の読込
                With SearchData
                    ' The SearchData temp fields are in/out for the "sch2" dialog. bTmpEnt starts
                    ' False so that nothing is written back unless the dialog sets it True; the
                    ' row's current values are preloaded so the dialog can show them.
                    .bTmpEnt = False
                    .nTmpHed = nHed
                    .qTmpCon1 = qXss_GetTxt(ResultSpread, z2ColHidCon1, nRowPos)
                    .qTmpCon2 = qXss_GetTxt(ResultSpread, z2ColHidCon2, nRowPos)
                    .nTmpNbr = nXss_GetNum(ResultSpread, z2ColHidNbr, nRowPos)

                    '表示文字はクリア
                    .qTmpConDsp = ""

                    '指定
                    aZzb_Aaa("sch2")

                    '値のセット
                    If .bTmpEnt Then
                        ' Writes the dialog results back: values to columns 7 and 8, the condition
                        ' code to column 9, and the display text to column 4.
                        aXss_SetTxt(ResultSpread, z2ColHidCon1, nRowPos, .qTmpCon1)
                        aXss_SetTxt(ResultSpread, z2ColHidCon2, nRowPos, .qTmpCon2)
                        aXss_SetTxt(ResultSpread, z2ColHidNbr, nRowPos, .nTmpNbr.ToString)
                        aXss_SetTxt(ResultSpread, z2ColConD, nRowPos, .qTmpConDsp)
                    End If

                End With

        End Select

    End Sub


    '---------------------------------------------------------------------------
    '   画面入出力
    '---------------------------------------------------------------------------

    '（項目に対する書式の設定）
    Private Sub aSch_Prp()

        ' aPrp_Ari is True; it is passed to aXss_Ini and also compared with b_Dev() to choose how
        ' hidden columns are shown.
        Const aPrp_Ari As Boolean = True
        Dim nCol As Integer = 0

        '表題の設定
        ApplyFormStyle(Me, StatusLabel, z2FrmTtl, z2FrmMsg)

        'マウスカーソルを合わせたときのポップアップメッセージを設定する
        a_TolTip(HelpButton, "表示しているウインドウのヘルプを表示します", 500, 5000)


        '基本プロパティの設定
        aXss_Ini(ResultSpread, 1, aPrp_Ari, True, True, False, False, False, False, True, True)

        'シートのクリア
        ApplySpreadColors(ResultSpread, 1, 1)


        '条件検索　表示列を入力できないテキストにする
        Dim oCob As New CellType.TextCellType
        ' The loop runs for nCol = 2 and 4 only, the item-name and condition-display columns
        ' (0-based indexes 1 and 3). Making them non-focusable text cells means the user changes
        ' them through the button columns handled by aSch_Btn.
        With ResultSpread
            For nCol = z2ColHedN To z2ColConD Step 2
                With .ActiveSheet.Columns(nCol - 1)
                    .CellType = oCob
                    .CanFocus = False
                End With
            Next

            'セル背景色の設定
            aXss_RowAlternation(ResultSpread, Color.WhiteSmoke, Color.MintCream)

            '隠し列は表示する
            With .ActiveSheet
                ' When b_Dev() returns True, hidden columns 6 to 9 are made visible at double
                ' width. Otherwise they keep their current visibility and only the condition
                ' display column is doubled.
                If b_Dev() = aPrp_Ari Then
                    For nCol = z2ColHidHed To z2ColHidNbr
                        With .Columns(nCol - 1)
                            .Width *= 2
                            .Visible = True
                        End With
                    Next
                Else
                    With .Columns(z2ColConD - 1)
                        .Width *= 2
                    End With
                End If
            End With

        End With

    End Sub

    ''' <summary>
    ''' パターン呼出、パターン登録
    ''' </summary>
    ''' <param name="nKnd">種別（1=登録，2=呼出）</param>
    ''' <remarks></remarks>
    Private Sub aSch_Ptn(ByVal nKnd As Integer)

        ' Starts empty; after a successful "shc" call its contents are pasted over the whole
        ' sheet.
        Dim qDat As String = ""

        '種別の選択
        Select Case nKnd

                'パターン登録
            Case 1

                ' Saving copies the whole sheet, hidden columns included, as clip text under
                ' pattern number SelectedIndex + 1. The AND/OR choice lives in the radio buttons,
                ' not the sheet, so it is not part of the pattern.
                q0Msg = _
                    "現在表示している項目と内容を、パターン登録します。" & vbCrLf & vbCrLf & _
                    "（AND検索／OR検索は登録対象外です）" & vbCrLf & vbCrLf & _
                    "登録してよろしいですか？"
                q0Ttl = "■ 条件検索 ■"

                '　応答されなかったら終了
                If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then Exit Sub

                'パターン登録
                With ResultSpread.ActiveSheet
                    If ProcessData( _
                        "shr", _
                        PatternCombo.SelectedIndex + 1, _
                        n0DmyA, _
                        0, _
                        qXss_GetClp(ResultSpread, 1, 1, .ColumnCount, .RowCount, False) _
                        ) = True Then

                        q0Msg = "条件検索パターンを登録できました。" & vbCrLf & vbCrLf & _
                                "（AND検索／OR検索は、登録しません）"
                        q0Ttl = "■ 条件検索 ■"
                        ' The confirmation appears only when ProcessData returns True; on False
                        ' nothing further is shown here.
                        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)

                    End If
                End With

                'パターン呼出
            Case 2

                q0Msg = _
                    "条件検索パターンを呼び出し、表の項目と内容をそれに変更します。" & vbCrLf & vbCrLf & _
                    "（AND検索／OR検索は登録対象外ですので、適宜指定してください）" & vbCrLf & vbCrLf & _
                    "よろしいですか？"
                q0Ttl = "■ 条件検索 ■"

                '　応答されなかったら終了
                If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then Exit Sub


                'パターン呼出し
                With ResultSpread.ActiveSheet
                    ' Recall replaces every cell from (1,1) to the sheet's column and row counts,
                    ' hidden columns included, and leaves the AND/OR radio buttons as they are.
                    If ProcessData( _
                        "shc", _
                        PatternCombo.SelectedIndex + 1, _
                        n0DmyA, _
                        0, _
                        qDat _
                        ) Then
                        ' Pasting the same rectangle that registration copied keeps each row's
                        ' hidden item number and condition code aligned with its display text.
                        aXss_SetClp(ResultSpread, 1, 1, .ColumnCount, .RowCount, qDat, False, True)

                    End If
                End With

        End Select

    End Sub


    ''' <summary>
    ''' 検索条件の読込
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub aSch_SetCon()

        ' nPtnMax is 1, so the combo gets the single entry "パターン1". It is then hidden, which means
        ' registration and recall always use pattern number 1.
        Const aSch_Ari As Boolean = True
        Dim nTyp As Integer = 0
        Dim nRowCnt As Integer = 0
        Dim nPtnMax As Integer = 1   'パターン1件しか登録できません

        'ボタンの方向の読込
        If SearchData.bAnd = aSch_Ari Then
            RadAnd1.Checked = True
        Else
            OrRadio.Checked = True
        End If

        '検索条件の読込
        With ResultSpread
            ' Layout is suspended while six column pastes run and resumed afterwards.
            .SuspendLayout()

            '行数の取得
            nRowCnt = .ActiveSheet.RowCount

            With SearchData
                ' Each column is restored from its own clip string, written by aSch_SetDat over
                ' the same row range 1 to nRowCnt, so hidden numbers stay on the same rows as
                ' their display text.
                aXss_SetClp(ResultSpread, z2ColHedN, 1, z2ColHedN, nRowCnt, .ClipHeader, False, True)
                aXss_SetClp(ResultSpread, z2ColConD, 1, z2ColConD, nRowCnt, .ClipCondition, False, True)

                aXss_SetClp(ResultSpread, z2ColHidHed, 1, z2ColHidHed, nRowCnt, .HiddenClipHeader, False, True)
                aXss_SetClp(ResultSpread, z2ColHidCon1, 1, z2ColHidCon1, nRowCnt, .HiddenClipCondition1, False, True)
                aXss_SetClp(ResultSpread, z2ColHidCon2, 1, z2ColHidCon2, nRowCnt, .HiddenClipCondition2, False, True)
                aXss_SetClp(ResultSpread, z2ColHidNbr, 1, z2ColHidNbr, nRowCnt, .HiddenClipNumber, False, True)

            End With
            .ResumeLayout()

        End With

        '条件検索のコンボボックスにパターンの登録数を設定
        With PatternCombo
            For nTyp = 1 To nPtnMax
                .Items.Add("パターン" & nTyp.ToString)
            Next

            ' Index 0 maps to pattern number 1 in aSch_Ptn, which adds 1 to SelectedIndex.
            .SelectedIndex = 0
            .Visible = False
        End With

    End Sub


    ''' <summary>
    ''' 検索条件の作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub aSch_SetDat()
        ' bAnd is never changed, so the later test .bAnd = bAnd simply checks whether AND was
        ' selected.
        Dim bAnd As Boolean = True
        Dim nTyp As Integer = 0
        Dim nCnt As Integer = 0
        Dim nHed As Integer = 0
        Dim nCon As Integer = 0
        Dim nRow As Integer = 0
        Dim nRowCnt As Integer = 0

        Dim nYmd1 As Integer = 0
        Dim nYmd2 As Integer = 0
        Dim nYam As Integer = 0

        Dim qHed As String = ""
        Dim qCon1 As String = ""
        Dim qCon2 As String = ""
        ' Resized at 525; index 0 is never used, and conditions occupy indexes 1 to nCnt.
        Dim qKen(0) As String

        'データの読込
        With SearchData
            ' The grid snapshot and the AND/OR flag are saved before any SQL is built, so
            ' aSch_SetCon can restore the grid next time even when no condition results.
            .SearchEnabled = True
            .bAnd = RadAnd1.Checked

            '行数の取得
            nRowCnt = ResultSpread.ActiveSheet.RowCount

            .ClipHeader = qXss_GetClp(ResultSpread, z2ColHedN, 1, z2ColHedN, nRowCnt, False)
            .ClipCondition = qXss_GetClp(ResultSpread, z2ColConD, 1, z2ColConD, nRowCnt, False)

            .HiddenClipHeader = qXss_GetClp(ResultSpread, z2ColHidHed, 1, z2ColHidHed, nRowCnt, False)
            .HiddenClipCondition1 = qXss_GetClp(ResultSpread, z2ColHidCon1, 1, z2ColHidCon1, nRowCnt, False)
            .HiddenClipCondition2 = qXss_GetClp(ResultSpread, z2ColHidCon2, 1, z2ColHidCon2, nRowCnt, False)
            .HiddenClipNumber = qXss_GetClp(ResultSpread, z2ColHidNbr, 1, z2ColHidNbr, nRowCnt, False)
            ' Sized nRowCnt + 1 so that one slot per row, counted from 1, always fits.
            ReDim qKen(nRowCnt + 1)


            ' Only rows with a nonzero hidden item number produce a condition; blank rows are
            ' skipped without affecting numbering.
            For nRow = 1 To nRowCnt
                nHed = nXss_GetNum(ResultSpread, z2ColHidHed, nRow)
                If nHed <> 0 Then

                    '項目番号
                    nCon = nXss_GetNum(ResultSpread, z2ColHidNbr, nRow)

                    '項目
                    qHed = "[" & GetHeadingLabel(nHed, "", False, 0, False) & "]"
                    ' nCnt rises before the code is matched. A code that fits no Case below leaves
                    ' qKen(nCnt) as Nothing, which VB compares equal to "", so the join loop skips
                    ' it.
                    nCnt += 1

                    '項目の種類による条件の作成
                    Select Case nHed

                            '文字
                        Case 1 To 36, 78 To 86
                            ' Text items 1 to 36 and 78 to 86 use codes 101 to 104. For 101 with
                            ' value v, the result is "[name] LIKE'%" followed by q_SqlWld(v) and
                            ' "%'".
                            Select Case nCon

                                'を含む
                                Case 101
                                    qCon1 = qXss_GetTxt(ResultSpread, z2ColHidCon1, nRow)
                                    qKen(nCnt) = qHed & " LIKE'%" & q_SqlWld(qCon1) & "%'"

                                    'を含まない
                                Case 102
                                    qCon1 = qXss_GetTxt(ResultSpread, z2ColHidCon1, nRow)
                                    qKen(nCnt) = qHed & " NOT LIKE'%" & q_SqlWld(qCon1) & "%'"

                                    '空白
                                Case 103
                                    qKen(nCnt) = qHed & "=''"
                                    '空白以外
                                Case 104
                                    qKen(nCnt) = qHed & "<>''"

                            End Select

                            '日付／数値
                        Case 37 To 48, 75, 77
                            Select Case nCon

                                '～～の内にある
                                Case 201
                                    ' Both bounds pass through n_Dte and are inserted as plain
                                    ' integers; BETWEEN includes both ends.
                                    nYmd1 = n_Dte(qXss_GetTxt(ResultSpread, z2ColHidCon1, nRow))
                                    nYmd2 = n_Dte(qXss_GetTxt(ResultSpread, z2ColHidCon2, nRow))
                                    qKen(nCnt) = qHed & " BETWEEN " & nYmd1.ToString & " AND " & nYmd2.ToString

                                    '～～の内にない
                                Case 202
                                    nYmd1 = n_Dte(qXss_GetTxt(ResultSpread, z2ColHidCon1, nRow))
                                    nYmd2 = n_Dte(qXss_GetTxt(ResultSpread, z2ColHidCon2, nRow))
                                    qKen(nCnt) = qHed & " NOT BETWEEN " & nYmd1.ToString & " AND " & nYmd2.ToString

                                    '0を含む
                                Case 203
                                    qKen(nCnt) = qHed & "=0"
                                    '0を含まない
                                Case 204
                                    qKen(nCnt) = qHed & "<>0"
                                    '年度指定
                                Case 211 To 222
                                    ' Codes 211 to 222 give nYam values 1 to 12; for example, 215
                                    ' gives 5 and the condition "BETWEEN 5 AND 5.99".
                                    nYam = nCon - 210
                                    ' Picks the two digits above the last two: a date 20240315
                                    ' gives MOD 10000 = 315, /100 = 3.15, which falls in 3 to 3.99
                                    ' for code 213 (March).
                                    qKen(nCnt) = "((" & qHed & " MOD 10000) / 100) BETWEEN " & nYam.ToString & " AND " & nYam.ToString & ".99"
                            End Select

                            '数字／バイナリー
                        Case 49 To 60, 73, 74, 76
                            Select Case nCon

                                '～～の内にある
                                Case 301
                                    qCon1 = qXss_GetTxt(ResultSpread, z2ColHidCon1, nRow)
                                    qCon2 = qXss_GetTxt(ResultSpread, z2ColHidCon2, nRow)
                                    ' Val reads the leading numeric part of each text, so text
                                    ' without leading digits gives 0. InvariantCulture keeps "."
                                    ' as the decimal point in the SQL, so "12.5" stays "12.5"
                                    ' under any locale.
                                    qKen(nCnt) = qHed & " BETWEEN " & Val(qCon1).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND " & Val(qCon2).ToString(System.Globalization.CultureInfo.InvariantCulture)

                                    '～～の内にない
                                Case 302
                                    qCon1 = qXss_GetTxt(ResultSpread, z2ColHidCon1, nRow)
                                    qCon2 = qXss_GetTxt(ResultSpread, z2ColHidCon2, nRow)
                                    qKen(nCnt) = qHed & " NOT BETWEEN " & Val(qCon1).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND " & Val(qCon2).ToString(System.Globalization.CultureInfo.InvariantCulture)

                                    '0を含む
                                Case 303
                                    qKen(nCnt) = qHed & "=0"
                                    '0を含まない
                                Case 304
                                    qKen(nCnt) = qHed & "<>0"

                            End Select

                            'ブール値
                        Case 61 To 72
                            Select Case nCon

                                'レ
                                Case 401
                                    ' Boolean items 61 to 72 take code 401 for True or 402 for
                                    ' False.
                                    qKen(nCnt) = qHed & "=True"
                                    'なし
                                Case 402
                                    qKen(nCnt) = qHed & "=False"

                            End Select
                    End Select
                End If
            Next
        End With

        '検索条件がない場合
        With SearchData
            ' With no row that has an item chosen, Sql is empty and the search runs without a
            ' WHERE clause.
            If nCnt = 0 Then
                .Sql = ""
                Exit Sub
            End If


            '条件の作成
            .Sql = ""
            ' The first nonempty condition is prefixed with " WHERE " and the rest joined by one
            ' operator, without parentheses; for two rows under OR the result is " WHERE a OR b".
            For nTyp = 1 To nCnt
                If qKen(nTyp) <> "" Then
                    '先頭
                    Select Case .Sql
                        Case ""
                            .Sql = " WHERE " & qKen(nTyp)
                            '2行目～
                        Case Else
                            'And条件
                            If .bAnd = bAnd Then
                                ' Every join uses the same operator, taken from the AND/OR radio
                                ' choice saved at 513.
                                .Sql &= " AND "
                                'Or条件
                            Else
                                .Sql &= " OR "
                            End If

                            '条件の追加
                            .Sql &= qKen(nTyp)
                    End Select
                End If
            Next

        End With

    End Sub

End Class
