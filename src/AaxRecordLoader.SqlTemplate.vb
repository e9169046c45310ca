' Builds the column-and-values part of an SQL insert for one record keyed by qIdz, using what two
' forms currently show. It first gathers values into one AaxStr object: 36 texts from column 2 of
' grid XssAab1, twelve dates, twelve amounts and twelve check flags from column 10, texts from
' several text boxes, and the summary grid XssAah1 of o1FrmAah1 with the totals left by
' ReadHistoryInfo. A second pass appends each column name to one list and its SQL literal to
' another, in the same order, and then joins the two lists. Module-level state read here includes
' o1FrmAab1, o1FrmAah1 and o1Max.
Partial Module AaxRecordLoader

    ''' <summary>
    ''' Returns text shaped like ([qIdz],[qStr01],...) VALUES ('id','text',...), with no statement
    ''' verb or table name, so the caller supplies the rest of the statement. The two lists grow
    ''' side by side: each column added to iStrField must be followed by exactly one value added to
    ''' iStrValue. Otherwise the counts no longer match, or values land under the wrong columns.
    ''' </summary>
    Private Function qZzf_SetSqlTpl(qIdz As String) As String
        ' Both accumulators start as empty strings, and their first real assignments further down
        ' replace this start value instead of appending to it.
        Dim iStrField, iStrValue As String
        iStrField = "" : iStrValue = ""
        '------------------------

        Dim oAxs As New AaxStr
        ' Column 2 of grid XssAab1 holds the 36 text values, read row by row into qStr01 to
        ' qStr36. Each passes through q_RplApoDQ here, and later the value list quotes these
        ' fields without applying Replace again, unlike the other text columns.
        With o1FrmAab1
            oAxs.qStr01 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 1))
            oAxs.qStr02 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 2))
            oAxs.qStr03 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 3))
            oAxs.qStr04 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 4))
            oAxs.qStr05 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 5))
            oAxs.qStr06 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 6))
            oAxs.qStr07 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 7))
            oAxs.qStr08 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 8))
            oAxs.qStr09 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 9))
            oAxs.qStr10 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 10))
            oAxs.qStr11 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 11))
            oAxs.qStr12 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 12))
            oAxs.qStr13 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 13))
            oAxs.qStr14 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 14))
            oAxs.qStr15 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 15))
            oAxs.qStr16 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 16))
            oAxs.qStr17 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 17))
            oAxs.qStr18 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 18))
            oAxs.qStr19 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 19))
            oAxs.qStr20 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 20))
            oAxs.qStr21 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 21))
            oAxs.qStr22 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 22))
            oAxs.qStr23 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 23))
            oAxs.qStr24 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 24))
            oAxs.qStr25 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 25))
            oAxs.qStr26 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 26))
            oAxs.qStr27 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 27))
            oAxs.qStr28 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 28))
            oAxs.qStr29 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 29))
            oAxs.qStr30 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 30))
            oAxs.qStr31 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 31))
            oAxs.qStr32 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 32))
            oAxs.qStr33 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 33))
            oAxs.qStr34 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 34))
            oAxs.qStr35 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 35))
            oAxs.qStr36 = q_RplApoDQ(qXss_GetTxt(.XssAab1, 2, 36))
            ' qClpStr is the qXss_GetClp result for the range from column 2 row 1 to column 2 row
            ' 36, which are the same cells read one by one above.
            oAxs.qClpStr = q_RplApoDQ(qXss_GetClp(.XssAab1, 2, 1, 2, 36, False))
            ' Spare fields such as qStrX are fixed at the empty string and are later written as a
            ' pair of quotes with nothing between them.
            oAxs.qStrX = ""

            ' Column 10 of the same grid is split into three blocks of twelve rows: rows 1 to 12
            ' hold dates, 13 to 24 amounts and 25 to 36 check flags. Moving any block means
            ' changing both the single reads and the matching qXss_GetClp range.
            oAxs.DateText01 = qXss_GetDte(.XssAab1, 10, 1)
            oAxs.DateText02 = qXss_GetDte(.XssAab1, 10, 2)
            oAxs.DateText03 = qXss_GetDte(.XssAab1, 10, 3)
            oAxs.DateText04 = qXss_GetDte(.XssAab1, 10, 4)
            oAxs.DateText05 = qXss_GetDte(.XssAab1, 10, 5)
            oAxs.DateText06 = qXss_GetDte(.XssAab1, 10, 6)
            oAxs.DateText07 = qXss_GetDte(.XssAab1, 10, 7)
            oAxs.DateText08 = qXss_GetDte(.XssAab1, 10, 8)
            oAxs.DateText09 = qXss_GetDte(.XssAab1, 10, 9)
            oAxs.DateText10 = qXss_GetDte(.XssAab1, 10, 10)
            oAxs.DateText11 = qXss_GetDte(.XssAab1, 10, 11)
            oAxs.DateText12 = qXss_GetDte(.XssAab1, 10, 12)
            ' Each date is kept in two forms: DateText as read from the grid, and DateNumber
            ' derived from that text by n_Dte. Both stored forms of a slot therefore come from the
            ' same cell value.
            oAxs.DateNumber01 = n_Dte(oAxs.DateText01)
            oAxs.DateNumber02 = n_Dte(oAxs.DateText02)
            oAxs.DateNumber03 = n_Dte(oAxs.DateText03)
            oAxs.DateNumber04 = n_Dte(oAxs.DateText04)
            oAxs.DateNumber05 = n_Dte(oAxs.DateText05)
            oAxs.DateNumber06 = n_Dte(oAxs.DateText06)
            oAxs.DateNumber07 = n_Dte(oAxs.DateText07)
            oAxs.DateNumber08 = n_Dte(oAxs.DateText08)
            oAxs.DateNumber09 = n_Dte(oAxs.DateText09)
            oAxs.DateNumber10 = n_Dte(oAxs.DateText10)
            oAxs.DateNumber11 = n_Dte(oAxs.DateText11)
            oAxs.DateNumber12 = n_Dte(oAxs.DateText12)
            ' ClipboardDate covers column 10 rows 1 to 12, the same cells as DateText01 to
            ' DateText12.
            oAxs.ClipboardDate = qXss_GetClp(.XssAab1, 10, 1, 10, 12, False)
            oAxs.SpareDate = ""

            ' The amounts start at row 13, so dNum01 is read from row 13 and dNum12 from row 24.
            oAxs.dNum01 = dXss_GetNum(.XssAab1, 10, 13)
            oAxs.dNum02 = dXss_GetNum(.XssAab1, 10, 14)
            oAxs.dNum03 = dXss_GetNum(.XssAab1, 10, 15)
            oAxs.dNum04 = dXss_GetNum(.XssAab1, 10, 16)
            oAxs.dNum05 = dXss_GetNum(.XssAab1, 10, 17)
            oAxs.dNum06 = dXss_GetNum(.XssAab1, 10, 18)
            oAxs.dNum07 = dXss_GetNum(.XssAab1, 10, 19)
            oAxs.dNum08 = dXss_GetNum(.XssAab1, 10, 20)
            oAxs.dNum09 = dXss_GetNum(.XssAab1, 10, 21)
            oAxs.dNum10 = dXss_GetNum(.XssAab1, 10, 22)
            oAxs.dNum11 = dXss_GetNum(.XssAab1, 10, 23)
            oAxs.dNum12 = dXss_GetNum(.XssAab1, 10, 24)
            ' ClipboardAmount spans the amount rows 13 to 24 in one call, with the same False
            ' argument as every other range read here.
            oAxs.ClipboardAmount = qXss_GetClp(.XssAab1, 10, 13, 10, 24, False)
            oAxs.SpareAmount = ""

            ' The flags occupy rows 25 to 36: Flag01 is row 25 and Flag12 is row 36, and
            ' ClipboardFlag spans that same range.
            oAxs.Flag01 = bXss_GetChk(.XssAab1, 10, 25)
            oAxs.Flag02 = bXss_GetChk(.XssAab1, 10, 26)
            oAxs.Flag03 = bXss_GetChk(.XssAab1, 10, 27)
            oAxs.Flag04 = bXss_GetChk(.XssAab1, 10, 28)
            oAxs.Flag05 = bXss_GetChk(.XssAab1, 10, 29)
            oAxs.Flag06 = bXss_GetChk(.XssAab1, 10, 30)
            oAxs.Flag07 = bXss_GetChk(.XssAab1, 10, 31)
            oAxs.Flag08 = bXss_GetChk(.XssAab1, 10, 32)
            oAxs.Flag09 = bXss_GetChk(.XssAab1, 10, 33)
            oAxs.Flag10 = bXss_GetChk(.XssAab1, 10, 34)
            oAxs.Flag11 = bXss_GetChk(.XssAab1, 10, 35)
            oAxs.Flag12 = bXss_GetChk(.XssAab1, 10, 36)
            oAxs.ClipboardFlag = qXss_GetClp(.XssAab1, 10, 25, 10, 36, False)
            oAxs.SpareFlag = ""

            ' The option and expand texts are copied straight from text boxes on o1FrmAab1 with no
            ' conversion; their single quotes are doubled only when the value list is built.
            oAxs.ClipboardOption1 = .TxtObo1.Text
            oAxs.ClipboardOption2 = .TxtObo2.Text
            oAxs.SpareOption = ""

            ' XpdRowS is the only text box here whose text is turned into a number, through
            ' n_Cchg, and the result is later written unquoted as nXpdRowS.
            oAxs.nXpdRowS = n_Cchg(.XpdRowS.Text)
            oAxs.qClpXpdStr = .XpdClpS.Text
            oAxs.ClipboardExpandDate = .XpdClpD.Text
            oAxs.ClipboardExpandAmount = .XpdClpN.Text
            oAxs.ClipboardExpandFlag = .XpdClpC.Text
            oAxs.SpareExpand = ""
            oAxs.SpareAab = ""
        End With

        ' ReadHistoryInfo is handed five oAxs members. Whatever it leaves in them is written later
        ' as nAahRowS, nAahChkS, nAahDteLast, qAahDteLast and dAahSum, so this call has to run
        ' before the value list is built.
        Call ReadHistoryInfo(oAxs.nAahRowS, oAxs.SummaryFlagCount, oAxs.nAahDteLast, oAxs.qAahDteLast, oAxs.dAahSum)
        With o1FrmAah1
            ' The summary grid is read one whole column at a time, each from row 1 down to
            ' o1Max.nAahRowS rather than the oAxs.nAahRowS filled in just above. Column 1 feeds
            ' ClipboardSummaryFlag, column 2 ClipboardSummaryDate and columns 3 to 6 qClpAahStr1
            ' to qClpAahStr4.
            oAxs.ClipboardSummaryFlag = qXss_GetClp(.XssAah1, 1, 1, 1, o1Max.nAahRowS, False)
            oAxs.ClipboardSummaryDate = qXss_GetClp(.XssAah1, 2, 1, 2, o1Max.nAahRowS, False)
            oAxs.qClpAahStr1 = qXss_GetClp(.XssAah1, 3, 1, 3, o1Max.nAahRowS, False)
            oAxs.qClpAahStr2 = qXss_GetClp(.XssAah1, 4, 1, 4, o1Max.nAahRowS, False)
            oAxs.qClpAahStr3 = qXss_GetClp(.XssAah1, 5, 1, 5, o1Max.nAahRowS, False)
            oAxs.qClpAahStr4 = qXss_GetClp(.XssAah1, 6, 1, 6, o1Max.nAahRowS, False)
            ' Column 7 gives the summary amounts and column 8 the summary totals, which completes
            ' the eight grid columns.
            oAxs.ClipboardSummaryAmount = qXss_GetClp(.XssAah1, 7, 1, 7, o1Max.nAahRowS, False)
            oAxs.ClipboardSummaryTotal = qXss_GetClp(.XssAah1, 8, 1, 8, o1Max.nAahRowS, False)
            ' Both summary spare fields stay empty.
            oAxs.SpareClipboardSummary = ""
            oAxs.SpareSummary = ""
        End With

        '------------------------

        iStrField = "[qIdz]"
        ' qIdz is the only value that comes from the caller. It is quoted with each single quote
        ' doubled, so an id of O'Neil becomes 'O''Neil'. This assignment, like the "[qIdz]" one
        ' before it, replaces the empty start value, so neither list begins with a comma; every
        ' later entry begins with one.
        iStrValue = "'" & Replace(qIdz, "'", "''") & "'"
        ' Text columns follow one pattern: the bracketed column name with a leading comma, then
        ' the value in single quotes, at the same position in both lists.
        iStrField &= ",[qStr01]"
        iStrValue = iStrValue & ",'" & oAxs.qStr01 & "'"
        iStrField &= ",[qStr02]"
        iStrValue = iStrValue & ",'" & oAxs.qStr02 & "'"
        iStrField &= ",[qStr03]"
        iStrValue = iStrValue & ",'" & oAxs.qStr03 & "'"
        iStrField &= ",[qStr04]"
        iStrValue = iStrValue & ",'" & oAxs.qStr04 & "'"
        iStrField &= ",[qStr05]"
        iStrValue = iStrValue & ",'" & oAxs.qStr05 & "'"
        iStrField &= ",[qStr06]"
        iStrValue = iStrValue & ",'" & oAxs.qStr06 & "'"
        iStrField &= ",[qStr07]"
        iStrValue = iStrValue & ",'" & oAxs.qStr07 & "'"
        iStrField &= ",[qStr08]"
        iStrValue = iStrValue & ",'" & oAxs.qStr08 & "'"
        iStrField &= ",[qStr09]"
        iStrValue = iStrValue & ",'" & oAxs.qStr09 & "'"
        iStrField &= ",[qStr10]"
        iStrValue = iStrValue & ",'" & oAxs.qStr10 & "'"
        iStrField &= ",[qStr11]"
        iStrValue = iStrValue & ",'" & oAxs.qStr11 & "'"
        iStrField &= ",[qStr12]"
        iStrValue = iStrValue & ",'" & oAxs.qStr12 & "'"
        iStrField &= ",[qStr13]"
        iStrValue = iStrValue & ",'" & oAxs.qStr13 & "'"
        iStrField &= ",[qStr14]"
        iStrValue = iStrValue & ",'" & oAxs.qStr14 & "'"
        iStrField &= ",[qStr15]"
        iStrValue = iStrValue & ",'" & oAxs.qStr15 & "'"
        iStrField &= ",[qStr16]"
        iStrValue = iStrValue & ",'" & oAxs.qStr16 & "'"
        iStrField &= ",[qStr17]"
        iStrValue = iStrValue & ",'" & oAxs.qStr17 & "'"
        iStrField &= ",[qStr18]"
        iStrValue = iStrValue & ",'" & oAxs.qStr18 & "'"
        iStrField &= ",[qStr19]"
        iStrValue = iStrValue & ",'" & oAxs.qStr19 & "'"
        iStrField &= ",[qStr20]"
        iStrValue = iStrValue & ",'" & oAxs.qStr20 & "'"
        iStrField &= ",[qStr21]"
        iStrValue = iStrValue & ",'" & oAxs.qStr21 & "'"
        iStrField &= ",[qStr22]"
        iStrValue = iStrValue & ",'" & oAxs.qStr22 & "'"
        iStrField &= ",[qStr23]"
        iStrValue = iStrValue & ",'" & oAxs.qStr23 & "'"
        iStrField &= ",[qStr24]"
        iStrValue = iStrValue & ",'" & oAxs.qStr24 & "'"
        iStrField &= ",[qStr25]"
        iStrValue = iStrValue & ",'" & oAxs.qStr25 & "'"
        iStrField &= ",[qStr26]"
        iStrValue = iStrValue & ",'" & oAxs.qStr26 & "'"
        iStrField &= ",[qStr27]"
        iStrValue = iStrValue & ",'" & oAxs.qStr27 & "'"
        iStrField &= ",[qStr28]"
        iStrValue = iStrValue & ",'" & oAxs.qStr28 & "'"
        iStrField &= ",[qStr29]"
        iStrValue = iStrValue & ",'" & oAxs.qStr29 & "'"
        iStrField &= ",[qStr30]"
        iStrValue = iStrValue & ",'" & oAxs.qStr30 & "'"
        iStrField &= ",[qStr31]"
        iStrValue = iStrValue & ",'" & oAxs.qStr31 & "'"
        iStrField &= ",[qStr32]"
        iStrValue = iStrValue & ",'" & oAxs.qStr32 & "'"
        iStrField &= ",[qStr33]"
        iStrValue = iStrValue & ",'" & oAxs.qStr33 & "'"
        iStrField &= ",[qStr34]"
        iStrValue = iStrValue & ",'" & oAxs.qStr34 & "'"
        iStrField &= ",[qStr35]"
        iStrValue = iStrValue & ",'" & oAxs.qStr35 & "'"
        iStrField &= ",[qStr36]"
        iStrValue = iStrValue & ",'" & oAxs.qStr36 & "'"
        ' qClpStr is quoted in the same way as the qStr values, with no Replace at this point.
        iStrField &= ",[qClpStr]"
        iStrValue = iStrValue & ",'" & oAxs.qClpStr & "'"
        iStrField &= ",[qStrX]"
        iStrValue = iStrValue & ",'" & oAxs.qStrX & "'"
        ' Dates fill two groups of columns: nDte01 to nDte12 take the DateNumber values unquoted,
        ' then qDte01 to qDte12 take the DateText values quoted, with single quotes doubled.
        iStrField &= ",[nDte01]"
        ' The DateNumber values use ToString without a culture argument, unlike the amounts below,
        ' which pass the invariant culture.
        iStrValue = iStrValue & "," & oAxs.DateNumber01.ToString()
        iStrField &= ",[nDte02]"
        iStrValue = iStrValue & "," & oAxs.DateNumber02.ToString()
        iStrField &= ",[nDte03]"
        iStrValue = iStrValue & "," & oAxs.DateNumber03.ToString()
        iStrField &= ",[nDte04]"
        iStrValue = iStrValue & "," & oAxs.DateNumber04.ToString()
        iStrField &= ",[nDte05]"
        iStrValue = iStrValue & "," & oAxs.DateNumber05.ToString()
        iStrField &= ",[nDte06]"
        iStrValue = iStrValue & "," & oAxs.DateNumber06.ToString()
        iStrField &= ",[nDte07]"
        iStrValue = iStrValue & "," & oAxs.DateNumber07.ToString()
        iStrField &= ",[nDte08]"
        iStrValue = iStrValue & "," & oAxs.DateNumber08.ToString()
        iStrField &= ",[nDte09]"
        iStrValue = iStrValue & "," & oAxs.DateNumber09.ToString()
        iStrField &= ",[nDte10]"
        iStrValue = iStrValue & "," & oAxs.DateNumber10.ToString()
        iStrField &= ",[nDte11]"
        iStrValue = iStrValue & "," & oAxs.DateNumber11.ToString()
        iStrField &= ",[nDte12]"
        iStrValue = iStrValue & "," & oAxs.DateNumber12.ToString()
        iStrField &= ",[qDte01]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText01, "'", "''") & "'"
        iStrField &= ",[qDte02]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText02, "'", "''") & "'"
        iStrField &= ",[qDte03]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText03, "'", "''") & "'"
        iStrField &= ",[qDte04]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText04, "'", "''") & "'"
        iStrField &= ",[qDte05]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText05, "'", "''") & "'"
        iStrField &= ",[qDte06]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText06, "'", "''") & "'"
        iStrField &= ",[qDte07]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText07, "'", "''") & "'"
        iStrField &= ",[qDte08]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText08, "'", "''") & "'"
        iStrField &= ",[qDte09]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText09, "'", "''") & "'"
        iStrField &= ",[qDte10]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText10, "'", "''") & "'"
        iStrField &= ",[qDte11]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText11, "'", "''") & "'"
        iStrField &= ",[qDte12]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.DateText12, "'", "''") & "'"
        iStrField &= ",[qClpDte]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardDate, "'", "''") & "'"
        iStrField &= ",[qDteX]"
        ' Spare values are placed inside quotes without Replace. They are set to the empty string
        ' above, so each one is written as two single quotes.
        iStrValue = iStrValue & ",'" & oAxs.SpareDate & "'"
        iStrField &= ",[dNum01]"
        ' Amounts go in unquoted, written with the invariant culture's decimal point, so a comma
        ' in the value list only ever separates values.
        iStrValue = iStrValue & "," & oAxs.dNum01.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum02]"
        iStrValue = iStrValue & "," & oAxs.dNum02.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum03]"
        iStrValue = iStrValue & "," & oAxs.dNum03.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum04]"
        iStrValue = iStrValue & "," & oAxs.dNum04.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum05]"
        iStrValue = iStrValue & "," & oAxs.dNum05.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum06]"
        iStrValue = iStrValue & "," & oAxs.dNum06.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum07]"
        iStrValue = iStrValue & "," & oAxs.dNum07.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum08]"
        iStrValue = iStrValue & "," & oAxs.dNum08.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum09]"
        iStrValue = iStrValue & "," & oAxs.dNum09.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum10]"
        iStrValue = iStrValue & "," & oAxs.dNum10.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum11]"
        iStrValue = iStrValue & "," & oAxs.dNum11.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[dNum12]"
        iStrValue = iStrValue & "," & oAxs.dNum12.ToString(Globalization.CultureInfo.InvariantCulture)
        iStrField &= ",[qClpNum]"
        ' Each block's range text, here qClpNum, is quoted and has its single quotes doubled,
        ' while the spare column that follows it is not passed through Replace.
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardAmount, "'", "''") & "'"
        iStrField &= ",[qNumX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareAmount & "'"
        ' The flags are written unquoted through ToString. If Flag01 is a Boolean, that gives True
        ' or False, the same form as the literal written for bExtX further down.
        iStrField &= ",[bChk01]"
        iStrValue = iStrValue & "," & oAxs.Flag01.ToString()
        iStrField &= ",[bChk02]"
        iStrValue = iStrValue & "," & oAxs.Flag02.ToString()
        iStrField &= ",[bChk03]"
        iStrValue = iStrValue & "," & oAxs.Flag03.ToString()
        iStrField &= ",[bChk04]"
        iStrValue = iStrValue & "," & oAxs.Flag04.ToString()
        iStrField &= ",[bChk05]"
        iStrValue = iStrValue & "," & oAxs.Flag05.ToString()
        iStrField &= ",[bChk06]"
        iStrValue = iStrValue & "," & oAxs.Flag06.ToString()
        iStrField &= ",[bChk07]"
        iStrValue = iStrValue & "," & oAxs.Flag07.ToString()
        iStrField &= ",[bChk08]"
        iStrValue = iStrValue & "," & oAxs.Flag08.ToString()
        iStrField &= ",[bChk09]"
        iStrValue = iStrValue & "," & oAxs.Flag09.ToString()
        iStrField &= ",[bChk10]"
        iStrValue = iStrValue & "," & oAxs.Flag10.ToString()
        iStrField &= ",[bChk11]"
        iStrValue = iStrValue & "," & oAxs.Flag11.ToString()
        iStrField &= ",[bChk12]"
        iStrValue = iStrValue & "," & oAxs.Flag12.ToString()
        iStrField &= ",[qClpChk]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardFlag, "'", "''") & "'"
        iStrField &= ",[qChkX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareFlag & "'"
        ' The two option texts are the raw TxtObo1 and TxtObo2 contents, quoted here with single
        ' quotes doubled.
        iStrField &= ",[qClpObo1]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardOption1, "'", "''") & "'"
        iStrField &= ",[qClpObo2]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardOption2, "'", "''") & "'"
        iStrField &= ",[qOboX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareOption & "'"
        ' nXpdRowS is written unquoted, so the column receives the n_Cchg result as a bare number
        ' in the value list.
        iStrField &= ",[nXpdRowS]"
        iStrValue = iStrValue & "," & oAxs.nXpdRowS.ToString()
        iStrField &= ",[qClpXpdStr]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.qClpXpdStr, "'", "''") & "'"
        iStrField &= ",[qClpXpdDte]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardExpandDate, "'", "''") & "'"
        iStrField &= ",[qClpXpdNum]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardExpandAmount, "'", "''") & "'"
        iStrField &= ",[qClpXpdChk]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardExpandFlag, "'", "''") & "'"
        iStrField &= ",[qXpdX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareExpand & "'"
        iStrField &= ",[qAabX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareAab & "'"
        ' The history values come from ReadHistoryInfo. Of them, only qAahDteLast is text and is
        ' quoted, and dAahSum is written with the invariant culture, as the amounts are.
        iStrField &= ",[nAahRowS]"
        iStrValue = iStrValue & "," & oAxs.nAahRowS.ToString()
        iStrField &= ",[nAahChkS]"
        iStrValue = iStrValue & "," & oAxs.SummaryFlagCount.ToString()
        iStrField &= ",[nAahDteLast]"
        iStrValue = iStrValue & "," & oAxs.nAahDteLast.ToString()
        iStrField &= ",[qAahDteLast]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.qAahDteLast, "'", "''") & "'"
        iStrField &= ",[dAahSum]"
        iStrValue = iStrValue & "," & oAxs.dAahSum.ToString(Globalization.CultureInfo.InvariantCulture)
        ' The eight summary range texts follow in grid column order 1 to 8, matching the reads
        ' above, each quoted with single quotes doubled.
        iStrField &= ",[qClpAahChk]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardSummaryFlag, "'", "''") & "'"
        iStrField &= ",[qClpAahDte]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardSummaryDate, "'", "''") & "'"
        iStrField &= ",[qClpAahStr1]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.qClpAahStr1, "'", "''") & "'"
        iStrField &= ",[qClpAahStr2]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.qClpAahStr2, "'", "''") & "'"
        iStrField &= ",[qClpAahStr3]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.qClpAahStr3, "'", "''") & "'"
        iStrField &= ",[qClpAahStr4]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.qClpAahStr4, "'", "''") & "'"
        iStrField &= ",[qClpAahNum]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardSummaryAmount, "'", "''") & "'"
        iStrField &= ",[qClpAahSum]"
        iStrValue = iStrValue & ",'" & Replace(oAxs.ClipboardSummaryTotal, "'", "''") & "'"
        iStrField &= ",[qClpAahX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareClipboardSummary & "'"
        iStrField &= ",[qAahX]"
        iStrValue = iStrValue & ",'" & oAxs.SpareSummary & "'"
        ' The ext columns get fixed literals on every call, none taken from oAxs: False, then 0
        ' and 0, then two empty strings.
        iStrField &= ",[bExtX]"
        iStrValue &= ",False"
        iStrField &= ",[nExtX]"
        iStrValue &= ",0"
        iStrField &= ",[jExtX]"
        iStrValue &= ",0"
        iStrField &= ",[qExt]"
        iStrValue &= ",''"
        iStrField &= ",[qExtX]"
        iStrValue &= ",''"
        ' The three update stamps are computed when this line runs. n_Dte and n_Tme are both given
        ' "now", and qUpdDte is quoted as q_Dte returns it, without Replace.
        iStrField &= ",[nUpdDte]"
        iStrValue = iStrValue & "," & n_Dte("now").ToString()
        iStrField &= ",[nUpdTme]"
        iStrValue = iStrValue & "," & n_Tme("now").ToString()
        iStrField &= ",[qUpdDte]"
        iStrValue = iStrValue & ",'" & q_Dte(-1, False, 11) & "'"

        ' The two lists are joined only here. For example, fields "[qIdz],[qStr01]" and values
        ' "'A1','x'" give ([qIdz],[qStr01]) VALUES ('A1','x').
        qZzf_SetSqlTpl = "(" & iStrField & ") VALUES (" & iStrValue & ")"
    End Function

End Module
