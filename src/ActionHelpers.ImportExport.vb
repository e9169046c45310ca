' Maps numbered heading slots to on-screen control names and label settings, opens or appends to
' the master list, and moves the two spread sheets to and from tab-separated Shift_JIS text files.
' The master routines call aZzc_Msg with True before their work and with False after it, and they
' read and save MasterData through AaxRecordLoader.LoadFile and SaveFile with the "mas" key. The
' export routines build the whole text in a StringBuilder first and then write it in one go. They
' take the inclusive row range from CurrentTransfer and the file path and column options from
' LocalData. Each file read or write sits in a loop that repeats until it succeeds or
' MessageForm.b_ErrRetry returns False, and the function then returns False. The structures at the
' end hold shared state such as the row range, the limits in o1Max and the search fields.
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.IO
Imports FarPoint.Win.Spread

Partial Module ActionHelpers

    '---------------------------------------------------------------------------
    '　機能：メイン（ヘッダー情報取得関数）
    '　引数：(I)  nHed         ：ヘッダー配列番号
    '　　　：(O)  qRetNme      ：ヘッダー名称
    '　　　：(O)  bRetIme      ：日本語入力（TRUE:ON/FALSE:OFF)
    '　　　：(O)  nRetKta      ：小数点位置
    '　　　：(O)  bRetCma      ：カンマ編集（TRUE:あり/FALSE:なし)
    '　戻値：項目名
    '---------------------------------------------------------------------------
    'kZzc_HedInf
    Public Function GetHeadingLabel(ByVal nHed As Integer _
                              , ByRef qRetNme As String, ByRef bRetIme As Boolean _
                              , ByRef nRetKta As Integer, ByRef bRetCma As Boolean) As String

        ' The name stays "" for any nHed outside 1 to 86. Out parameters that a case does not set
        ' keep the caller's values, so for 37 only qRetNme is written and bRetIme, nRetKta and
        ' bRetCma come back unchanged.
        GetHeadingLabel = ""

        ' These arrays start with one element, so the indexing below relies on LoadHeaderArrays
        ' filling them past index 0. Slots that a group does not need are passed the shared
        ' dummies FormUtil.b0DmyA and FormUtil.n0DmyA.
        Dim bCma() As Boolean = New Boolean() {False}
        Dim bIme() As Boolean = New Boolean() {False}
        Dim nKta() As Integer = New Integer() {0}
        Dim qHedAry(0) As String

        '------------------------------------------------------------
        ' ヘッダーを呼出す（変数のみ）
        '------------------------------------------------------------
        Select Case nHed

            ' The first group is indexed directly by nHed, and only this group returns an IME flag
            ' from the loaded arrays.
            Case 1 To 36
                Call LoadHeaderArrays(1, 123, FormUtil.b0DmyA, qHedAry, bIme, FormUtil.n0DmyA, FormUtil.b0DmyA)
                qRetNme = qHedAry(nHed)
                bRetIme = bIme(nHed)

            ' The offset turns the global number into a 1-based position within the group: nHed 37
            ' reads element 1 and nHed 48 reads element 12.
            Case 37 To 48
                Call LoadHeaderArrays(2, 12, FormUtil.b0DmyA, qHedAry, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                qRetNme = qHedAry(nHed - 36)

            ' Only this group fills nKta and bCma, so only these slots return a decimal position
            ' and a comma flag. For example, nHed 52 reads element 4 of all three arrays and is
            ' paired below with "dNum04".
            Case 49 To 60
                Call LoadHeaderArrays(3, 1245, FormUtil.b0DmyA, qHedAry, FormUtil.b0DmyA, nKta, bCma)
                qRetNme = qHedAry(nHed - 48)
                nRetKta = nKta(nHed - 48)
                bRetCma = bCma(nHed - 48)

            ' For this group only the name comes back, read at offset 60, so 61 reads element 1.
            Case 61 To 72
                Call LoadHeaderArrays(4, 12, FormUtil.b0DmyA, qHedAry, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
                qRetNme = qHedAry(nHed - 60)

        End Select

        '------------------------------------------------------------
        ' フォーカスを移動するためのテキストボックス名称を返す
        ' ※配列が小さくなる場合は、ezz012.frm も合わせて修正する事
        '------------------------------------------------------------
        Select Case nHed
            ' The number suffix of each control name equals the group-relative element read above.
            ' For example, 40 reads element 4 and returns "nDte04", so the label and the control
            ' stay in step.
            Case 1 : GetHeadingLabel = "qStr01"
            Case 2 : GetHeadingLabel = "qStr02"
            Case 3 : GetHeadingLabel = "qStr03"
            Case 4 : GetHeadingLabel = "qStr04"
            Case 5 : GetHeadingLabel = "qStr05"
            Case 6 : GetHeadingLabel = "qStr06"
            Case 7 : GetHeadingLabel = "qStr07"
            Case 8 : GetHeadingLabel = "qStr08"
            Case 9 : GetHeadingLabel = "qStr09"
            Case 10 : GetHeadingLabel = "qStr10"
            Case 11 : GetHeadingLabel = "qStr11"
            Case 12 : GetHeadingLabel = "qStr12"
            Case 13 : GetHeadingLabel = "qStr13"
            Case 14 : GetHeadingLabel = "qStr14"
            Case 15 : GetHeadingLabel = "qStr15"
            Case 16 : GetHeadingLabel = "qStr16"
            Case 17 : GetHeadingLabel = "qStr17"
            Case 18 : GetHeadingLabel = "qStr18"
            Case 19 : GetHeadingLabel = "qStr19"
            Case 20 : GetHeadingLabel = "qStr20"
            Case 21 : GetHeadingLabel = "qStr21"
            Case 22 : GetHeadingLabel = "qStr22"
            Case 23 : GetHeadingLabel = "qStr23"
            Case 24 : GetHeadingLabel = "qStr24"
            Case 25 : GetHeadingLabel = "qStr25"
            Case 26 : GetHeadingLabel = "qStr26"
            Case 27 : GetHeadingLabel = "qStr27"
            Case 28 : GetHeadingLabel = "qStr28"
            Case 29 : GetHeadingLabel = "qStr29"
            Case 30 : GetHeadingLabel = "qStr30"
            Case 31 : GetHeadingLabel = "qStr31"
            Case 32 : GetHeadingLabel = "qStr32"
            Case 33 : GetHeadingLabel = "qStr33"
            Case 34 : GetHeadingLabel = "qStr34"
            Case 35 : GetHeadingLabel = "qStr35"
            Case 36 : GetHeadingLabel = "qStr36"

            Case 37 : GetHeadingLabel = "nDte01"
            Case 38 : GetHeadingLabel = "nDte02"
            Case 39 : GetHeadingLabel = "nDte03"
            Case 40 : GetHeadingLabel = "nDte04"
            Case 41 : GetHeadingLabel = "nDte05"
            Case 42 : GetHeadingLabel = "nDte06"
            Case 43 : GetHeadingLabel = "nDte07"
            Case 44 : GetHeadingLabel = "nDte08"
            Case 45 : GetHeadingLabel = "nDte09"
            Case 46 : GetHeadingLabel = "nDte10"
            Case 47 : GetHeadingLabel = "nDte11"
            Case 48 : GetHeadingLabel = "nDte12"

            Case 49 : GetHeadingLabel = "dNum01"
            Case 50 : GetHeadingLabel = "dNum02"
            Case 51 : GetHeadingLabel = "dNum03"
            Case 52 : GetHeadingLabel = "dNum04"
            Case 53 : GetHeadingLabel = "dNum05"
            Case 54 : GetHeadingLabel = "dNum06"
            Case 55 : GetHeadingLabel = "dNum07"
            Case 56 : GetHeadingLabel = "dNum08"
            Case 57 : GetHeadingLabel = "dNum09"
            Case 58 : GetHeadingLabel = "dNum10"
            Case 59 : GetHeadingLabel = "dNum11"
            Case 60 : GetHeadingLabel = "dNum12"

            Case 61 : GetHeadingLabel = "bChk01"
            Case 62 : GetHeadingLabel = "bChk02"
            Case 63 : GetHeadingLabel = "bChk03"
            Case 64 : GetHeadingLabel = "bChk04"
            Case 65 : GetHeadingLabel = "bChk05"
            Case 66 : GetHeadingLabel = "bChk06"
            Case 67 : GetHeadingLabel = "bChk07"
            Case 68 : GetHeadingLabel = "bChk08"
            Case 69 : GetHeadingLabel = "bChk09"
            Case 70 : GetHeadingLabel = "bChk10"
            Case 71 : GetHeadingLabel = "bChk11"
            Case 72 : GetHeadingLabel = "bChk12"

            ' Slots 73 to 77 take their labels straight from AaxRecordLoader.Header instead of
            ' LoadHeaderArrays. Slots 73 and 74 always report 0 decimals with comma editing on.
            Case 73 : GetHeadingLabel = "nAahRowS" : qRetNme = AaxRecordLoader.Header.qHstRowS : nRetKta = 0 : bRetCma = True
            Case 74 : GetHeadingLabel = "nAahChkS" : qRetNme = AaxRecordLoader.Header.HistoryFlagCount : nRetKta = 0 : bRetCma = True
            Case 75 : GetHeadingLabel = "nAahDteLast" : qRetNme = AaxRecordLoader.Header.qHstDteLast
            ' For slot 76 the decimal position and the comma flag come from Header as well, not
            ' from fixed values.
            Case 76 : GetHeadingLabel = "dAahSum" : qRetNme = AaxRecordLoader.Header.qHstSum : nRetKta = AaxRecordLoader.Header.SummaryTotalKind : bRetCma = AaxRecordLoader.Header.SummaryTotalComma
            Case 77 : GetHeadingLabel = "nUpdDte" : qRetNme = AaxRecordLoader.Header.Update

            ' The two memo slots have fixed labels, and their IME flag is always on.
            Case 78 : GetHeadingLabel = "qClpObo1" : qRetNme = "覚書入力" : bRetIme = True
            Case 79 : GetHeadingLabel = "qClpObo2" : qRetNme = "覚書予備" : bRetIme = True

            ' Slots 80 to 86 take the label from Header. Slots 80 and 83 to 86 also take their IME
            ' flag from Header, while 81 and 82 leave it as the caller passed it.
            Case 80 : GetHeadingLabel = "qClpXpdStr" : qRetNme = AaxRecordLoader.Header.qXpdStr : bRetIme = AaxRecordLoader.Header.bImeXpdStr
            Case 81 : GetHeadingLabel = "qClpXpdDte" : qRetNme = AaxRecordLoader.Header.ExpandDate
            Case 82 : GetHeadingLabel = "qClpAahDte" : qRetNme = AaxRecordLoader.Header.SummaryDate
            Case 83 : GetHeadingLabel = "qClpAahStr1" : qRetNme = AaxRecordLoader.Header.SummaryText1 : bRetIme = AaxRecordLoader.Header.bImeAahStr1
            Case 84 : GetHeadingLabel = "qClpAahStr2" : qRetNme = AaxRecordLoader.Header.SummaryText2 : bRetIme = AaxRecordLoader.Header.bImeAahStr2
            Case 85 : GetHeadingLabel = "qClpAahStr3" : qRetNme = AaxRecordLoader.Header.SummaryText3 : bRetIme = AaxRecordLoader.Header.bImeAahStr3
            Case 86 : GetHeadingLabel = "qClpAahStr4" : qRetNme = AaxRecordLoader.Header.SummaryText4 : bRetIme = AaxRecordLoader.Header.bImeAahStr4

        End Select

    End Function

#Region "マスター"
    '---------------------------------------------------------------------------
    '　機能：マスター呼出し
    '　引数：
    '---------------------------------------------------------------------------
    Private Sub CallMaster()
        'kZzc_MasCll

        aZzc_Msg(True, "　しばらくお待ちください・・・")

        ' .nRowS and .KindText are read only after LoadFile("mas") has returned True.
        With AaxRecordLoader.MasterData

            ' When the load fails, nothing more happens here apart from the closing aZzc_Msg call.
            If AaxRecordLoader.LoadFile("mas") = True Then
                ' An empty master produces a message instead of opening the form. The dialog's
                ' return value is stored only in the dummy n0Dmy.
                If .nRowS = 0 Then
                    FormUtil.q0Msg = "マスター呼出する " & .KindText & " のデータがありません。"
                    FormUtil.q0Ttl = "■ マスター呼出 ■"
                    FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
                Else
                    ' The master form opens only when at least one row exists.
                    Call AppForms.aZzb_Aaa("mas1")     ' マスターデータフォームへ
                End If
            End If

        End With

        ' Runs on every path, because the routine has no early exit.
        aZzc_Msg(False, "　しばらくお待ちください・・・")

    End Sub

    '---------------------------------------------------------------------------
    '　機能：マスター編集
    '　引数：
    '---------------------------------------------------------------------------
    Private Sub EditMaster()
        'kZzc_MasEdt

        aZzc_Msg(True, "　しばらくお待ちください・・・")

        ' Unlike CallMaster, there is no row-count check, so the form opens even when the master
        ' is empty.
        If AaxRecordLoader.LoadFile("mas") = True Then
            Call AppForms.aZzb_Aaa("mas1")       ' マスターデータフォームへ
        End If

        aZzc_Msg(False, "　しばらくお待ちください・・・")

    End Sub

    '---------------------------------------------------------------------------
    '　機能：マスター登録
    '　引数：
    '---------------------------------------------------------------------------
    Private Sub aZzc_MasReg(ByVal qReg As String)
        'kZzc_MasReg

        If qReg.TrimEnd <> "" Then      ' データありの場合のみ登録

            ' Builds the new Clipboard text, with the new entry placed first.
            Dim VBstr As New System.Text.StringBuilder

            With AaxRecordLoader.MasterData

                aZzc_Msg(True, "　しばらくお待ちください・・・")

                ' The master is loaded before the limit check, so the count compared is the one
                ' read from the file.
                If AaxRecordLoader.LoadFile("mas") = True Then

                    ' マスター登録数をチェック
                    If .nRowS >= o1Max.MasterLimit Then
                        ' Registration is refused once nRowS is greater than or equal to
                        ' o1Max.MasterLimit. For example, with a limit of 500 and 500 stored rows
                        ' nothing is added. The pattern "###,###,##0" shows 1234 as "1,234".
                        FormUtil.q0Msg = "既存のマスター登録数（" & VB.Format(AaxRecordLoader.MasterData.nRowS, "###,###,##0") & "）が、" & _
                                "最大マスター登録数（" & VB.Format(o1Max.MasterLimit, "###,###,##0") & "）に達していますので、" & _
                                "これ以上マスター登録できません。"
                        FormUtil.q0Ttl = "■ マスター登録 ■"
                        FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
                    Else

                        '------------------------------------------------------------------
                        ' 登録データ作成
                        '------------------------------------------------------------------
                        .nRowS += 1
                        ' qReg is put ahead of the existing text with no separator between them,
                        ' so qReg itself must supply whatever divides it from the rows that
                        ' follow. nRowS has already been raised by one to match.
                        With VBstr
                            .Append(qReg)
                            .Append(AaxRecordLoader.MasterData.Clipboard)
                            ' The combined text replaces MasterData.Clipboard before
                            ' SaveFile("mas") is called, so the save writes the existing entries
                            ' plus the new one.
                            AaxRecordLoader.MasterData.Clipboard = .ToString
                        End With

                        '------------------------------------------------------------------
                        ' マスター登録（呼出した内容に追加）
                        '------------------------------------------------------------------
                        If AaxRecordLoader.SaveFile("mas", Nothing, Nothing, Nothing) = True Then
                            ' The completion message appears only when CheckDialogFinish is set.
                            ' If the save fails, this routine shows nothing.
                            If AaxRecordLoader.IniData.CheckDialogFinish = True Then
                                FormUtil.q0Msg = "マスター登録いたしました。"
                                FormUtil.q0Ttl = "■ マスター登録 ■"
                                FormUtil.n0Dmy = MessageForm.n_MsgBox(1, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
                            End If
                        End If

                    End If

                End If

            End With

        End If

        ' Reached on every path, including a blank qReg that skipped registration.
        aZzc_Msg(False, "　しばらくお待ちください・・・")

    End Sub
#End Region

#Region "インポート・エクスポート"
    '---------------------------------------------------------------------------
    '　機能：一覧データをエクスポートする
    '　引数：(I)  qMrkFld      ：データ取得項目リスト
    '　　　：(I)  qMrkDat      ：データ定義部
    '　戻値：TRUE              ：正常
    '　　　：FALSE             ：異常
    '　備考:
    '---------------------------------------------------------------------------
    Private Function bZzc_DioAahExp(ByVal qMrkFld As String, ByVal qMrkDat As String) As Boolean
        'kZzc_DioAahExp

        Dim nHed As Integer = 0
        Dim nRow As Integer = 0
        Dim nRowS As Integer = 0
        Dim qRow As String = ""
        Dim qBuf As String = ""
        ' An empty date cell holds this placeholder pattern. It is exported as an empty field
        ' rather than as the pattern.
        Dim qDte As String = "____/__/__"
        Dim qClp(0) As String

        ' Stays False unless the file write below completes.
        bZzc_DioAahExp = False

        Dim VBstr As New System.Text.StringBuilder

        '-----------------------------------------------------------------------
        ' ヘッダー行処理（クリップボードの場合は必要ないヘッダーは抜く）
        '-----------------------------------------------------------------------
        With AppForms.o1FrmAah1.XssAah1.ActiveSheet

            ' A header line is written only when LocalData.bAddHed is set.
            If AaxRecordLoader.LocalData.bAddHed = True Then
                ' Columns are numbered from 1 in AppConfig, from z1ColAahChk through z1ColAahSum
                ' inclusive, while sheet cells are indexed from 0, hence nHed - 1.
                qRow = "" : nHed = AppConfig.z1ColAahChk
                Do
                    If nHed = AppConfig.z1ColAahChk Then
                        ' The check column's header text is split with a_ClpAryRow and only its
                        ' first line is kept. If the split yields no lines, that column is left
                        ' out of the header line.
                        Call FormUtil.a_ClpAryRow(.ColumnHeader.Cells(0, nHed - 1).Text, nRowS, qClp)
                        If nRowS >= 1 Then qRow += qClp(1) & vbTab
                    Else
                        qRow += .ColumnHeader.Cells(0, nHed - 1).Text & vbTab
                    End If
                    nHed += 1
                Loop Until nHed > AppConfig.z1ColAahSum
                ' A row ending in a tab has that tab replaced by vbNewLine. For example, "A" &
                ' vbTab & "B" & vbTab becomes "A" & vbTab & "B" & vbNewLine.
                If FormUtil.q_StrRit(qRow, 1, 0) & "" = vbTab Then qRow = FormUtil.q_StrLft(qRow, qRow.Length - 1, 0) & vbNewLine
                VBstr.Append(qRow)
            End If

            '------------------------------------------------------------
            ' データ行処理
            '------------------------------------------------------------
            For nRow = CurrentTransfer.nRowStt To CurrentTransfer.nRowEnd

                ' nRow runs over CurrentTransfer.nRowStt to nRowEnd inclusive, and these are
                ' 1-based. If nRowStt is greater than nRowEnd, only the header line, if any, is
                ' written.
                qRow = "" : nHed = AppConfig.z1ColAahChk
                Do
                    ' An empty cell gives an empty field, because & treats Nothing as "".
                    qBuf = .Cells(nRow - 1, nHed - 1).Value
                    If nHed = AppConfig.z1ColAahDte Then
                        If qBuf = qDte Then
                            qRow += vbTab
                        Else
                            qRow += qBuf & vbTab
                        End If
                    Else
                        qRow += qBuf & vbTab
                    End If
                    nHed += 1
                Loop Until nHed > AppConfig.z1ColAahSum
                If FormUtil.q_StrRit(qRow, 1, 0) & "" = vbTab Then qRow = FormUtil.q_StrLft(qRow, qRow.Length - 1, 0) & vbNewLine
                VBstr.Append(qRow)

            Next
        End With

        '-----------------------------------------------------------------------
        ' データエクスポート
        '-----------------------------------------------------------------------
        Do
            Try
                ' Passing False overwrites any existing file, and the text is encoded as
                ' Shift_JIS.
                Using sw As New StreamWriter(AaxRecordLoader.LocalData.FilePath, False, Encoding.GetEncoding("shift_jis"))
                    sw.Write(VBstr.ToString)
                End Using
                ' Leaves the retry loop only after the whole text has been written.
                Exit Do
            Catch ex As Exception
                ' Inside Catch, Err carries the number and description of the caught exception.
                ' b_ErrRetry decides between trying the whole write again and leaving with False.
                With Err()
                    If MessageForm.b_ErrRetry(.Number, "ファイルエラー", .Description) = False Then Exit Function
                End With
            End Try
        Loop

        ' Reached only after a successful write.
        bZzc_DioAahExp = True

    End Function

    '---------------------------------------------------------------------------
    '　機能：データをインポートする
    '　引数：(I)  qMrkFld      ：データ取得項目リスト
    '　　　：(I)  qMrkDat      ：データ定義部
    '　戻値：TRUE              ：正常
    '　　　：FALSE             ：異常
    '　備考:
    '---------------------------------------------------------------------------
    Private Function ImportAah(ByVal qMrkFld As String, ByVal qMrkDat As String) As Boolean
        'kZzc_DioAahImp

        Dim nHed As Integer = 0
        Dim nRow As Integer = 0
        Dim nHedS As Integer = 0
        Dim nRowS As Integer = 0
        Dim nAahRow As Integer = 0
        Dim dVal As Double = 0
        Dim qDat As String = ""
        Dim qTmp(0) As String
        Dim qHed(0) As String

        ImportAah = False

        '-----------------------------------------------------------------------
        ' インポートデータ入力
        '-----------------------------------------------------------------------
        Do
            Try
                ' The whole file is read into memory as Shift_JIS before any cell is touched.
                Using sr As New StreamReader(AaxRecordLoader.LocalData.FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
                    qDat = sr.ReadToEnd
                End Using
                Exit Do
            Catch ex As Exception
                With Err()
                    If MessageForm.b_ErrRetry(.Number, "ファイルエラー", .Description) = False Then Exit Function
                End With
            End Try
        Loop

        ' Splits the text into rows in qHed, and the loop below reads them from index 1.
        Call FormUtil.a_ClpAryRow(qDat, nRowS, qHed)
        ' If the last element read back is empty, as after a final line break, it is not counted
        ' as a row.
        If qHed(nRowS) & "" = "" Then nRowS -= 1

        ' The new rows are appended after the existing ones. With 10 existing rows, file row 1
        ' lands in sheet row index 10, which is the 11th row.
        nAahRow = nZzc_AahExiRowS()
        With AppForms.o1FrmAah1.XssAah1
            ' Layout stays suspended while cells are filled and the sums are rebuilt, and it
            ' resumes only afterwards.
            .SuspendLayout()

            With .ActiveSheet

                For nRow = 1 To nRowS

                    ' Rows past o1Max.nAahRowS are dropped without a message. For example, with a
                    ' limit of 1000 and 998 existing rows, only two file rows are imported. No
                    ' header line is skipped here.
                    If nAahRow + nRow > o1Max.nAahRowS Then Exit For

                    ' Splits one row into fields in qTmp, indexed from 1 so that field n matches
                    ' column n.
                    Call FormUtil.a_ClpAryCol(qHed(nRow), nHedS, qTmp)

                    For nHed = 1 To nHedS
                        Try
                            Select Case nHed
                                ' Fields in columns z1ColAahChk to z1ColAahStr4 are stored as
                                ' text. Fields in any column not matched by a case are ignored.
                                Case AppConfig.z1ColAahChk To AppConfig.z1ColAahStr4 ' データ行
                                    .SetValue(nAahRow + nRow - 1, nHed - 1, qTmp(nHed))

                                ' The amount column is stored as the Double returned by
                                ' FormUtil.d_Cchg rather than as the raw text.
                                Case AppConfig.z1ColAahNum      ' 取引金額
                                    dVal = FormUtil.d_Cchg(qTmp(nHed))
                                    .SetValue(nAahRow + nRow - 1, nHed - 1, dVal)

                            End Select


                        Catch ex As Exception
                            ' 例外が発生すれば処理をスキップ
                        End Try
                    Next
                Next
            End With

            ' The sums are recalculated once, after all rows are in place, rather than per cell.
            Call aZzc_AahSum(False)

            .ResumeLayout()
        End With

        ' The data is flagged as changed even when rows were cut off by the limit, and the
        ' function then returns True.
        AppConfig.IsChanged = True

        ImportAah = True

    End Function

    '---------------------------------------------------------------------------
    '　機能：一覧データをエクスポートする
    '　引数：(I)  qMrkFld      ：データ取得項目リスト
    '　　　：(I)  qMrkDat      ：データ定義部
    '　戻値：TRUE              ：正常
    '　　　：FALSE             ：異常
    '　備考:
    '---------------------------------------------------------------------------
    Private Function bZzc_DioAasExp(ByVal qMrkFld As String, ByVal qMrkDat As String) As Boolean
        'kZzc_DioAasExp

        Dim nHed As Integer = 0
        Dim nRow As Integer = 0
        Dim qRow As String = ""

        ' Stays False unless the file write below completes.
        bZzc_DioAasExp = False

        Dim VBstr As New System.Text.StringBuilder

        '-----------------------------------------------------------------------
        ' ヘッダー行処理（クリップボードの場合は必要ないヘッダーは抜く）
        '-----------------------------------------------------------------------
        With AppForms.o1FrmAas1.XssAas1.ActiveSheet

            ' The header line follows the same column rules as the data rows below, so headers and
            ' fields line up.
            If AaxRecordLoader.LocalData.bAddHed = True Then
                ' Columns z1ColAasStr01 to z1ColAasChk12 are always included. The history range is
                ' included only when bExpHst is set, and the update column only when bExpUpd is
                ' set. Columns outside these ranges are skipped.
                qRow = "" : nHed = AppConfig.z1ColAasStr01
                Do
                    Select Case nHed
                        Case AppConfig.z1ColAasStr01 To AppConfig.z1ColAasChk12 ' データ行
                            qRow += .ColumnHeader.Cells(0, nHed - 1).Text & vbTab
                        Case AppConfig.z1ColAasHstRowS To AppConfig.z1ColAasHstSum ' 履歴項目
                            If AaxRecordLoader.LocalData.bExpHst = True Then qRow += .ColumnHeader.Cells(0, nHed - 1).Text & vbTab
                        Case AppConfig.z1ColAasUpd
                            ' The update column is the last one the loop visits, so it ends the
                            ' line with vbNewLine directly instead of a tab.
                            If AaxRecordLoader.LocalData.bExpUpd = True Then qRow += .ColumnHeader.Cells(0, nHed - 1).Text & vbNewLine
                    End Select
                    nHed += 1
                Loop Until nHed > AppConfig.z1ColAasUpd
                ' Needed when bExpUpd is off: the row then ends in a tab, and that tab becomes the
                ' line break.
                If FormUtil.q_StrRit(qRow, 1, 0) & "" = vbTab Then qRow = FormUtil.q_StrLft(qRow, qRow.Length - 1, 0) & vbNewLine
                VBstr.Append(qRow)
            End If

            '------------------------------------------------------------
            ' データ行処理
            '------------------------------------------------------------
            For nRow = CurrentTransfer.nRowStt To CurrentTransfer.nRowEnd

                ' nRow is 1-based and covers CurrentTransfer.nRowStt to nRowEnd inclusive, hence
                ' nRow - 1 for the cell index.
                qRow = "" : nHed = AppConfig.z1ColAasStr01
                Do
                    Select Case nHed
                        Case AppConfig.z1ColAasStr01 To AppConfig.z1ColAasChk12
                            ' The cell Value is joined with &, so an empty cell becomes an empty
                            ' field.
                            qRow &= .Cells(nRow - 1, nHed - 1).Value & vbTab
                        Case AppConfig.z1ColAasHstRowS To AppConfig.z1ColAasHstSum
                            If AaxRecordLoader.LocalData.bExpHst = True Then qRow &= .Cells(nRow - 1, nHed - 1).Value & vbTab
                        Case AppConfig.z1ColAasUpd
                            If AaxRecordLoader.LocalData.bExpUpd = True Then qRow &= .Cells(nRow - 1, nHed - 1).Value & vbNewLine
                    End Select
                    nHed += 1
                Loop Until nHed > AppConfig.z1ColAasUpd
                ' For example, with bExpUpd off and two fields the row "x" & vbTab & "y" & vbTab
                ' ends as "x" & vbTab & "y" & vbNewLine.
                If FormUtil.q_StrRit(qRow, 1, 0) & "" = vbTab Then qRow = FormUtil.q_StrLft(qRow, qRow.Length - 1, 0) & vbNewLine
                VBstr.Append(qRow)

            Next
        End With

        '-----------------------------------------------------------------------
        ' データエクスポート
        '-----------------------------------------------------------------------
        Do
            Try
                ' Overwrites the target file in Shift_JIS, the same as the other export.
                Using sw As New StreamWriter(AaxRecordLoader.LocalData.FilePath, False, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.Write(VBstr.ToString)
                End Using
                ' Leaves the retry loop only after a successful write.
                Exit Do
            Catch ex As Exception
                With Err()
                    ' When b_ErrRetry returns False the function returns False. Otherwise the
                    ' whole text is written again.
                    If MessageForm.b_ErrRetry(.Number, "ファイルエラー", .Description) = False Then Exit Function
                End With
            End Try
        Loop

        bZzc_DioAasExp = True

    End Function

    '---------------------------------------------------------------------------
    '　機能：データをインポートする
    '　引数：(I)  qMrkFld      ：データ取得項目リスト
    '　　　：(I)  qMrkDat      ：データ定義部
    '　戻値：TRUE              ：正常
    '　　　：FALSE             ：異常
    '　備考:
    '---------------------------------------------------------------------------
    Private Function ImportAas(ByVal qMrkFld As String, ByVal qMrkDat As String) As Boolean
        'kZzc_DioAasImp

        Dim qBuf As String = ""

        ImportAas = False

        ' Repeats the read until it succeeds or b_ErrRetry returns False.
        Do
            Try
                Using sr As New StreamReader(AaxRecordLoader.LocalData.FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
                    qBuf = sr.ReadToEnd
                End Using
                Exit Do
            Catch ex As Exception
                With Err()
                    If MessageForm.b_ErrRetry(.Number, "ファイルエラー", .Description) = False Then Exit Function
                End With
            End Try
        Loop

        ' データ登録処理
        If AaxRecordLoader.ProcessData("imp", 0, FormUtil.n0DmyA, 0, qBuf) = True Then
            ' The result depends entirely on ProcessData with "imp" and the full file text. No row
            ' limit, layout suspension or change flag is handled in this routine.
            ImportAas = True
        End If

    End Function

#End Region

    ''' <summary>動作制御情報</summary>
    Public Structure DioStr
        ''' <summary>
        ''' Marks whether the transfer settings below have been filled in.
        ''' </summary>
        Dim IsEntered As Boolean
        Dim Kind As Integer     ' 抽出区分１．抽出中の行のみ２．抽出行全て３．アクティブのセルの行のみ

        ''' <summary>
        ''' The export loops read CurrentTransfer.nRowStt and nRowEnd as an inclusive, 1-based row
        ''' range and subtract 1 for the sheet index.
        ''' </summary>
        Dim nRowStt As Integer
        Dim nRowEnd As Integer
    End Structure

    ''' <summary>機能制御情報</summary>
    Public Structure FncStr
        ''' <summary>
        ''' Each flag switches one feature on or off.
        ''' </summary>
        Dim bAgeYearS As Boolean            ' 年齢（西暦から始まる年令）
        Dim BarcodeEnabled As Boolean
        Dim BrowseEnabled As Boolean        ' WEBページ起動
        Dim ChangeTracking As Boolean       ' 切り替え（アクティブオープン）
        Dim CalendarBackup As Boolean       ' バックアップフォルダーにコピー
        Dim InputFormEnabled As Boolean
        Dim MailEnabled As Boolean          ' メール
        Dim bMap As Boolean                 ' 地図起動
        Dim MultiLineEntry As Boolean
        Dim MultiLineLayout As Boolean
        Dim MoveEnabled As Boolean          ' 移動
        Dim bNot As Boolean                 ' 覚書・通知書作成
        Dim ParseUtility As Boolean
        Dim SearchMagnifier As Boolean      ' 他操作中に検索
        Dim ReportEnabled As Boolean
        Dim ScheduleEnabled As Boolean
        Dim TelephoneLine As Boolean
        Dim TemplateEnabled As Boolean
        Dim bZipAdr As Boolean
        Dim ProEdition As Boolean
        Dim ExtraEnabled As Boolean
    End Structure

    ''' <summary>検索情報</summary>
    Public Structure FndStr
        Dim IsEntered As Boolean
        ''' <summary>
        ''' Eight separate search texts are held side by side.
        ''' </summary>
        Dim FindText1 As String
        Dim FindText2 As String
        Dim FindText3 As String
        Dim FindText4 As String
        Dim FindText5 As String
        Dim FindText6 As String
        Dim FindText7 As String
        Dim FindText8 As String
    End Structure

#Region "ユーザー情報匿名・制約関連"
    ''' <summary>削除連携情報</summary>
    Public Structure LnkStr
        ''' <summary>
        ''' Flags whether the link information has been set.
        ''' </summary>
        Dim IsEntered As Boolean
        Dim Kind As Integer
        Dim LinkNumber As Integer
    End Structure
#End Region

#Region "システム最大データ数"
    ''' <summary>システム最大データ数</summary>
    Public Structure MaxStr
        ''' <summary>
        ''' ImportAah stops appending once the existing rows plus the imported rows would pass this
        ''' count.
        ''' </summary>
        Dim nAahRowS As Integer         ' 登録行数（収入・支出）
        Dim nAasRowS As Integer         ' 登録行数（顧客管理）
        Dim GroupLimit As Integer       ' グループ数
        Dim nImgS As Integer            ' 画像格納数
        Dim JumpAasLimit As Integer     ' ジャンプ管理数
        Dim JumpPrevLimit As Integer    ' ジャンプ管理数
        ''' <summary>
        ''' aZzc_MasReg refuses new entries once the stored master count reaches this value.
        ''' </summary>
        Dim MasterLimit As Integer      ' マスター登録数
        Dim nPdfS As Integer            ' ＰＤＦ格納数
        Dim ProfileLimit As Integer     ' プロフィール数
        Dim ExpandLimit As Integer      ' 事業所タブ数
    End Structure
#End Region

    ''' <summary>データ行情報</summary>
    Public Structure RowStr
        ''' <summary>
        ''' A row count kept next to its clipboard-style text.
        ''' </summary>
        Dim nClpRowS As Integer
        Dim ClipText As String
    End Structure

#Region "検索・抽出関連"
    ''' <summary>検索情報</summary>
    Public Structure SchStr

        Dim SearchEnabled As Boolean            ' 検索前後オープン判断(True:検索中Flase:未検索
        Dim bAnd As Boolean                     ' True:And,False:Or
        Dim ClipHeader As String                ' ヘッダー(Clp)
        Dim ClipCondition As String             ' 条件(Clp)
        Dim HiddenClipHeader As String          ' 隠しヘッダー[登録No.;更新日:]
        Dim HiddenClipCondition1 As String      ' 隠し条件１[1001;2018/11/20 14:47:23:]
        Dim HiddenClipCondition2 As String      ' 隠し条件２[3;5]
        Dim HiddenClipNumber As String          ' 隠し条件規定数
        ''' <summary>
        ''' When bTmpEnt is True, the Tmp fields below hold a copy of the Clp conditions.
        ''' </summary>
        Dim bTmpEnt As Boolean                  ' Tmp:True：Tmp=Clp False:Tmpにはなにも無い
        Dim nTmpHed As Integer                  ' Hed
        Dim qTmpCon1 As String                  ' Con1
        Dim qTmpCon2 As String                  ' Con2
        Dim nTmpNbr As Integer                  ' 条件規定数
        Dim qTmpConDsp As String
        Dim Sql As String                       ' SQL文
    End Structure
#End Region

    ''' <summary>表示情報</summary>
    Public Structure SelStr
        Dim IsEntered As Boolean
        Dim Kind As String
        Dim Display As String
        Dim Selection As Integer
        Dim SelectionText As String
        Dim SelectionCount As Integer
        Dim ClipText As String
    End Structure

    ''' <summary>
    ''' Pairs a kind code with SQL text.
    ''' </summary>
    Public Structure SkdStr
        Dim Kind As Integer
        Dim Sql As String
    End Structure

    ''' <summary>行選択情報</summary>
    Public Structure SlaStr
        Dim IsEntered As Boolean
        Dim Kind As String
        Dim SelectionCount As Integer
        ''' <summary>
        ''' Declared without bounds, so it is Nothing until an array is assigned.
        ''' </summary>
        Dim SelectionArray() As Integer
    End Structure

End Module
