' Applies the header settings held in AaxRecordLoader.Header to the spread grids on the list,
' entry, summary and expand screens, and holds related helpers: help lookup, resets for shared
' structures, a default print-format builder and a quick find over the main list. FormatHeaders
' chooses which grids to update from nKnd and feeds the arrays returned by LoadHeaderArrays into
' column visibility, captions and cell formats. ChooseQuickSearchColumns stores the column choice
' in LocalData.ImportHeader, and QuickFind reads that value to pick the column it scans. The reset
' routines put shared structures back to fixed defaults before a dialog or operation fills them.
Option Strict Off
Option Explicit On

Partial Friend Module ActionHelpers

    ''' <summary>
    ''' nKnd picks the blocks to run, and they can overlap: -1, 0 and 1 update the aas list headers,
    ''' 0 and 2 the aab grid, 0 and 3 the aah grids, and 11 the grid passed in oXss. So 0 runs three
    ''' blocks in order, and oXss is read only when nKnd is 11.
    ''' </summary>
    Public Sub FormatHeaders(ByVal nKnd As Integer,
                           Optional ByRef oXss As FarPoint.Win.Spread.FpSpread = Nothing)
        '基本ヘッダー情報設定
        '使用方法：ActionHelpers.FormatHeaders(nKnd ,[oXss])  nKnd=-1:aas(読込なし)　nKnd=0:aab,aah,aas　nKnd=1:aas　nKnd=2:aab　nKnd=3:aah　nKnd=11:xpd [oXss]:xpd
        Dim i0Stt As Integer									'取込開始行
        Dim i0Row As Integer									'取込行
        Dim i0Cll As Integer									'取込列
        ' These one-element arrays are indexed from 1 after each LoadHeaderArrays call, so that
        ' call must supply the larger bounds the loops below read.
        Dim bDmy(0) As Boolean									'ダミー
        Dim bVis(0) As Boolean								    '設定用表示・非表示
        Dim bJbn(0) As Boolean									'実背景色
        Dim nWid(0) As Integer									'設定用幅
        Dim qHed(0) As String									'設定用項目名

        ' Cleared for the whole routine and set back at PRC_ERR, which every path reaches,
        ' including the jump taken when the aas reload fails.
        FormUtil.b0Evt = False
        Select Case nKnd
            ' A range case, so -1, 0 and 1 all refresh the aas captions; only the reload below
            ' tells them apart.
            Case -1 To 1                         'aas
                With AppForms.o1FrmAas1.XssAas1
                    .SuspendLayout()
                    With .ActiveSheet.ColumnHeader
                        ' The first group has 36 items. i0Stt is incremented before use, so item 1
                        ' goes to column 1 and item 36 to column 36, and column 0 is left as it
                        ' is.
                        LoadHeaderArrays(1, 12, bVis, qHed, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                        i0Stt = 1
                        i0Cll = 1
                        Do
                            i0Stt = i0Stt + 1
                            .Columns(i0Stt - 1).Visible = bVis(i0Cll)
                            ' Each caption gets a trailing space; the same suffix is added to
                            ' every header text in this routine.
                            .Cells(0, i0Stt - 1).Text = qHed(i0Cll) & " "
                            i0Cll = i0Cll + 1
                        Loop While i0Cll <= 36
                        ' The second group starts after column 36: i0Stt begins at 37, so items
                        ' 1..12 land in columns 37..48.
                        LoadHeaderArrays(2, 12, bVis, qHed, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                        i0Stt = 37
                        i0Cll = 1
                        Do
                            i0Stt = i0Stt + 1
                            .Columns(i0Stt - 1).Visible = bVis(i0Cll)
                            .Cells(0, i0Stt - 1).Text = qHed(i0Cll) & " "
                            i0Cll = i0Cll + 1
                        Loop While i0Cll <= 12
                        ' The third group covers items 1..12 in columns 49..60.
                        LoadHeaderArrays(3, 12, bVis, qHed, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                        i0Stt = 49
                        i0Cll = 1
                        Do
                            i0Stt = i0Stt + 1
                            .Columns(i0Stt - 1).Visible = bVis(i0Cll)
                            .Cells(0, i0Stt - 1).Text = qHed(i0Cll) & " "
                            i0Cll = i0Cll + 1
                        Loop While i0Cll <= 12
                        ' The fourth group covers items 1..12 in columns 61..72. Fixed columns
                        ' from 73 onward are set directly from Header fields below.
                        LoadHeaderArrays(4, 12, bVis, qHed, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                        i0Stt = 61
                        i0Cll = 1
                        Do
                            i0Stt = i0Stt + 1
                            .Columns(i0Stt - 1).Visible = bVis(i0Cll)
                            .Cells(0, i0Stt - 1).Text = qHed(i0Cll) & " "
                            i0Cll = i0Cll + 1
                        Loop While i0Cll <= 12
                        ' Columns 73–76 get both visibility and caption. Columns 77–79 and 81–83
                        ' get captions only, so their visibility stays whatever it was before.
                        .Columns(73).Visible = AaxRecordLoader.Header.bUseHstRowS										'列指定
                        .Columns(74).Visible = AaxRecordLoader.Header.bUseHstChkS
                        .Columns(75).Visible = AaxRecordLoader.Header.bUseHstDteLast
                        .Columns(76).Visible = AaxRecordLoader.Header.bUseHstSum
                        .Cells(0, 73).Text = AaxRecordLoader.Header.qHstRowS & " "
                        .Cells(0, 74).Text = AaxRecordLoader.Header.HistoryFlagCount & " "
                        .Cells(0, 75).Text = AaxRecordLoader.Header.qHstDteLast & " "				'列設定
                        .Cells(0, 76).Text = AaxRecordLoader.Header.qHstSum & " "
                        .Cells(0, 77).Text = AaxRecordLoader.Header.Extra1 & " "
                        .Cells(0, 78).Text = AaxRecordLoader.Header.Extra2 & " "
                        .Cells(0, 79).Text = AaxRecordLoader.Header.Extra3 & " "
                        .Columns(80).Visible = AaxRecordLoader.Header.bUseUpd										'列指定
                        .Cells(0, 80).Text = AaxRecordLoader.Header.Update & " " 								'列設定
                        .Cells(0, 81).Text = AaxRecordLoader.Header.Extra4 & " "
                        .Cells(0, 82).Text = AaxRecordLoader.Header.Extra5 & " "
                        .Cells(0, 83).Text = AaxRecordLoader.Header.Extra6 & " "
                        ' The id column position comes from zz4_FpSpdTrn_CLM.qIdz rather than a
                        ' literal index.
                        .Cells(0, zz4_FpSpdTrn_CLM.qIdz).Text = AaxRecordLoader.Header.Id & " "
                    End With
                    .ResumeLayout()
                End With
                ' With -1 only the captions change. Otherwise the sheet is reloaded at the active
                ' row, passed 1-based. On failure FlowState becomes "abt", the main form closes,
                ' and the jump skips every later block.
                If nKnd <> -1 Then
                    If LoadAasSheet(AppForms.o1FrmAas1.XssAas1.ActiveSheet.ActiveRowIndex + 1, 0, 0, True) = False Then
                        AppConfig.FlowState = "abt" : AppForms.o1FrmAaa1.Close() : GoTo PRC_ERR
                    End If
                End If
            Case Else
        End Select
        Select Case nKnd
            ' Also reached when nKnd is 0, after the aas block has already run.
            Case 0, 2													'aab
                With AppForms.o1FrmAab1
                    .XssAab1.SuspendLayout()
                    ' Each of the four calls passes a column, a start and end row pair from
                    ' AppConfig and a Header text. The first call uses the Nme1 column; the other
                    ' three share the Nme2 column with different row ranges.
                    SpreadReader.aXss_SetClp(.XssAab1, AppConfig.z1ColAabNme1, AppConfig.z1RowAabStr1, AppConfig.z1ColAabNme1, AppConfig.z1RowAabStr2, AaxRecordLoader.Header.qClpStrNme, False, True)				  '列記憶
                    SpreadReader.aXss_SetClp(.XssAab1, AppConfig.z1ColAabNme2, AppConfig.z1RowAabDte1, AppConfig.z1ColAabNme2, AppConfig.z1RowAabDte2, AaxRecordLoader.Header.ClipboardDateName, False, True)				  '列記憶
                    SpreadReader.aXss_SetClp(.XssAab1, AppConfig.z1ColAabNme2, AppConfig.z1RowAabNum1, AppConfig.z1ColAabNme2, AppConfig.z1RowAabNum2, AaxRecordLoader.Header.ClipboardAmountName, False, True)				  '列記憶
                    SpreadReader.aXss_SetClp(.XssAab1, AppConfig.z1ColAabNme2, AppConfig.z1RowAabChk1, AppConfig.z1ColAabNme2, AppConfig.z1RowAabChk2, AaxRecordLoader.Header.ClipboardFlagName, False, True)				  '列記憶
                    ' Only bJbn is wanted from this load. The loop then formats rows 1..36 of the
                    ' Dat1 column with bJbn(row) and a fixed 60, so row n uses entry n.
                    LoadHeaderArrays(1, 3, FormUtil.b0DmyA, FormUtil.q0DmyA, bJbn, FormUtil.n0DmyA, FormUtil.b0DmyA)
                    i0Cll = 1
                    Do
                        SpreadReader.aXss_FmtTxt(.XssAab1, AppConfig.z1ColAabDat1, i0Cll, bJbn(i0Cll), 60, False, "", False)
                        i0Cll = i0Cll + 1
                    Loop While i0Cll <= 36
                    ' Rows 13..24 of the Dat2 column use entries 1..12 of bDmy and nWid, offset by
                    ' 12. For example, row 13 uses bDmy(1) and nWid(1), and row 24 uses bDmy(12)
                    ' and nWid(12).
                    LoadHeaderArrays(3, 45, FormUtil.b0DmyA, FormUtil.q0DmyA, FormUtil.b0DmyA, nWid, bDmy)
                    i0Row = 0
                    i0Cll = 13
                    Do
                        i0Row = i0Row + 1
                        SpreadReader.aXss_FmtNum(.XssAab1, AppConfig.z1ColAabDat2, i0Cll, bDmy(i0Row), True, True, True, nWid(i0Row), False, 0.0, 0.0, True)
                        i0Cll = i0Cll + 1
                    Loop While i0Cll <= 24
                    .XssAab1.ResumeLayout()
                End With
            Case Else
        End Select
        '■■■ aah1 項目入力 ■■■
        Select Case nKnd
            Case 0, 3
                ' Run before the captions so the count update happens first whenever the aah
                ' headers are refreshed.
                Call UpdateHeaderCheckCount(0)
                ' 上の一行（一覧の文字 1-36 列の写し）の見出しも一覧と同じに
                For nCol As Integer = 1 To 36
                    ' The copy is shifted one column: XssTop1 column n-1 takes aas column n,
                    ' because aas item captions start at column 1. When nKnd is 3, the aas
                    ' captions were not refreshed in this call, so the current ones are copied.
                    AppForms.o1FrmAah1.XssTop1.ActiveSheet.ColumnHeader.Cells(0, nCol - 1).Text =
                        AppForms.o1FrmAas1.XssAas1.ActiveSheet.ColumnHeader.Cells(0, nCol).Text
                Next
                ' The eight aah columns 0..7 each get a visibility flag and a caption from
                ' matching Header fields.
                With AppForms.o1FrmAah1.XssAah1.ActiveSheet.ColumnHeader
                    .Columns(0).Visible = AaxRecordLoader.Header.bUseAahChk	'項目表示
                    .Columns(1).Visible = AaxRecordLoader.Header.bUseAahDte
                    .Columns(2).Visible = AaxRecordLoader.Header.bUseAahStr1
                    .Columns(3).Visible = AaxRecordLoader.Header.bUseAahStr2
                    .Columns(4).Visible = AaxRecordLoader.Header.bUseAahStr3
                    .Columns(5).Visible = AaxRecordLoader.Header.bUseAahStr4
                    .Columns(6).Visible = AaxRecordLoader.Header.bUseAahNum
                    .Columns(7).Visible = AaxRecordLoader.Header.bUseAahSum
                    .Cells(0, 0).Text = AaxRecordLoader.Header.SummaryFlag & " "						'項目名
                    .Cells(0, 1).Text = AaxRecordLoader.Header.SummaryDate & " "
                    .Cells(0, 2).Text = AaxRecordLoader.Header.SummaryText1 & " "
                    .Cells(0, 3).Text = AaxRecordLoader.Header.SummaryText2 & " "
                    .Cells(0, 4).Text = AaxRecordLoader.Header.SummaryText3 & " "
                    .Cells(0, 5).Text = AaxRecordLoader.Header.SummaryText4 & " "
                    .Cells(0, 6).Text = AaxRecordLoader.Header.SummaryAmount & " "
                    .Cells(0, 7).Text = AaxRecordLoader.Header.SummaryTotalText & " "
                End With
                With AppForms.o1FrmAah1
                    .XssAah1.SuspendLayout()
                    ' These calls pass -1 as the row argument, unlike the aab loops, which pass a
                    ' specific row. Text columns take their IME flag from Header; width is 0 here
                    ' instead of 60.
                    SpreadReader.aXss_FmtTxt(.XssAah1, AppConfig.z1ColAahStr1, -1, AaxRecordLoader.Header.bImeAahStr1, 0, False, "", False)
                    SpreadReader.aXss_FmtTxt(.XssAah1, AppConfig.z1ColAahStr2, -1, AaxRecordLoader.Header.bImeAahStr2, 0, False, "", False)
                    SpreadReader.aXss_FmtTxt(.XssAah1, AppConfig.z1ColAahStr3, -1, AaxRecordLoader.Header.bImeAahStr3, 0, False, "", False)
                    SpreadReader.aXss_FmtTxt(.XssAah1, AppConfig.z1ColAahStr4, -1, AaxRecordLoader.Header.bImeAahStr4, 0, False, "", False)
                    ' The numeric columns take both the comma flag and the kind value from Header,
                    ' one pair for the amount column and one for the total column.
                    SpreadReader.aXss_FmtNum(.XssAah1, AppConfig.z1ColAahNum, -1, AaxRecordLoader.Header.SummaryAmountComma, True, True, True, AaxRecordLoader.Header.SummaryAmountKind, False, 0.0, 0.0, True)
                    SpreadReader.aXss_FmtNum(.XssAah1, AppConfig.z1ColAahSum, -1, AaxRecordLoader.Header.SummaryTotalComma, True, True, True, AaxRecordLoader.Header.SummaryTotalKind, False, 0.0, 0.0, True)
                    .XssAah1.ResumeLayout()
                End With
            Case Else
        End Select
        '■■■ XPD ■■■
        Select Case nKnd
            ' The only block that uses oXss, which the caller must supply for this case.
            Case 11
                With oXss.ActiveSheet.ColumnHeader
                    ' Columns 2 to 4 are not touched, so they keep whatever visibility and caption
                    ' they already had.
                    .Columns(0).Visible = AaxRecordLoader.Header.bUseXpdRow	'項目表示
                    .Columns(1).Visible = AaxRecordLoader.Header.bUseXpdStr
                    .Columns(5).Visible = AaxRecordLoader.Header.bUseXpdDte
                    .Columns(6).Visible = AaxRecordLoader.Header.bUseXpdNum
                    .Columns(7).Visible = AaxRecordLoader.Header.bUseXpdChk
                    .Cells(0, 1).Text = AaxRecordLoader.Header.qXpdStr & " "						'項目名
                    .Cells(0, 5).Text = AaxRecordLoader.Header.ExpandDate & " "
                    .Cells(0, 6).Text = AaxRecordLoader.Header.ExpandAmount & " "
                    .Cells(0, 7).Text = AaxRecordLoader.Header.ExpandFlag & " "
                End With
                With AaxRecordLoader.Header
                    ' The row range runs from 1 to the sheet's current RowCount, so it follows the
                    ' grid's size at the time of the call.
                    SpreadReader.aXss_SetClp(oXss, AppConfig.z1ColXpdHed, 1, AppConfig.z1ColXpdHed, oXss.ActiveSheet.RowCount(), .ClipboardExpand, False, True)				  '列記憶
                    SpreadReader.aXss_FmtTxt(oXss, AppConfig.z1ColXpdStr, -1, .bImeXpdStr, 60, False, "", False)
                    SpreadReader.aXss_FmtNum(oXss, AppConfig.z1ColXpdNum, -1, .bCmaXpdNum, True, True, True, .nKtaXpdNum, False, 0.0, 0.0, True)
                End With
            Case Else
        End Select
' Reached both by falling through and by the GoTo, so b0Evt is always restored.
PRC_ERR:
        FormUtil.b0Evt = True
    End Sub

    ''' <summary>
    ''' Maps a screen key to a help page name. An unknown key leaves the Select through Case Else,
    ''' so no help is shown and no error is raised.
    ''' </summary>
    Public Sub ShowHelp(ByRef oFrm As Form, qKnd As String)
        Dim qRtn As String

        qRtn = ""
        Select Case qKnd
            Case "aab1" : qRtn = "kob7aab.html"
            Case "aah1" : qRtn = "kob7aah.html"
            Case "aas1" : qRtn = "kob7aas.html"
            Case "bcd1" : qRtn = "kob7bcd.html"
            Case "chg1" : qRtn = "kob7chg.html"
            Case "dio1" : qRtn = "kob7dio.html"
            Case "flx1" : qRtn = "kob7flx.html"
            Case "fnd1" : qRtn = "kob7fnd.html"
            Case "fst0" : qRtn = "kob7fst0.html"
            Case "fst1" : qRtn = "kob7fst1.html"
            Case "grj1" : qRtn = "kob7grj.html"
            Case "hed1" : qRtn = "kob7hed.html"
            Case "img1" : qRtn = "kob7img.html"
            Case "ini1" : qRtn = "kob7ini.html"
            Case "mas1" : qRtn = "kob7mas.html"
            Case "mlx1" : qRtn = "kob7mlx.html"
            Case "mly1" : qRtn = "kob7mly.html"
            Case "mvh1" : qRtn = "kob7mvh.html"
            Case "mvm1" : qRtn = "kob7mvm.html"
            Case "pdf1" : qRtn = "kob7pdf.html"
            Case "pra1" : qRtn = "kob7pra.html"
            Case "prs1" : qRtn = "kob7prs.html"
            Case "prv1" : qRtn = "kob7prv.html"
            Case "sch1" : qRtn = "kob7sch1.html"
            Case "sch2" : qRtn = "kob7sch2.html"  'スケジュール
            Case "sht1" : qRtn = "kob7sht.html"
            Case "srt1" : qRtn = "kob7srt.html"
            Case Else : Exit Sub
        End Select
        ' Mono's Help.ShowHelp does nothing: the page (a placeholder beside the program) opens as a document
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' The page path is built from q_AppPth(True) followed by the page name.
            MessageForm.b_UrlExe(q_AppPth(True) & qRtn, "", 0, "")
        Else
            ' On other runtimes the same page name is used as the topic inside kob7.chm.
            Help.ShowHelp(oFrm, "kob7.chm", HelpNavigator.Topic, qRtn)
        End If
    End Sub
    ''' <summary>
    ''' nSelA is read from index 1. The result holds ids at 1..nSelS, while index 0 and index
    ''' nSelS+1 are allocated but left unset. For example, nSelS = 2 gives a four-element array with
    ''' slots 1 and 2 filled from the aas id column.
    ''' </summary>
    Private Sub LoadIdentifiers(nSelS As Integer, nSelA() As Integer, ByRef qRetIdzA() As String)
        Dim i0Nbr As Integer

        ReDim qRetIdzA(nSelS + 1)
        With AppForms.o1FrmAas1
            For i0Nbr = 1 To nSelS
                qRetIdzA(i0Nbr) = SpreadReader.qXss_Idz(.XssAas1, AppConfig.z1ColAasIdz, nSelA(i0Nbr))
            Next
        End With
    End Sub
    Public Sub ResetDioState()
        'DialogIO共通構造体
        With CurrentTransfer
            ' Clears the entry flag and kind, and sets the row range to start 1 and end 0.
            .IsEntered = False
            .Kind = 0
            .nRowStt = 1
            .nRowEnd = 0
        End With
    End Sub
    Public Sub ResetLinkState()
        With CurrentLink    'リンク
            .IsEntered = False
            .Kind = 0
            .LinkNumber = 0
        End With
    End Sub
    Public Sub ResetMasterState()
        'マスタ設定構造体
        With AaxRecordLoader.MasterData
            ' Every field goes to zero, empty or False except nLen, which defaults to 60.
            .Price = 0
            .Kind = 0
            .nRowS = 0
            .Clipboard = ""
            .KindText = ""
            .Immediate = False
            .nLen = 60
            .Enter = False
            .Selection = ""
        End With
    End Sub
    Public Sub BuildPrintSettings(nPrf As Integer,
                            ByRef qRetClp As String)
        ' Only a loop counter; its value is not used inside the loops.
        Dim i0Cnt As Integer
        Dim q0Prf As String
        Dim q0Tb1 As String
        Dim q0Tb2 As String
        Dim q0Hr1 As String

        ' Ends every item row built below: nine zeros, two tabs and a 9.
        q0Prf = "000000000" & vbTab & vbTab & "9"
        q0Tb1 = vbTab & vbTab & vbTab
        q0Tb2 = vbTab & vbTab & vbTab & vbTab
        ' Eight tabs in all: two, then q0Tb1 twice.
        q0Hr1 = vbTab & vbTab & q0Tb1 & q0Tb1
        ' The head of the text: font name, a title carrying nPrf, paper size, several numeric
        ' lines, two rows of six values ending in 255000000, and a closing line ending with q0Prf.
        qRetClp = "ＭＳ Ｐゴシック" & vbCrLf &
                  "＜印刷書式－" & nPrf.ToString & "＞" & vbCrLf & vbCrLf &
                  "A4縦" & vbCrLf &
                  "2" & vbCrLf &
                  "6" & vbCrLf &
                  "84.0" & vbCrLf &
                  "38.0" & vbCrLf &
                  "5.0" & vbCrLf &
                  "4.0" & vbCrLf &
                  q0Tb1 &
                  "5.0" & vbTab & "5.0" & vbTab & vbCrLf &
                  "False" &
                  q0Hr1 &
                  "000000000" & vbCrLf &
                  "False" & vbCrLf &
                  "False" & vbCrLf &
                  "False" & vbCrLf &
                  "False" &
                  q0Tb1 &
                  "45.0" & vbTab & "11.0" & vbTab & "64.8" & vbTab & "20.0" & vbTab & "0.5" & vbTab & "255000000" & vbCrLf &
                  q0Tb1 &
                  "66.2" & vbTab & "11.2" & vbTab & "93.0" & vbTab & "19.8" & vbTab & "0.4" & vbTab & "255000000" & vbCrLf &
                  "False" &
                  q0Tb1 &
                  vbTab & "0.0" & vbTab & "0.0" &
                  vbTab & vbTab & vbTab &
                  q0Prf & vbCrLf
        ' Ten explicit item rows: three with "0", then seven with "True" whose second value steps
        ' by 4.0 from 3.0 to 27.0.
        qRetClp = qRetClp &
                  "0" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf &
                  "0" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf &
                  "0" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "3.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "7.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "11.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "15.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "19.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "23.0" & q0Tb2 & q0Prf & vbCrLf &
                  "True" & q0Tb1 & "5.0" & vbTab & "27.0" & q0Tb2 & q0Prf & vbCrLf
        ' Runs 26 times, so together with the ten rows above the first group has 36 rows, matching
        ' the 36 aas items of the first header group.
        For i0Cnt = 11 To 36
            qRetClp = qRetClp & "False" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf
        Next
        ' Three groups of 12 rows follow, matching the three 12-item aas groups. The middle group
        ' swaps q0Tb2 and q0Tb1, so its "0.0" fields sit one tab further right.
        For i0Cnt = 1 To 12
            qRetClp = qRetClp & "False" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf
        Next
        For i0Cnt = 1 To 12
            qRetClp = qRetClp & "False" & q0Tb2 & "0.0" & vbTab & "0.0" & q0Tb1 & q0Prf & vbCrLf
        Next
        For i0Cnt = 1 To 12
            qRetClp = qRetClp & "False" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf
        Next
        ' A row with four numbers and no q0Prf, followed by a blank line and five final rows built
        ' the same way as the item rows.
        qRetClp = qRetClp & "False" & q0Tb1 & "0.0" & vbTab & "0.0" & vbTab & "0.0" & vbTab & "0.0" & vbCrLf
        qRetClp = qRetClp & vbCrLf &
                  "False" & q0Tb2 & "0.0" & vbTab & "0.0" & q0Tb1 & q0Prf & vbCrLf &
                  "False" & q0Tb2 & "0.0" & vbTab & "0.0" & q0Tb1 & q0Prf & vbCrLf &
                  "False" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf &
                  "False" & q0Tb2 & "0.0" & vbTab & "0.0" & q0Tb1 & q0Prf & vbCrLf &
                  "False" & q0Tb1 & "0.0" & vbTab & "0.0" & q0Tb2 & q0Prf & vbCrLf

    End Sub
    Public Sub ResetPrintState()
        'プリンタ設定
        With PrintHelpers.o1PrnT
            .bExe = False
            .nKndFlw = 0
            '印刷範囲
            .nStt = 0
            ' The range defaults to 0..99999, with one copy and position 1.
            .nEnd = 99999
            .nCpyS = 1
            .nPos = 1
        End With
    End Sub
    Public Sub ResetSearchState()
        With SearchData
            .SearchEnabled = False
            ' The search starts out disabled, with bAnd True as the default.
            .bAnd = True
            .ClipHeader = ""        ''項目名（bar・2*nNbr+1）		INSERT時CLEAR
            .ClipCondition = ""        ''項目内容（bar・2*nNbr+1）		INSERT時CLEAR
            .HiddenClipHeader = ""     ''項目名 			INSERT時CLEAR
            .HiddenClipCondition1 = ""    ''検索項目値下限		INSERT時CLEAR
            .HiddenClipCondition2 = ""    ''検索項目値上限		INSERT時CLEAR
            .HiddenClipNumber = ""     ''項目番号		INSERT時CLEAR
            .bTmpEnt = False     ''項目選択		INSERT時FALSE
            .nTmpHed = 0         ''項目番号	INSERT時0
            .qTmpCon1 = ""       ''検索項目値下限	INSERT時CLEAR
            .qTmpCon2 = ""       ''検索項目値上限 	INSERT時CLEAR
            .nTmpNbr = 0         ''検索項目数（２～）		INSERT時0
            .qTmpConDsp = ""     ''検索条件・表示用文字列		INSERT時CLEAR
            .Sql = ""           ''検索用SQL		INSERT時CLEAR
        End With
    End Sub
    Public Sub ResetSelectState()
        '選択画面設定

        With CurrentSelection
            .IsEntered = False
            .Kind = ""
            .Display = ""            '表示文字列
            .Selection = 0
            .SelectionText = ""
            .SelectionCount = 0
            .ClipText = ""            'クリップボード
        End With
    End Sub
    Public Sub ResetScheduleState()
        'スケジュール
        With ScheduleData
            .Kind = 0
            .Sql = ""
        End With
    End Sub
    Public Sub ResetSlaState()
        '選択選択構造体
        With Operation
            .IsEntered = False
            .Kind = ""
            .SelectionCount = 0
            ' Leaves a one-element array rather than Nothing, so later code can read its bounds.
            ReDim .SelectionArray(0)
        End With
    End Sub
    Public Sub QuickFind()
        '一発検索
        Dim b0Fnd As Boolean
        Dim i0Rel As Integer
        Dim i0Cnt As Integer
        Dim i0Row As Integer
        Dim i0NRow As Integer
        Dim bIns As Boolean
        Dim i0Ipf As Integer
        Dim q0Ipf As String

        b0Fnd = False
        i0Rel = 0
        i0Cnt = 0
        i0Row = 0
        i0NRow = 0
        ' Fuzzy matching is controlled by CheckImportFuzzy, and the column offset by the stored
        ' ImportHeader.
        bIns = AaxRecordLoader.IniData.CheckImportFuzzy
        i0Ipf = AaxRecordLoader.LocalData.ImportHeader

        ' Trailing spaces are removed first, so text made only of spaces counts as empty and gets
        ' the message and focus.
        q0Ipf = AppForms.o1FrmAas1.TxtIpf1.Text.TrimEnd()
        If q0Ipf = "" Then
            FormUtil.q0Msg = "一発検索文字がありません。" : FormUtil.q0Ttl = "■ 一発検索 ■"
            FormUtil.n0Dmy = My.Forms.MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
            AppForms.o1FrmAas1.TxtIpf1.Focus() : Exit Sub
        End If
        ' ImportHeader is 1-based relative to the qStr01 column: a value of 1 scans qStr01 itself.
        i0Rel = SpreadReader.zz4_FpSpdTrn_CLM.qStr01 + i0Ipf - 1
        With AppForms.o1FrmAas1.XssAas1.ActiveSheet
            i0NRow = .RowCount
            ' i0Row and i0Cnt are 1-based, while GetValue takes i0Cnt - 1.
            i0Row = .ActiveRowIndex + 1
            i0Cnt = i0Row
            ' Scans from the row after the active one, wraps to row 1 after the last, and stops
            ' after checking the active row last. For example, with 5 rows and active index 2, the
            ' rows checked are 4, 5, 1, 2, 3.
            Do
                i0Cnt = i0Cnt + 1
                If i0Cnt > i0NRow Then i0Cnt = 1
                If FormUtil.n_Instr(.GetValue(i0Cnt - 1, i0Rel), q0Ipf, bIns, 1) > 0 Then
                    With AppForms.o1FrmAas1
                        ' The column and row are passed 1-based, so the matched cell becomes the
                        ' focus.
                        SpreadReader.aXss_SelFoc(.XssAas1, i0Rel + 1, i0Cnt)
                    End With
                    b0Fnd = True
                    Exit Do
                End If
            Loop Until i0Cnt = i0Row
        End With
        If b0Fnd Then
            ' After a match the aab screen opens only if CheckImportAab is set.
            If AaxRecordLoader.IniData.CheckImportAab = True Then
                AppForms.o1FrmAaa1.aAaa_Aaa("aab")
            End If
        Else
            ' Shown only when no row in the whole cycle matched.
            FormUtil.q0Msg = "一発検索文字が見つかりませんでした。" & vbCrLf & vbCrLf &
                    "あいまい検索が必要な場合は、「初期値設定」の" &
                    "一発検索あいまい検索をご確認ください。" : FormUtil.q0Ttl = "■ 一発検索不合致 ■"
            FormUtil.n0Dmy = My.Forms.MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
        End If
    End Sub
    ''' <summary>
    ''' bSel True opens the selection dialog; bSel False only refreshes the label.
    ''' </summary>
    Public Sub ChooseQuickSearchColumns(bSel As Boolean)
        Dim qDsp As String
        Dim bIme As Boolean

        qDsp = ""
        ' With bSel False no dialog opens; label and input mode are refreshed from the stored
        ' ImportHeader.
        If bSel Then
            ' The shared selection structure is reset before it is filled, so fields from an
            ' earlier selection do not carry over.
            Call ResetSelectState()
            With CurrentSelection																			    '選択選択共通構造体
                .Kind = "ipf"
                .Display = "一発検索項目"
                .Selection = AaxRecordLoader.LocalData.ImportHeader
                ' The dialog is offered 60 entries, with the current ImportHeader preselected and
                ' three header texts joined by CRLF as its clip text.
                .SelectionCount = 60
                .ClipText = AaxRecordLoader.Header.qClpStrNme & vbCrLf &
                        AaxRecordLoader.Header.ClipboardDateName & vbCrLf &
                        AaxRecordLoader.Header.ClipboardAmountName
            End With
            AppForms.aZzb_Aaa("sel1")
            ' A cancelled dialog leaves ImportHeader, the label and the fuzzy setting unchanged.
            If CurrentSelection.IsEntered = False Then GoTo PROC_EXIT
            AaxRecordLoader.LocalData.ImportHeader = CurrentSelection.Selection
        End If
        ' The return value is discarded; GetHeadingLabel fills qDsp and bIme through its
        ' arguments, and they drive the label and input mode.
        FormUtil.q0Dmy = GetHeadingLabel(AaxRecordLoader.LocalData.ImportHeader, qDsp, bIme, 0, False)
        With AppForms.o1FrmAas1
            .LblIpf1.Text = qDsp
            ' The IME mode follows the chosen column's flag, so it changes along with the label.
            If bIme = True Then
                .TxtIpf1.ImeMode = Windows.Forms.ImeMode.On
            Else
                .TxtIpf1.ImeMode = Windows.Forms.ImeMode.Off
            End If
        End With
PROC_EXIT:
    End Sub

End Module
