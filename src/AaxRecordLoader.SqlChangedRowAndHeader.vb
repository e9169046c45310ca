Option Strict Off
Option Explicit On

Partial Module AaxRecordLoader

    'セット
    Private Function qZzf_SetSqlChg(ByRef oXss As FarPoint.Win.Spread.FpSpread, ByVal nRow As Integer) As String
        Dim i As Integer
        Dim j As Integer
        Dim qClp As String
        Dim qDte(13) As String
        Dim qSql As String
        Dim nRowIdx As Integer

        qSql = ""
        qClp = ""

        ' The caller passes a one-based row number, while FarPoint sheet rows are zero-based, so
        ' row 1 reads sheet row index 0. Every GetValue below uses this index.
        nRowIdx = nRow - 1
        With oXss.ActiveSheet

            ' The result is a comma-separated list of [column]=value pairs with no SET or WHERE,
            ' so the caller supplies those. This first pair has no leading comma, and every later
            ' pair begins with one. [qIdz] is read from the sheet like the other fields.
            qSql = "[qIdz]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qIdz)) & "'"

            '文字
            qSql = qSql & ",[qStr01]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr01)) & "'"
            ' Text cells are passed through q_RplApoDQ and wrapped in single quotes. The date
            ' numbers, amounts and Booleans further down are written without quotes.
            qSql = qSql & ",[qStr02]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr02)) & "'"
            qSql = qSql & ",[qStr03]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr03)) & "'"
            qSql = qSql & ",[qStr04]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr04)) & "'"
            qSql = qSql & ",[qStr05]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr05)) & "'"
            qSql = qSql & ",[qStr06]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr06)) & "'"
            qSql = qSql & ",[qStr07]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr07)) & "'"
            qSql = qSql & ",[qStr08]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr08)) & "'"
            qSql = qSql & ",[qStr09]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr09)) & "'"
            qSql = qSql & ",[qStr10]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr10)) & "'"
            qSql = qSql & ",[qStr11]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr11)) & "'"
            qSql = qSql & ",[qStr12]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr12)) & "'"
            qSql = qSql & ",[qStr13]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr13)) & "'"
            qSql = qSql & ",[qStr14]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr14)) & "'"
            qSql = qSql & ",[qStr15]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr15)) & "'"
            qSql = qSql & ",[qStr16]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr16)) & "'"
            qSql = qSql & ",[qStr17]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr17)) & "'"
            qSql = qSql & ",[qStr18]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr18)) & "'"
            qSql = qSql & ",[qStr19]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr19)) & "'"
            qSql = qSql & ",[qStr20]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr20)) & "'"
            qSql = qSql & ",[qStr21]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr21)) & "'"
            qSql = qSql & ",[qStr22]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr22)) & "'"
            qSql = qSql & ",[qStr23]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr23)) & "'"
            qSql = qSql & ",[qStr24]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr24)) & "'"
            qSql = qSql & ",[qStr25]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr25)) & "'"
            qSql = qSql & ",[qStr26]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr26)) & "'"
            qSql = qSql & ",[qStr27]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr27)) & "'"
            qSql = qSql & ",[qStr28]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr28)) & "'"
            qSql = qSql & ",[qStr29]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr29)) & "'"
            qSql = qSql & ",[qStr30]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr30)) & "'"
            qSql = qSql & ",[qStr31]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr31)) & "'"
            qSql = qSql & ",[qStr32]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr32)) & "'"
            qSql = qSql & ",[qStr33]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr33)) & "'"
            qSql = qSql & ",[qStr34]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr34)) & "'"
            qSql = qSql & ",[qStr35]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr35)) & "'"
            qSql = qSql & ",[qStr36]='" & q_RplApoDQ(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qStr36)) & "'"

            '文字CP
            qClp = ""
            ' The loop runs i over codes 2 to 37 and reads raw column indexes i - 1, which are 1
            ' to 36, instead of the named columns above. It therefore relies on the string columns
            ' sitting at indexes 1 to 36 of the sheet. Example: i = 2 reads column 1, and i = 37
            ' reads column 36.
            For i = 2 To 37
                ' The last value gets no vbCrLf, so 36 values are joined by 35 line breaks and the
                ' text has no trailing break.
                If i = 37 Then
                    qClp = qClp & q_RplApoDQ(.GetValue(nRowIdx, i - 1))
                Else
                    qClp = qClp & q_RplApoDQ(.GetValue(nRowIdx, i - 1)) & vbCrLf
                End If
            Next
            ' Each value here went through q_RplApoDQ before joining, so the joined text is quoted
            ' as it is. The date, amount and check lists below are joined first and then passed
            ' through q_RplApoDQ once.
            qSql = qSql & ",[qClpStr]='" & qClp & "'"

            '日付
            qDte(1) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte01)
            ' Each date cell is read once into qDte and then written twice: as a number through
            ' n_Dte into [nDteNN], and as text into [qDteNN]. Both columns therefore come from the
            ' same cell value.
            qDte(2) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte02)
            qDte(3) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte03)
            qDte(4) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte04)
            qDte(5) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte05)
            qDte(6) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte06)
            qDte(7) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte07)
            qDte(8) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte08)
            qDte(9) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte09)
            qDte(10) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte10)
            qDte(11) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte11)
            qDte(12) = .GetValue(nRowIdx, zz4_FpSpdTrn_CLM.qDte12)

            '[n]
            qSql = qSql & ",[nDte01]=" & n_Dte(qDte(1))
            ' The n_Dte result is appended without quotes, so it goes into the SQL as a bare
            ' value.
            qSql = qSql & ",[nDte02]=" & n_Dte(qDte(2))
            qSql = qSql & ",[nDte03]=" & n_Dte(qDte(3))
            qSql = qSql & ",[nDte04]=" & n_Dte(qDte(4))
            qSql = qSql & ",[nDte05]=" & n_Dte(qDte(5))
            qSql = qSql & ",[nDte06]=" & n_Dte(qDte(6))
            qSql = qSql & ",[nDte07]=" & n_Dte(qDte(7))
            qSql = qSql & ",[nDte08]=" & n_Dte(qDte(8))
            qSql = qSql & ",[nDte09]=" & n_Dte(qDte(9))
            qSql = qSql & ",[nDte10]=" & n_Dte(qDte(10))
            qSql = qSql & ",[nDte11]=" & n_Dte(qDte(11))
            qSql = qSql & ",[nDte12]=" & n_Dte(qDte(12))

            '[q]
            qSql = qSql & ",[qDte01]='" & q_RplApoDQ(qDte(1)) & "'"
            qSql = qSql & ",[qDte02]='" & q_RplApoDQ(qDte(2)) & "'"
            qSql = qSql & ",[qDte03]='" & q_RplApoDQ(qDte(3)) & "'"
            qSql = qSql & ",[qDte04]='" & q_RplApoDQ(qDte(4)) & "'"
            qSql = qSql & ",[qDte05]='" & q_RplApoDQ(qDte(5)) & "'"
            qSql = qSql & ",[qDte06]='" & q_RplApoDQ(qDte(6)) & "'"
            qSql = qSql & ",[qDte07]='" & q_RplApoDQ(qDte(7)) & "'"
            qSql = qSql & ",[qDte08]='" & q_RplApoDQ(qDte(8)) & "'"
            qSql = qSql & ",[qDte09]='" & q_RplApoDQ(qDte(9)) & "'"
            qSql = qSql & ",[qDte10]='" & q_RplApoDQ(qDte(10)) & "'"
            qSql = qSql & ",[qDte11]='" & q_RplApoDQ(qDte(11)) & "'"
            qSql = qSql & ",[qDte12]='" & q_RplApoDQ(qDte(12)) & "'"

            '日付CP
            qClp = ""
            ' j indexes qDte directly, and only indexes 1 to 12 are filled. The list therefore
            ' follows the same order as the [nDte] and [qDte] pairs above, with line breaks
            ' between entries only.
            For j = 1 To 12
                If j = 12 Then
                    qClp = qClp & qDte(j)
                Else
                    qClp = qClp & qDte(j) & vbCrLf
                End If
            Next
            qSql = qSql & ",[qClpDte]='" & q_RplApoDQ(qClp) & "'"

            '数値
            qSql = qSql & ",[dNum01]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum01)))
            ' Val reads the leading number in the cell text and gives 0 when there is none, so a
            ' non-numeric cell stores 0. Str then writes the value with a period as the decimal
            ' separator and a leading space for non-negative numbers. Example: '1234.5' becomes '
            ' 1234.5', and '12abc' becomes ' 12'.
            qSql = qSql & ",[dNum02]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum02)))
            qSql = qSql & ",[dNum03]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum03)))
            qSql = qSql & ",[dNum04]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum04)))
            qSql = qSql & ",[dNum05]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum05)))
            qSql = qSql & ",[dNum06]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum06)))
            qSql = qSql & ",[dNum07]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum07)))
            qSql = qSql & ",[dNum08]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum08)))
            qSql = qSql & ",[dNum09]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum09)))
            qSql = qSql & ",[dNum10]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum10)))
            qSql = qSql & ",[dNum11]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum11)))
            qSql = qSql & ",[dNum12]=" & Str(Val(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.dNum12)))

            '数値CP
            qClp = ""
            ' Codes 50 to 61 read raw column indexes 49 to 60. This list joins the raw cell
            ' values, not the Val results above, so a cell holding '12abc' appears here as '12abc'
            ' while its [dNum] column gets 12.
            For i = 50 To 61
                If i = 61 Then
                    qClp = qClp & .GetValue(nRowIdx, i - 1)
                Else
                    qClp = qClp & .GetValue(nRowIdx, i - 1) & vbCrLf
                End If
            Next
            ' As with the dates, q_RplApoDQ runs once over the whole joined list.
            qSql = qSql & ",[qClpNum]='" & q_RplApoDQ(qClp) & "'"

            'チェック
            qSql = qSql & ",[bChk01]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk01))
            ' CBool turns the cell value into a Boolean, and concatenation writes it as the text
            ' True or False with no quotes.
            qSql = qSql & ",[bChk02]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk02))
            qSql = qSql & ",[bChk03]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk03))
            qSql = qSql & ",[bChk04]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk04))
            qSql = qSql & ",[bChk05]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk05))
            qSql = qSql & ",[bChk06]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk06))
            qSql = qSql & ",[bChk07]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk07))
            qSql = qSql & ",[bChk08]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk08))
            qSql = qSql & ",[bChk09]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk09))
            qSql = qSql & ",[bChk10]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk10))
            qSql = qSql & ",[bChk11]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk11))
            qSql = qSql & ",[bChk12]=" & CBool(.GetValue(nRowIdx, zz4_FpSpdTrn_CLM.bChk12))

            'チェックCP
            qClp = ""
            ' Codes 62 to 73 read raw column indexes 61 to 72, the same code range that
            ' qZzf_SrtStr maps to [bChk01] to [bChk12]. The raw cell values are joined here, not
            ' the CBool results.
            For i = 62 To 73
                If i = 73 Then
                    qClp = qClp & .GetValue(nRowIdx, i - 1)
                Else
                    qClp = qClp & .GetValue(nRowIdx, i - 1) & vbCrLf
                End If
            Next
            qSql = qSql & ",[qClpChk]='" & q_RplApoDQ(qClp) & "'"

            '更新日時
            qSql = qSql & ",[nUpdDte]=" & n_Dte("now").ToString
            ' The three update columns are filled from n_Dte, n_Tme and q_Dte rather than from
            ' sheet cells. Each one is a separate call.
            qSql = qSql & ",[nUpdTme]=" & n_Tme("now").ToString
            qSql = qSql & ",[qUpdDte]='" & q_Dte(-1, False, 11) & "'"

        End With

        ' Every pair is appended with no condition, so the text always names the same columns in
        ' the same order, even when cells are empty.
        qZzf_SetSqlChg = qSql

    End Function

    '登録系項目取得
    '****************************************************************************
    '*  機能     : 登録系項目取得
    '*  返り値   : 取得項目
    '*  機能説明 : 登録系項目取得
    '****************************************************************************
    Private Function qZzf_SetSqlHed(ByVal oHed As AaxRecordLoader.HedStr) As String
        ' qTitle collects the column list and qValue the matching value list. Each step appends to
        ' both, so the nth column pairs with the nth value. Adding a column to one list but not
        ' the other shifts every later value onto the wrong column.
        Dim qTitle As String
        Dim qValue As String

        qTitle = ""
        qValue = ""

        '連結文字
        qTitle = "[qIdz]"
        ' The header row is written with the fixed key '1000000000000000' rather than a value from
        ' oHed, so oHed.Id is not read here.
        qValue = "'1000000000000000'"

        '連結文字
        qTitle = qTitle & ",[qClpStrUse]"
        ' Text members go through q_RplApoDQ and single quotes. Several member names differ from
        ' their columns, for example ClipboardDateName goes to [qClpDteNme] and
        ' ClipboardAmountKind to [qClpNumKta]. Match members to columns by the pairs in this list,
        ' not by name.
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qClpStrUse) & "'"
        qTitle = qTitle & ",[qClpStrNme]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qClpStrNme) & "'"
        qTitle = qTitle & ",[qClpStrIme]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qClpStrIme) & "'"
        '連結日付
        qTitle = qTitle & ",[qClpDteUse]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qClpDteUse) & "'"
        qTitle = qTitle & ",[qClpDteNme]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ClipboardDateName) & "'"
        '連結数値
        qTitle = qTitle & ",[qClpNumUse]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qClpNumUse) & "'"
        qTitle = qTitle & ",[qClpNumNme]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ClipboardAmountName) & "'"
        qTitle = qTitle & ",[qClpNumKta]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ClipboardAmountKind) & "'"
        qTitle = qTitle & ",[qClpNumCma]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ClipboardAmountComma) & "'"
        '連結チェック
        qTitle = qTitle & ",[qClpChkUse]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qClpChkUse) & "'"
        qTitle = qTitle & ",[qClpChkNme]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ClipboardFlagName) & "'"

        '履歴系項目
        qTitle = qTitle & ",[bUseHstRowS]"
        ' Boolean members are written with ToString as a bare True or False.
        qValue = qValue & "," & oHed.bUseHstRowS.ToString
        qTitle = qTitle & ",[bUseHstChkS]"
        qValue = qValue & "," & oHed.bUseHstChkS.ToString
        qTitle = qTitle & ",[bUseHstDteLast]"
        qValue = qValue & "," & oHed.bUseHstDteLast.ToString
        qTitle = qTitle & ",[bUseHstSum]"
        qValue = qValue & "," & oHed.bUseHstSum.ToString
        '履歴系項目
        qTitle = qTitle & ",[qHstRowS]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qHstRowS) & "'"
        qTitle = qTitle & ",[qHstChkS]"
        ' HistoryFlagCount is a String member, so it goes into [qHstChkS] quoted.
        qValue = qValue & ",'" & q_RplApoDQ(oHed.HistoryFlagCount) & "'"
        qTitle = qTitle & ",[qHstDteLast]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qHstDteLast) & "'"
        qTitle = qTitle & ",[qHstSum]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qHstSum) & "'"

        '予備項目
        qTitle = qTitle & ",[qExt1]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Extra1) & "'"
        qTitle = qTitle & ",[qExt2]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Extra2) & "'"
        qTitle = qTitle & ",[qExt3]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Extra3) & "'"

        '更新項目
        qTitle = qTitle & ",[bUseUpd]"
        qValue = qValue & "," & oHed.bUseUpd.ToString
        qTitle = qTitle & ",[qUpd]"
        ' Update is stored in [qUpd]. bUseUpd is written just before it as a Boolean.
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Update) & "'"
        qTitle = qTitle & ",[qExt4]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Extra4) & "'"
        qTitle = qTitle & ",[qExt5]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Extra5) & "'"
        qTitle = qTitle & ",[qExt6]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.Extra6) & "'"

        '集約
        qTitle = qTitle & ",[bUseAahChk]"
        qValue = qValue & "," & oHed.bUseAahChk.ToString
        qTitle = qTitle & ",[bUseAahDte]"
        qValue = qValue & "," & oHed.bUseAahDte.ToString
        qTitle = qTitle & ",[bUseAahStr1]"
        qValue = qValue & "," & oHed.bUseAahStr1.ToString
        qTitle = qTitle & ",[bUseAahStr2]"
        qValue = qValue & "," & oHed.bUseAahStr2.ToString
        qTitle = qTitle & ",[bUseAahStr3]"
        qValue = qValue & "," & oHed.bUseAahStr3.ToString
        qTitle = qTitle & ",[bUseAahStr4]"
        qValue = qValue & "," & oHed.bUseAahStr4.ToString
        qTitle = qTitle & ",[bUseAahNum]"
        qValue = qValue & "," & oHed.bUseAahNum.ToString
        qTitle = qTitle & ",[bUseAahSum]"
        qValue = qValue & "," & oHed.bUseAahSum.ToString
        qTitle = qTitle & ",[qAahChk]"
        ' The summary texts map in this order: SummaryFlag to [qAahChk], SummaryDate to [qAahDte],
        ' SummaryText1 to SummaryText4 to [qAahStr1] to [qAahStr4], SummaryAmount to [qAahNum],
        ' and SummaryTotalText to [qAahSum].
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryFlag) & "'"
        qTitle = qTitle & ",[qAahDte]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryDate) & "'"
        qTitle = qTitle & ",[qAahStr1]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryText1) & "'"
        qTitle = qTitle & ",[qAahStr2]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryText2) & "'"
        qTitle = qTitle & ",[qAahStr3]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryText3) & "'"
        qTitle = qTitle & ",[qAahStr4]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryText4) & "'"
        qTitle = qTitle & ",[qAahNum]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryAmount) & "'"
        qTitle = qTitle & ",[qAahSum]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SummaryTotalText) & "'"

        qTitle = qTitle & ",[bImeAahStr1]"
        qValue = qValue & "," & oHed.bImeAahStr1.ToString
        qTitle = qTitle & ",[bImeAahStr2]"
        qValue = qValue & "," & oHed.bImeAahStr2.ToString
        qTitle = qTitle & ",[bImeAahStr3]"
        qValue = qValue & "," & oHed.bImeAahStr3.ToString
        qTitle = qTitle & ",[bImeAahStr4]"
        qValue = qValue & "," & oHed.bImeAahStr4.ToString
        qTitle = qTitle & ",[nKtaAahNum]"
        ' The kind members are Integers and the comma members are Booleans, so both go in without
        ' quotes. ClipboardAmountKind and ClipboardAmountComma above are Strings and are quoted.
        qValue = qValue & "," & oHed.SummaryAmountKind.ToString
        qTitle = qTitle & ",[nKtaAahSum]"
        qValue = qValue & "," & oHed.SummaryTotalKind.ToString
        qTitle = qTitle & ",[bCmaAahNum]"
        qValue = qValue & "," & oHed.SummaryAmountComma.ToString
        qTitle = qTitle & ",[bCmaAahSum]"
        qValue = qValue & "," & oHed.SummaryTotalComma.ToString

        '展開
        qTitle = qTitle & ",[bUseXpdRow]"
        qValue = qValue & "," & oHed.bUseXpdRow.ToString
        qTitle = qTitle & ",[bUseXpdStr]"
        qValue = qValue & "," & oHed.bUseXpdStr.ToString
        qTitle = qTitle & ",[bUseXpdDte]"
        qValue = qValue & "," & oHed.bUseXpdDte.ToString
        qTitle = qTitle & ",[bUseXpdNum]"
        qValue = qValue & "," & oHed.bUseXpdNum.ToString
        qTitle = qTitle & ",[bUseXpdChk]"
        qValue = qValue & "," & oHed.bUseXpdChk.ToString

        qTitle = qTitle & ",[qXpdStr]"
        ' qXpdStr keeps its own name as the column. ExpandDate, ExpandAmount and ExpandFlag go to
        ' [qXpdDte], [qXpdNum] and [qXpdChk].
        qValue = qValue & ",'" & q_RplApoDQ(oHed.qXpdStr) & "'"
        qTitle = qTitle & ",[qXpdDte]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ExpandDate) & "'"
        qTitle = qTitle & ",[qXpdNum]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ExpandAmount) & "'"
        qTitle = qTitle & ",[qXpdChk]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ExpandFlag) & "'"

        qTitle = qTitle & ",[bImeXpdStr]"
        qValue = qValue & "," & oHed.bImeXpdStr.ToString
        qTitle = qTitle & ",[nKtaXpdNum]"
        qValue = qValue & "," & oHed.nKtaXpdNum.ToString
        qTitle = qTitle & ",[bCmaXpdNum]"
        qValue = qValue & "," & oHed.bCmaXpdNum.ToString

        qTitle = qTitle & ",[qClpXpd]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ClipboardExpand) & "'"

        '表示
        qTitle = qTitle & ",[nHedNot]"
        ' The header display members are Integers written without quotes. Their names map to
        ' shortened columns, for example HeaderZipCode1 to [nHedZipZ1], HeaderMail to [nHedMal]
        ' and HeaderPhone to [nHedTel].
        qValue = qValue & "," & oHed.nHedNot.ToString
        '基本
        qTitle = qTitle & ",[nHedBcd]"
        qValue = qValue & "," & oHed.HeaderBarcode.ToString
        qTitle = qTitle & ",[nHedZipZ1]"
        qValue = qValue & "," & oHed.HeaderZipCode1.ToString
        qTitle = qTitle & ",[nHedAdrZ1]"
        qValue = qValue & "," & oHed.HeaderAddressZip1.ToString
        qTitle = qTitle & ",[nHedAdr2]"
        qValue = qValue & "," & oHed.HeaderAddress2.ToString
        qTitle = qTitle & ",[nHedAdr3]"
        qValue = qValue & "," & oHed.HeaderAddress3.ToString
        qTitle = qTitle & ",[nHedZipZ2]"
        qValue = qValue & "," & oHed.HeaderZipCode2.ToString
        qTitle = qTitle & ",[nHedAdrZ2]"
        qValue = qValue & "," & oHed.HeaderAddressZip2.ToString
        '連絡先
        qTitle = qTitle & ",[nHedNme1]"
        qValue = qValue & "," & oHed.HeaderName1.ToString
        qTitle = qTitle & ",[nHedNme2]"
        qValue = qValue & "," & oHed.HeaderName2.ToString
        qTitle = qTitle & ",[nHedNme3]"
        qValue = qValue & "," & oHed.HeaderName3.ToString
        qTitle = qTitle & ",[nHedMal]"
        qValue = qValue & "," & oHed.HeaderMail.ToString
        qTitle = qTitle & ",[nHedUrl]"
        qValue = qValue & "," & oHed.nHedUrl.ToString
        '電話
        qTitle = qTitle & ",[nHedTel]"
        qValue = qValue & "," & oHed.HeaderPhone.ToString
        qTitle = qTitle & ",[nHedSkd]"
        qValue = qValue & "," & oHed.HeaderSchedule.ToString
        '年齢
        qTitle = qTitle & ",[nHedAge]"
        qValue = qValue & "," & oHed.nHedAge.ToString
        '勤続年数
        qTitle = qTitle & ",[nHedYearS]"
        qValue = qValue & "," & oHed.nHedYearS.ToString

        '拡張
        qTitle = qTitle & ",[bExtX]"
        ' ExtraFlag, ExtraCount and ExtraAmount go to [bExtX], [nExtX] and [jExtX]. ExtraAmount is
        ' a Decimal and is written without quotes, using its ToString text.
        qValue = qValue & "," & oHed.ExtraFlag.ToString
        qTitle = qTitle & ",[nExtX]"
        qValue = qValue & "," & oHed.ExtraCount.ToString
        qTitle = qTitle & ",[jExtX]"
        qValue = qValue & "," & oHed.ExtraAmount.ToString
        qTitle = qTitle & ",[qExt]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.ExtraText) & "'"
        qTitle = qTitle & ",[qExtX]"
        qValue = qValue & ",'" & q_RplApoDQ(oHed.SpareExtraText) & "'"

        ' The changed-row builder computes its update columns through calls. Here UpdateDateNumber
        ' and UpdateTimeNumber are taken from oHed as they stand, so they hold whatever the caller
        ' set, or 0 if never assigned.
        qTitle = qTitle & ",[nUpdDte]"
        qValue = qValue & "," & oHed.UpdateDateNumber.ToString
        qTitle = qTitle & ",[nUpdTme]"
        qValue = qValue & "," & oHed.UpdateTimeNumber.ToString

        ' Returns '(columns) VALUES (values)'. The INSERT INTO keywords and the table name are not
        ' part of the result and come from the caller. oHed is a structure passed ByVal, so this
        ' function works on a copy.
        qZzf_SetSqlHed = "(" & qTitle & ") VALUES (" & qValue & ")"
    End Function

End Module
