' Gathers the current contents of two grids and several text boxes into one AaxStr value and turns
' it into a single comma-separated string of "[column]=value" pairs. Text values are placed
' between single quotes after passing through q_RplApoDQ, while numbers and check values are
' written bare through ToString. The grid XssAab1 supplies 36 text cells from column 2 and, from
' column 10, 12 dates, 12 amounts and 12 checks in consecutive row blocks; each block also adds
' one range read through qXss_GetClp. ReadHistoryInfo then fills the summary fields before the
' XssAah1 grid is read column by column. The id goes back to the caller through the ByRef argument
' and is also written first in the list.
Partial Module AaxRecordLoader

    ''' <summary>
    ''' Returns the pair list and also sets qRetIdz to the label text, so the caller gets the same
    ''' id that leads the string; whatever the caller passed in is overwritten. The result has no
    ''' leading keyword and no trailing separator, only the pairs, the first being [qIdz] and the
    ''' last [qUpdDte].
    ''' </summary>
    Private Function qZzf_SetSqlAax(ByRef qRetIdz As String) As String

        Dim oa As AaxStr = Nothing

        ' The id is read once, from o1FrmAaa1 rather than the o1FrmAab1 form used below, and the
        ' return reuses this value instead of reading the label again.
        qRetIdz = o1FrmAaa1.LblIdz1.Text
        With o1FrmAab1

            ' Rows 1 to 36 of column 2 map one to one onto qStr01 to qStr36; for example row 7
            ' becomes qStr07 and later "[qStr07]='…'". Each value passes through q_RplApoDQ here,
            ' so the return joins them without calling it again.
            oa.qStr01 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 1))
            oa.qStr02 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 2))
            oa.qStr03 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 3))
            oa.qStr04 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 4))
            oa.qStr05 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 5))
            oa.qStr06 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 6))
            oa.qStr07 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 7))
            oa.qStr08 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 8))
            oa.qStr09 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 9))
            oa.qStr10 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 10))
            oa.qStr11 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 11))
            oa.qStr12 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 12))
            oa.qStr13 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 13))
            oa.qStr14 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 14))
            oa.qStr15 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 15))
            oa.qStr16 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 16))
            oa.qStr17 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 17))
            oa.qStr18 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 18))
            oa.qStr19 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 19))
            oa.qStr20 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 20))
            oa.qStr21 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 21))
            oa.qStr22 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 22))
            oa.qStr23 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 23))
            oa.qStr24 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 24))
            oa.qStr25 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 25))
            oa.qStr26 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 26))
            oa.qStr27 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 27))
            oa.qStr28 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 28))
            oa.qStr29 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 29))
            oa.qStr30 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 30))
            oa.qStr31 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 31))
            oa.qStr32 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 32))
            oa.qStr33 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 33))
            oa.qStr34 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 34))
            oa.qStr35 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 35))
            oa.qStr36 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 36))
            ' The range covers column 2 rows 1 to 36, the same cells read singly above, so
            ' [qClpStr] stores that whole block as one value alongside the 36 separate ones.
            oa.qClpStr = q_RplApoDQ(qXss_GetClp(.XssAab1, 2, 1, 2, 36, False))
            oa.qStrX = ""

            ' Column 10 is split into three 12-row blocks: rows 1 to 12 hold dates, 13 to 24
            ' amounts and 25 to 36 checks. Moving a block's rows means moving its qXss_GetClp
            ' range to match, or the range value and the single values will describe different
            ' cells.
            oa.DateText01 = qXss_GetDte(.XssAab1, 10, 1)
            oa.DateText02 = qXss_GetDte(.XssAab1, 10, 2)
            oa.DateText03 = qXss_GetDte(.XssAab1, 10, 3)
            oa.DateText04 = qXss_GetDte(.XssAab1, 10, 4)
            oa.DateText05 = qXss_GetDte(.XssAab1, 10, 5)
            oa.DateText06 = qXss_GetDte(.XssAab1, 10, 6)
            oa.DateText07 = qXss_GetDte(.XssAab1, 10, 7)
            oa.DateText08 = qXss_GetDte(.XssAab1, 10, 8)
            oa.DateText09 = qXss_GetDte(.XssAab1, 10, 9)
            oa.DateText10 = qXss_GetDte(.XssAab1, 10, 10)
            oa.DateText11 = qXss_GetDte(.XssAab1, 10, 11)
            oa.DateText12 = qXss_GetDte(.XssAab1, 10, 12)
            ' Each number is derived from the date text just read, so the text reads must come
            ' first. Both forms are stored: the number unquoted in [nDteNN] and the text quoted in
            ' [qDteNN]. Unlike the string cells, the date texts are not run through q_RplApoDQ
            ' here; that happens in the return.
            oa.DateNumber01 = n_Dte(oa.DateText01)
            oa.DateNumber02 = n_Dte(oa.DateText02)
            oa.DateNumber03 = n_Dte(oa.DateText03)
            oa.DateNumber04 = n_Dte(oa.DateText04)
            oa.DateNumber05 = n_Dte(oa.DateText05)
            oa.DateNumber06 = n_Dte(oa.DateText06)
            oa.DateNumber07 = n_Dte(oa.DateText07)
            oa.DateNumber08 = n_Dte(oa.DateText08)
            oa.DateNumber09 = n_Dte(oa.DateText09)
            oa.DateNumber10 = n_Dte(oa.DateText10)
            oa.DateNumber11 = n_Dte(oa.DateText11)
            oa.DateNumber12 = n_Dte(oa.DateText12)
            ' Same range as the twelve reads above, column 10 rows 1 to 12, so this value stays
            ' aligned with the date block.
            oa.ClipboardDate = q_RplApoDQ(qXss_GetClp(.XssAab1, 10, 1, 10, 12, False))
            oa.SpareDate = ""

            ' Amounts start at row 13, right after the date block, so dNum01 is row 13 and dNum12
            ' is row 24. They are written unquoted with ToString.
            oa.dNum01 = dXss_GetNum(.XssAab1, 10, 13)
            oa.dNum02 = dXss_GetNum(.XssAab1, 10, 14)
            oa.dNum03 = dXss_GetNum(.XssAab1, 10, 15)
            oa.dNum04 = dXss_GetNum(.XssAab1, 10, 16)
            oa.dNum05 = dXss_GetNum(.XssAab1, 10, 17)
            oa.dNum06 = dXss_GetNum(.XssAab1, 10, 18)
            oa.dNum07 = dXss_GetNum(.XssAab1, 10, 19)
            oa.dNum08 = dXss_GetNum(.XssAab1, 10, 20)
            oa.dNum09 = dXss_GetNum(.XssAab1, 10, 21)
            oa.dNum10 = dXss_GetNum(.XssAab1, 10, 22)
            oa.dNum11 = dXss_GetNum(.XssAab1, 10, 23)
            oa.dNum12 = dXss_GetNum(.XssAab1, 10, 24)
            ' Column 10 rows 13 to 24, matching the amount block, stored quoted in [qClpNum].
            oa.ClipboardAmount = q_RplApoDQ(qXss_GetClp(.XssAab1, 10, 13, 10, 24, False))
            oa.SpareAmount = ""

            ' Rows 25 to 36 hold the checks, with Flag01 at row 25. Their ToString text is written
            ' bare in [bChk01] to [bChk12], in the same unquoted style the return uses for the
            ' literal False in [bExtX].
            oa.Flag01 = bXss_GetChk(.XssAab1, 10, 25)
            oa.Flag02 = bXss_GetChk(.XssAab1, 10, 26)
            oa.Flag03 = bXss_GetChk(.XssAab1, 10, 27)
            oa.Flag04 = bXss_GetChk(.XssAab1, 10, 28)
            oa.Flag05 = bXss_GetChk(.XssAab1, 10, 29)
            oa.Flag06 = bXss_GetChk(.XssAab1, 10, 30)
            oa.Flag07 = bXss_GetChk(.XssAab1, 10, 31)
            oa.Flag08 = bXss_GetChk(.XssAab1, 10, 32)
            oa.Flag09 = bXss_GetChk(.XssAab1, 10, 33)
            oa.Flag10 = bXss_GetChk(.XssAab1, 10, 34)
            oa.Flag11 = bXss_GetChk(.XssAab1, 10, 35)
            oa.Flag12 = bXss_GetChk(.XssAab1, 10, 36)
            oa.ClipboardFlag = q_RplApoDQ(qXss_GetClp(.XssAab1, 10, 25, 10, 36, False))
            oa.SpareFlag = ""

            ' The two option boxes and the expand boxes below are taken as whole texts rather than
            ' grid cells, and are quoted like the other text values.
            oa.ClipboardOption1 = q_RplApoDQ(.TxtObo1.Text)
            oa.ClipboardOption2 = q_RplApoDQ(.TxtObo2.Text)
            oa.SpareOption = ""

            ' Only the row count passes through n_Cchg; it becomes the unquoted [nXpdRowS] value,
            ' while the four expand texts that follow are quoted.
            oa.nXpdRowS = n_Cchg(.XpdRowS.Text)
            oa.qClpXpdStr = q_RplApoDQ(.XpdClpS.Text)
            oa.ClipboardExpandDate = q_RplApoDQ(.XpdClpD.Text)
            oa.ClipboardExpandAmount = q_RplApoDQ(.XpdClpN.Text)
            oa.ClipboardExpandFlag = q_RplApoDQ(.XpdClpC.Text)
            oa.SpareExpand = ""

            oa.SpareAab = ""

        End With

        ' Five summary fields are passed to ReadHistoryInfo before the XssAah1 grid is read. Their
        ' values are written later as [nAahRowS], [nAahChkS], [nAahDteLast], [qAahDteLast] and
        ' [dAahSum], and only the date text among them is quoted.
        Call ReadHistoryInfo(oa.nAahRowS, oa.SummaryFlagCount, oa.nAahDteLast, oa.qAahDteLast, oa.dAahSum)

        With o1FrmAah1
            ' Each of the eight XssAah1 columns is read as one range from row 1 to o1Max.nAahRowS.
            ' Column 1 gives [qClpAahChk], column 2 [qClpAahDte], columns 3 to 6 the four string
            ' ranges, column 7 the amounts and column 8 the totals. The row bound comes from
            ' o1Max, not from the nAahRowS value just placed in oa.
            oa.ClipboardSummaryFlag = q_RplApoDQ(qXss_GetClp(.XssAah1, 1, 1, 1, o1Max.nAahRowS, False))
            oa.ClipboardSummaryDate = q_RplApoDQ(qXss_GetClp(.XssAah1, 2, 1, 2, o1Max.nAahRowS, False))
            oa.qClpAahStr1 = q_RplApoDQ(qXss_GetClp(.XssAah1, 3, 1, 3, o1Max.nAahRowS, False))
            oa.qClpAahStr2 = q_RplApoDQ(qXss_GetClp(.XssAah1, 4, 1, 4, o1Max.nAahRowS, False))
            oa.qClpAahStr3 = q_RplApoDQ(qXss_GetClp(.XssAah1, 5, 1, 5, o1Max.nAahRowS, False))
            oa.qClpAahStr4 = q_RplApoDQ(qXss_GetClp(.XssAah1, 6, 1, 6, o1Max.nAahRowS, False))
            oa.ClipboardSummaryAmount = q_RplApoDQ(qXss_GetClp(.XssAah1, 7, 1, 7, o1Max.nAahRowS, False))
            oa.ClipboardSummaryTotal = q_RplApoDQ(qXss_GetClp(.XssAah1, 8, 1, 8, o1Max.nAahRowS, False))
            oa.SpareClipboardSummary = ""
            oa.SpareSummary = ""
        End With

        ' Column names follow the fields in the order they were read. Text is wrapped as '…' and
        ' numbers and checks are bare, so the result begins [qIdz]='<id>',[qStr01]='<row 1 text>'.
        ' Several trailing columns get fixed values: empty quotes, False or 0. The last three
        ' stamp the update time from n_Dte("now"), n_Tme("now") and q_Dte(-1, False, 11),
        ' evaluated when the string is built.
        Return "" _
            & "[qIdz]='" & q_RplApoDQ(qRetIdz) & "'" _
            & ",[qStr01]='" & oa.qStr01 & "'" _
            & ",[qStr02]='" & oa.qStr02 & "'" _
            & ",[qStr03]='" & oa.qStr03 & "'" _
            & ",[qStr04]='" & oa.qStr04 & "'" _
            & ",[qStr05]='" & oa.qStr05 & "'" _
            & ",[qStr06]='" & oa.qStr06 & "'" _
            & ",[qStr07]='" & oa.qStr07 & "'" _
            & ",[qStr08]='" & oa.qStr08 & "'" _
            & ",[qStr09]='" & oa.qStr09 & "'" _
            & ",[qStr10]='" & oa.qStr10 & "'" _
            & ",[qStr11]='" & oa.qStr11 & "'" _
            & ",[qStr12]='" & oa.qStr12 & "'" _
            & ",[qStr13]='" & oa.qStr13 & "'" _
            & ",[qStr14]='" & oa.qStr14 & "'" _
            & ",[qStr15]='" & oa.qStr15 & "'" _
            & ",[qStr16]='" & oa.qStr16 & "'" _
            & ",[qStr17]='" & oa.qStr17 & "'" _
            & ",[qStr18]='" & oa.qStr18 & "'" _
            & ",[qStr19]='" & oa.qStr19 & "'" _
            & ",[qStr20]='" & oa.qStr20 & "'" _
            & ",[qStr21]='" & oa.qStr21 & "'" _
            & ",[qStr22]='" & oa.qStr22 & "'" _
            & ",[qStr23]='" & oa.qStr23 & "'" _
            & ",[qStr24]='" & oa.qStr24 & "'" _
            & ",[qStr25]='" & oa.qStr25 & "'" _
            & ",[qStr26]='" & oa.qStr26 & "'" _
            & ",[qStr27]='" & oa.qStr27 & "'" _
            & ",[qStr28]='" & oa.qStr28 & "'" _
            & ",[qStr29]='" & oa.qStr29 & "'" _
            & ",[qStr30]='" & oa.qStr30 & "'" _
            & ",[qStr31]='" & oa.qStr31 & "'" _
            & ",[qStr32]='" & oa.qStr32 & "'" _
            & ",[qStr33]='" & oa.qStr33 & "'" _
            & ",[qStr34]='" & oa.qStr34 & "'" _
            & ",[qStr35]='" & oa.qStr35 & "'" _
            & ",[qStr36]='" & oa.qStr36 & "'" _
            & ",[qClpStr]='" & oa.qClpStr & "'" _
            & ",[qStrX]='" & oa.qStrX & "'" _
            & ",[nDte01]=" & oa.DateNumber01.ToString _
            & ",[nDte02]=" & oa.DateNumber02.ToString _
            & ",[nDte03]=" & oa.DateNumber03.ToString _
            & ",[nDte04]=" & oa.DateNumber04.ToString _
            & ",[nDte05]=" & oa.DateNumber05.ToString _
            & ",[nDte06]=" & oa.DateNumber06.ToString _
            & ",[nDte07]=" & oa.DateNumber07.ToString _
            & ",[nDte08]=" & oa.DateNumber08.ToString _
            & ",[nDte09]=" & oa.DateNumber09.ToString _
            & ",[nDte10]=" & oa.DateNumber10.ToString _
            & ",[nDte11]=" & oa.DateNumber11.ToString _
            & ",[nDte12]=" & oa.DateNumber12.ToString _
            & ",[qDte01]='" & q_RplApoDQ(oa.DateText01) & "'" _
            & ",[qDte02]='" & q_RplApoDQ(oa.DateText02) & "'" _
            & ",[qDte03]='" & q_RplApoDQ(oa.DateText03) & "'" _
            & ",[qDte04]='" & q_RplApoDQ(oa.DateText04) & "'" _
            & ",[qDte05]='" & q_RplApoDQ(oa.DateText05) & "'" _
            & ",[qDte06]='" & q_RplApoDQ(oa.DateText06) & "'" _
            & ",[qDte07]='" & q_RplApoDQ(oa.DateText07) & "'" _
            & ",[qDte08]='" & q_RplApoDQ(oa.DateText08) & "'" _
            & ",[qDte09]='" & q_RplApoDQ(oa.DateText09) & "'" _
            & ",[qDte10]='" & q_RplApoDQ(oa.DateText10) & "'" _
            & ",[qDte11]='" & q_RplApoDQ(oa.DateText11) & "'" _
            & ",[qDte12]='" & q_RplApoDQ(oa.DateText12) & "'" _
            & ",[qClpDte]='" & oa.ClipboardDate & "'" _
            & ",[qDteX]='" & oa.SpareDate & "'" _
            & ",[dNum01]=" & oa.dNum01.ToString _
            & ",[dNum02]=" & oa.dNum02.ToString _
            & ",[dNum03]=" & oa.dNum03.ToString _
            & ",[dNum04]=" & oa.dNum04.ToString _
            & ",[dNum05]=" & oa.dNum05.ToString _
            & ",[dNum06]=" & oa.dNum06.ToString _
            & ",[dNum07]=" & oa.dNum07.ToString _
            & ",[dNum08]=" & oa.dNum08.ToString _
            & ",[dNum09]=" & oa.dNum09.ToString _
            & ",[dNum10]=" & oa.dNum10.ToString _
            & ",[dNum11]=" & oa.dNum11.ToString _
            & ",[dNum12]=" & oa.dNum12.ToString _
            & ",[qClpNum]='" & oa.ClipboardAmount & "'" _
            & ",[qNumX]='" & oa.SpareAmount & "'" _
            & ",[bChk01]=" & oa.Flag01.ToString _
            & ",[bChk02]=" & oa.Flag02.ToString _
            & ",[bChk03]=" & oa.Flag03.ToString _
            & ",[bChk04]=" & oa.Flag04.ToString _
            & ",[bChk05]=" & oa.Flag05.ToString _
            & ",[bChk06]=" & oa.Flag06.ToString _
            & ",[bChk07]=" & oa.Flag07.ToString _
            & ",[bChk08]=" & oa.Flag08.ToString _
            & ",[bChk09]=" & oa.Flag09.ToString _
            & ",[bChk10]=" & oa.Flag10.ToString _
            & ",[bChk11]=" & oa.Flag11.ToString _
            & ",[bChk12]=" & oa.Flag12.ToString _
            & ",[qClpChk]='" & oa.ClipboardFlag & "'" _
            & ",[qChkX]='" & oa.SpareFlag & "'" _
            & ",[qClpObo1]='" & oa.ClipboardOption1 & "'" _
            & ",[qClpObo2]='" & oa.ClipboardOption2 & "'" _
            & ",[qOboX]=''" _
            & ",[nXpdRowS]=" & oa.nXpdRowS.ToString _
            & ",[qClpXpdStr]='" & oa.qClpXpdStr & "'" _
            & ",[qClpXpdDte]='" & oa.ClipboardExpandDate & "'" _
            & ",[qClpXpdNum]='" & oa.ClipboardExpandAmount & "'" _
            & ",[qClpXpdChk]='" & oa.ClipboardExpandFlag & "'" _
            & ",[qXpdX]=''" _
            & ",[qAabX]=''" _
            & ",[nAahRowS]=" & oa.nAahRowS.ToString _
            & ",[nAahChkS]=" & oa.SummaryFlagCount.ToString _
            & ",[nAahDteLast]=" & oa.nAahDteLast.ToString _
            & ",[qAahDteLast]='" & q_RplApoDQ(oa.qAahDteLast) & "'" _
            & ",[dAahSum]=" & oa.dAahSum.ToString _
            & ",[qClpAahChk]='" & oa.ClipboardSummaryFlag & "'" _
            & ",[qClpAahDte]='" & oa.ClipboardSummaryDate & "'" _
            & ",[qClpAahStr1]='" & oa.qClpAahStr1 & "'" _
            & ",[qClpAahStr2]='" & oa.qClpAahStr2 & "'" _
            & ",[qClpAahStr3]='" & oa.qClpAahStr3 & "'" _
            & ",[qClpAahStr4]='" & oa.qClpAahStr4 & "'" _
            & ",[qClpAahNum]='" & oa.ClipboardSummaryAmount & "'" _
            & ",[qClpAahSum]='" & oa.ClipboardSummaryTotal & "'" _
            & ",[qClpAahX]='" & oa.SpareClipboardSummary & "'" _
            & ",[qAahX]=''" _
            & ",[bExtX]=" & "False" _
            & ",[nExtX]=" & "0" _
            & ",[jExtX]=" & "0" _
            & ",[qExt]=''" _
            & ",[qExtX]=''" _
            & ",[nUpdDte]=" & n_Dte("now").ToString _
            & ",[nUpdTme]=" & n_Tme("now").ToString _
            & ",[qUpdDte]='" & q_Dte(-1, False, 11) & "'"
    End Function

End Module
