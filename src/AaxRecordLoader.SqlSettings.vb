' Builds the column list and VALUES part of an SQL insert for three settings records: the program
' options in IniData, the master state in MasterData and the twenty clipboard presets in Preset.
' Each builder reads its shared module-level object and appends bracketed column names to one
' string and matching literals to another, in the same order, then returns them joined as "(names)
' VALUES (literals)". Every row gets the same fixed [qIdz] key, fixed defaults for the five Ext
' columns, and the current date and time from n_Dte and n_Tme. Text values pass through q_RplApoDQ
' and are wrapped in single quotes, while numbers and Booleans are written with ToString.
Partial Friend Module AaxRecordLoader
    ''' <summary>
    ''' Returns the fragment for IniData, 47 columns including the key. The text has no INSERT
    ''' keyword or table name, so it is only usable after one. To add a column, append its name and
    ''' its value in the same statement, so that the nth name still lines up with the nth value. A
    ''' name without its value leaves the two lists with different counts.
    ''' </summary>
    Private Function qZzf_SetSqlIni() As String
        ' qFld holds the column names and qVal the literals. Both are overwritten by the key
        ' below, so that first entry has no leading comma, and every later append starts with one.
        Dim qFld As String = ""
        Dim qVal As String = ""

        '----- [qIdz(16)]
        qFld = "[qIdz]" : qVal = "'1000000000000000'"

        ' Booleans become unquoted True or False through ToString, so the target SQL dialect must
        ' accept those words as literals. The mail password is first passed through q_PwdEnc(2,
        ' ..., False), and only that result is quoted and stored. The invoice, mail and port
        ' fields are the quoted text values in this record.
        With IniData
            '----- [nCboSttAax]
            qFld &= ",[nCboSttAax]" : qVal &= "," & .ComboStartAax.ToString
            '----- [nJumpAas]
            qFld &= ",[nJumpAas]" : qVal &= "," & .nJumpAas.ToString
            '----- [nJumpPrv]
            qFld &= ",[nJumpPrv]" : qVal &= "," & .nJumpPrv.ToString
            '----- [nAasFixColS]
            qFld &= ",[nAasFixColS]" : qVal &= "," & .nAasFixColS.ToString

            '----- [bChkFndIme]
            qFld &= ",[bChkFndIme]" : qVal &= "," & .CheckFindImmediate.ToString
            '----- [bChkFndFzy]
            qFld &= ",[bChkFndFzy]" : qVal &= "," & .CheckFindFuzzy.ToString
            '----- [bChkIpfFzy]
            qFld &= ",[bChkIpfFzy]" : qVal &= "," & .CheckImportFuzzy.ToString
            '----- [bChkIpfAab]
            qFld &= ",[bChkIpfAab]" : qVal &= "," & .CheckImportAab.ToString

            '----- [nCboBcd]
            qFld &= ",[nCboBcd]" : qVal &= "," & .ComboBarcode.ToString
            '----- [nBcfLen]
            qFld &= ",[nBcfLen]" : qVal &= "," & .nBcfLen.ToString
            '----- [bChkBcdCD]
            qFld &= ",[bChkBcdCD]" : qVal &= "," & .CheckBarcodeCd.ToString
            '----- [nCboBcfEdt]
            qFld &= ",[nCboBcfEdt]" : qVal &= "," & .ComboBarcodeEdit.ToString
            '----- [bChkBcfAab]
            qFld &= ",[bChkBcfAab]" : qVal &= "," & .CheckBarcodeAab.ToString

            '----- [bChkAasHis]
            qFld &= ",[bChkAasHis]" : qVal &= "," & .CheckAasHistory.ToString
            '----- [bChkAasUpd]
            qFld &= ",[bChkAasUpd]" : qVal &= "," & .CheckAasUpdate.ToString
            '----- [bChkZipPrf]
            qFld &= ",[bChkZipPrf]" : qVal &= "," & .bChkZipPrf.ToString
            '----- [bChkZipWid]
            qFld &= ",[bChkZipWid]" : qVal &= "," & .bChkZipWid.ToString

            '----- [bChkMovTab]
            qFld &= ",[bChkMovTab]" : qVal &= "," & .bChkMovTab.ToString
            '----- [bChkMovEnt]
            qFld &= ",[bChkMovEnt]" : qVal &= "," & .CheckMoveEnter.ToString

            '----- [nSkdDayS]
            qFld &= ",[nSkdDayS]" : qVal &= "," & .nSkdDayS.ToString
            '----- [nCboImgMod]
            qFld &= ",[nCboImgMod]" : qVal &= "," & .nCboImgMod.ToString

            '----- [qSirCop1]
            qFld &= ",[qSirCop1]" : qVal &= ",'" & q_RplApoDQ(.InvoiceCopy1) & "'"
            '----- [qSirCop2]
            qFld &= ",[qSirCop2]" : qVal &= ",'" & q_RplApoDQ(.InvoiceCopy2) & "'"
            '----- [qSirCop3]
            qFld &= ",[qSirCop3]" : qVal &= ",'" & q_RplApoDQ(.InvoiceCopy3) & "'"
            '----- [qSirPer1]
            qFld &= ",[qSirPer1]" : qVal &= ",'" & q_RplApoDQ(.InvoicePeriod1) & "'"
            '----- [qSirPer2]
            qFld &= ",[qSirPer2]" : qVal &= ",'" & q_RplApoDQ(.InvoicePeriod2) & "'"
            '----- [qSirPer3]
            qFld &= ",[qSirPer3]" : qVal &= ",'" & q_RplApoDQ(.InvoicePeriod3) & "'"

            '----- [bChkDiaFin]
            qFld &= ",[bChkDiaFin]" : qVal &= "," & .CheckDialogFinish.ToString
            '----- [bChkCnfDel]
            qFld &= ",[bChkCnfDel]" : qVal &= "," & .CheckConfirmDelete.ToString

            '----- [qMlxMal]
            qFld &= ",[qMlxMal]" : qVal &= ",'" & q_RplApoDQ(.MailAddress) & "'"
            '----- [qMlxNme]
            qFld &= ",[qMlxNme]" : qVal &= ",'" & q_RplApoDQ(.MailName) & "'"
            '----- [qMlxTtl]
            qFld &= ",[qMlxTtl]" : qVal &= ",'" & q_RplApoDQ(.MailTitle) & "'"
            '----- [bChkMlxNme]
            qFld &= ",[bChkMlxNme]" : qVal &= "," & .CheckMailName.ToString
            '----- [qMlxSmtp]
            qFld &= ",[qMlxSmtp]" : qVal &= ",'" & q_RplApoDQ(.MailSmtpServer) & "'"
            '----- [qMlxPort]
            qFld &= ",[qMlxPort]" : qVal &= ",'" & q_RplApoDQ(.qMlxPort) & "'"
            '----- [qMlxUsr]
            qFld &= ",[qMlxUsr]" : qVal &= ",'" & q_RplApoDQ(.MailUser) & "'"
            '----- [qMlxPwd]
            qFld &= ",[qMlxPwd]" : qVal &= ",'" & q_RplApoDQ(q_PwdEnc(2, .MailPassword, False)) & "'"
            '----- [bChkMlxBcc]
            qFld &= ",[bChkMlxBcc]" : qVal &= "," & .CheckMailBcc.ToString
            '----- [qMlxBdy]
            qFld &= ",[qMlxBdy]" : qVal &= ",'" & q_RplApoDQ(.MailBody) & "'"

            '----- [bExtX] False
            qFld &= ",[bExtX]" : qVal &= ",False"
            '----- [nExtX] 0
            qFld &= ",[nExtX]" : qVal &= ",0"
            '----- [jExtX] 0
            qFld &= ",[jExtX]" : qVal &= ",0"
            '----- [qExt]
            qFld &= ",[qExt]" : qVal &= ",''"
            '----- [qExtX]
            qFld &= ",[qExtX]" : qVal &= ",''"

            '----- [nUpdDte]
            qFld &= ",[nUpdDte]" : qVal &= "," & n_Dte("now").ToString
            '----- [nUpdTme]
            qFld &= ",[nUpdTme]" : qVal &= "," & n_Tme("now").ToString
        End With

        ' Worked example with only the key and a ComboStartAax of 3: qFld is "[qIdz],[nCboSttAax]"
        ' and qVal is "'1000000000000000',3". The result is "([qIdz],[nCboSttAax]) VALUES
        ' ('1000000000000000',3)".
        Return "(" & qFld & ") VALUES (" & qVal & ")"
    End Function

    ''' <summary>
    ''' Returns the fragment for MasterData, 11 columns: the key, the kind, the row count and the
    ''' clipboard text, then the same Ext defaults and timestamp pair as the other two builders. The
    ''' key literal is identical in all three builders, so these methods do not use it to tell rows
    ''' apart.
    ''' </summary>
    Private Function qZzf_SetSqlMas() As String
        Dim qFld As String = ""
        Dim qVal As String = ""

        '----- [qIdz(16)]
        qFld = "[qIdz]" : qVal = "'1000000000000000'"

        ' Kind and nRowS are written unquoted, so their ToString output must already be a valid
        ' SQL number. Clipboard is the only quoted text in this record.
        With MasterData
            '----- [nKnd]
            qFld &= ",[nKnd]" : qVal &= "," & .Kind.ToString
            '----- [nRowS]
            qFld &= ",[nRowS]" : qVal &= "," & .nRowS.ToString
            '----- [qClp]
            qFld &= ",[qClp]" : qVal &= ",'" & q_RplApoDQ(.Clipboard) & "'"

            '----- [bExtX]
            qFld &= ",[bExtX]" : qVal &= ",False"
            '----- [nExtX]
            qFld &= ",[nExtX]" : qVal &= ",0"
            '----- [jExtX]
            qFld &= ",[jExtX]" : qVal &= ",0"
            '----- [qExt]
            qFld &= ",[qExt]" : qVal &= ",''"
            '----- [qExtX]
            qFld &= ",[qExtX]" : qVal &= ",''"

            '----- [nUpdDte]
            qFld &= ",[nUpdDte]" : qVal &= "," & n_Dte("now").ToString
            '----- [nUpdTme]
            qFld &= ",[nUpdTme]" : qVal &= "," & n_Tme("now").ToString
        End With

        ' n_Dte and n_Tme are called separately with "now", so the stored date and time come from
        ' two distinct calls rather than one captured instant.
        Return "(" & qFld & ") VALUES (" & qVal & ")"
    End Function

    ''' <summary>
    ''' Returns the fragment for Preset. The values Clipboard01 to Clipboard20 go into columns
    ''' qClp01 to qClp20 in numeric order, and every one is a quoted text literal.
    ''' </summary>
    Private Function qZzf_SetSqlPrs() As String
        Dim qFld As String = ""
        Dim qVal As String = ""

        '----- [qIdz(16)]
        qFld = "[qIdz]" : qVal = "'1000000000000000'"

        ' The values are embedded in the SQL text as literals rather than passed as parameters, so
        ' each preset string goes through q_RplApoDQ before the single quotes are added around it.
        With Preset
            '----- [qClp01]
            qFld &= ",[qClp01]" : qVal &= ",'" & q_RplApoDQ(.Clipboard01) & "'"
            '----- [qClp02]
            qFld &= ",[qClp02]" : qVal &= ",'" & q_RplApoDQ(.Clipboard02) & "'"
            '----- [qClp03]
            qFld &= ",[qClp03]" : qVal &= ",'" & q_RplApoDQ(.Clipboard03) & "'"
            '----- [qClp04]
            qFld &= ",[qClp04]" : qVal &= ",'" & q_RplApoDQ(.Clipboard04) & "'"
            '----- [qClp05]
            qFld &= ",[qClp05]" : qVal &= ",'" & q_RplApoDQ(.Clipboard05) & "'"

            '----- [qClp06]
            qFld &= ",[qClp06]" : qVal &= ",'" & q_RplApoDQ(.Clipboard06) & "'"
            '----- [qClp07]
            qFld &= ",[qClp07]" : qVal &= ",'" & q_RplApoDQ(.Clipboard07) & "'"
            '----- [qClp08]
            qFld &= ",[qClp08]" : qVal &= ",'" & q_RplApoDQ(.Clipboard08) & "'"
            '----- [qClp09]
            qFld &= ",[qClp09]" : qVal &= ",'" & q_RplApoDQ(.Clipboard09) & "'"
            '----- [qClp10]
            qFld &= ",[qClp10]" : qVal &= ",'" & q_RplApoDQ(.Clipboard10) & "'"

            '----- [qClp11]
            qFld &= ",[qClp11]" : qVal &= ",'" & q_RplApoDQ(.Clipboard11) & "'"
            '----- [qClp12]
            qFld &= ",[qClp12]" : qVal &= ",'" & q_RplApoDQ(.Clipboard12) & "'"
            '----- [qClp13]
            qFld &= ",[qClp13]" : qVal &= ",'" & q_RplApoDQ(.Clipboard13) & "'"
            '----- [qClp14]
            qFld &= ",[qClp14]" : qVal &= ",'" & q_RplApoDQ(.Clipboard14) & "'"
            '----- [qClp15]
            qFld &= ",[qClp15]" : qVal &= ",'" & q_RplApoDQ(.Clipboard15) & "'"

            '----- [qClp16]
            qFld &= ",[qClp16]" : qVal &= ",'" & q_RplApoDQ(.Clipboard16) & "'"
            '----- [qClp17]
            qFld &= ",[qClp17]" : qVal &= ",'" & q_RplApoDQ(.Clipboard17) & "'"
            '----- [qClp18]
            qFld &= ",[qClp18]" : qVal &= ",'" & q_RplApoDQ(.Clipboard18) & "'"
            '----- [qClp19]
            qFld &= ",[qClp19]" : qVal &= ",'" & q_RplApoDQ(.Clipboard19) & "'"
            '----- [qClp20]
            qFld &= ",[qClp20]" : qVal &= ",'" & q_RplApoDQ(.Clipboard20) & "'"

            '----- [bExtX] False
            qFld &= ",[bExtX]" : qVal &= ",False"
            '----- [nExtX] 0
            qFld &= ",[nExtX]" : qVal &= ",0"
            '----- [jExtX] 0
            qFld &= ",[jExtX]" : qVal &= ",0"
            '----- [qExt]
            qFld &= ",[qExt]" : qVal &= ",''"
            '----- [qExtX]
            qFld &= ",[qExtX]" : qVal &= ",''"

            '----- [nUpdDte]
            qFld &= ",[nUpdDte]" : qVal &= "," & n_Dte("now").ToString
            '----- [nUpdTme]
            qFld &= ",[nUpdTme]" : qVal &= "," & n_Tme("now").ToString
        End With

        ' Twenty presets, five Ext columns, two time columns and the key give 28 entries in each
        ' list; both lists must keep the same count for the VALUES clause to match its columns.
        Return "(" & qFld & ") VALUES (" & qVal & ")"
    End Function

End Module
