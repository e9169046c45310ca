Imports System.Data.OleDb

Partial Friend Module AaxRecordLoader

    Private Sub BuildCopyFieldList(ByVal oRdr As OleDbDataReader, ByVal qIdz As String, ByVal qUpd As String, ByRef qRetSqlFld As String, ByRef qRetSqlVal As String)
        '================================================================================================================
        'Build Insert Fields & Values
        '================================================================================================================
        qRetSqlFld = "[qIdz]" : qRetSqlVal = "'" & qIdz & "'"

        qRetSqlFld = qRetSqlFld & ",[qStr01]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr01").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr02]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr02").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr03]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr03").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr04]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr04").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr05]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr05").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr06]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr06").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr07]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr07").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr08]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr08").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr09]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr09").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr10]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr10").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr11]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr11").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr12]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr12").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr13]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr13").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr14]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr14").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr15]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr15").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr16]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr16").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr17]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr17").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr18]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr18").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr19]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr19").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr20]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr20").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr21]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr21").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr22]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr22").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr23]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr23").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr24]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr24").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr25]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr25").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr26]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr26").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr27]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr27").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr28]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr28").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr29]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr29").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr30]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr30").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr31]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr31").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr32]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr32").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr33]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr33").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr34]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr34").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr35]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr35").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStr36]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStr36").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpStr]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpStr").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qStrX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qStrX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[nDte01]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte01").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte02]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte02").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte03]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte03").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte04]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte04").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte05]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte05").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte06]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte06").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte07]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte07").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte08]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte08").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte09]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte09").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte10]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte10").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte11]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte11").ToString
        qRetSqlFld = qRetSqlFld & ",[nDte12]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nDte12").ToString

        qRetSqlFld = qRetSqlFld & ",[qDte01]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte01").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte02]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte02").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte03]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte03").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte04]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte04").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte05]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte05").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte06]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte06").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte07]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte07").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte08]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte08").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte09]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte09").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte10]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte10").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte11]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte11").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDte12]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDte12").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpDte]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpDte").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qDteX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qDteX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[dNum01]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum01").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum02]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum02").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum03]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum03").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum04]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum04").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum05]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum05").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum06]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum06").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum07]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum07").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum08]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum08").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum09]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum09").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum10]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum10").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum11]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum11").ToString
        qRetSqlFld = qRetSqlFld & ",[dNum12]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dNum12").ToString
        qRetSqlFld = qRetSqlFld & ",[qClpNum]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpNum").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qNumX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qNumX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[bChk01]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk01").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk02]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk02").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk03]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk03").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk04]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk04").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk05]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk05").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk06]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk06").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk07]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk07").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk08]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk08").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk09]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk09").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk10]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk10").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk11]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk11").ToString
        qRetSqlFld = qRetSqlFld & ",[bChk12]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bChk12").ToString
        qRetSqlFld = qRetSqlFld & ",[qClpChk]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpChk").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qChkX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qChkX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[qClpObo1]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpObo1").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpObo2]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpObo2").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qOboX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qOboX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[nXpdRowS]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nXpdRowS").ToString
        qRetSqlFld = qRetSqlFld & ",[qClpXpdStr]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpXpdStr").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpXpdDte]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpXpdDte").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpXpdNum]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpXpdNum").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpXpdChk]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpXpdChk").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qXpdX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qXpdX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[qAabX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qAabX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[nAahRowS]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nAahRowS").ToString
        qRetSqlFld = qRetSqlFld & ",[nAahChkS]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nAahChkS").ToString
        qRetSqlFld = qRetSqlFld & ",[nAahDteLast]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nAahDteLast").ToString
        qRetSqlFld = qRetSqlFld & ",[qAahDteLast]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qAahDteLast").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[dAahSum]" : qRetSqlVal = qRetSqlVal & "," & oRdr("dAahSum").ToString

        qRetSqlFld = qRetSqlFld & ",[qClpAahChk]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahChk").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahDte]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahDte").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr1]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahStr1").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr2]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahStr2").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr3]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahStr3").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr4]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahStr4").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahNum]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahNum").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahSum]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahSum").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qClpAahX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qClpAahX").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qAahX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qAahX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[bExtX]" : qRetSqlVal = qRetSqlVal & "," & oRdr("bExtX").ToString
        qRetSqlFld = qRetSqlFld & ",[nExtX]" : qRetSqlVal = qRetSqlVal & "," & oRdr("nExtX").ToString
        qRetSqlFld = qRetSqlFld & ",[jExtX]" : qRetSqlVal = qRetSqlVal & "," & oRdr("jExtX").ToString
        qRetSqlFld = qRetSqlFld & ",[qExt]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qExt").ToString & "'"
        qRetSqlFld = qRetSqlFld & ",[qExtX]" : qRetSqlVal = qRetSqlVal & ",'" & oRdr("qExtX").ToString & "'"

        qRetSqlFld = qRetSqlFld & ",[nUpdDte]" : qRetSqlVal = qRetSqlVal & "," & FormUtil.n_Dte(qUpd)
        qRetSqlFld = qRetSqlFld & ",[nUpdTme]" : qRetSqlVal = qRetSqlVal & "," & FormUtil.n_Tme("now").ToString
        qRetSqlFld = qRetSqlFld & ",[qUpdDte]" : qRetSqlVal = qRetSqlVal & ",'" & qUpd & "'"
        '================================================================================================================
    End Sub
    Private Function TryCountRowsInDatabase(ByVal nGrp As Integer, ByRef nRetRowS As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '================================================================================================================
        '1.ByVal...1.nGrp.....1.1.Integer
        '2.ByRef...2.nRetRowS.....2.1.Integer
        '3.ByRef...3.nRetErr....3.1.Integer
        '4.ByRef...4.qRetErr....4.1.String
        '================================================================================================================
        Dim bOk As Boolean = False
        Dim qFilNme As String = ""
        Dim qRowSCnt As String = ""
        '================================================================================================================
        Dim qBasDir As String = ActionHelpers.GetDataFolder()
        Dim qPfx As String = "bas", nGrp_Fil As Integer = nGrp
        qFilNme = qBasDir & ActionHelpers.GetFileName(qPfx, nGrp_Fil, 0)
        '================================================================================================================
        Try
            qRowSCnt = "SELECT COUNT([qIdz]) FROM TblAax"
            Dim oDbCon As New OleDbConnection
            Dim oDbCmd As New OleDbCommand
            If AccessDatabase.bMdb_Open(oDbCon, qFilNme, "<database-password>", nRetErr, qRetErr) Then
                With oDbCmd
                    .Connection = oDbCon
                    .CommandText = qRowSCnt
                    .CommandType = CommandType.Text
                    nRetRowS = FormUtil.n_Cchg(.ExecuteScalar.ToString)
                    .Dispose()
                End With
                If AccessDatabase.bMdb_Close(oDbCon, nRetErr, qRetErr) Then
                Else
                    GoTo zExit
                End If
            Else
                GoTo zExit
            End If
            '============================================================================================================
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
            GoTo zExit
        End Try
        bOk = True
        '================================================================================================================
zExit:
        '================================================================================================================
        Return bOk
        '================================================================================================================
    End Function
    Private Function TryRefreshGroupInfo(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        '================================================================================================================
        '1.ByRef...1.nRetErr....1.1.Integer
        '2.ByRef...2.qRetErr....2.1.String
        '================================================================================================================
        'Desc...: Complete GRP Info
        '================================================================================================================
        Dim bOk As Boolean = False
        Dim nGrp As Integer = 0
        Dim qFilNme As String = ""
        Dim qRowSCnt As String = ""
        '================================================================================================================
        Try
            '
            qRowSCnt = "SELECT COUNT([qIdz]) FROM TblAax"
            Dim oDbCon As New OleDbConnection
            Dim oDbCmd As New OleDbCommand
            For nGrp = 1 To ActionHelpers.o1Max.GroupLimit
                '============================================================================================================
                Dim qBasDir As String = ActionHelpers.GetDataFolder()
                Dim qPfx As String = "bas", nGrp_Fil As Integer = nGrp
                qFilNme = qBasDir & ActionHelpers.GetFileName(qPfx, nGrp_Fil, 0)
                '============================================================================================================
                If AccessDatabase.bMdb_Open(oDbCon, qFilNme, "<database-password>", nRetErr, qRetErr) Then
                    '============================================================================================================
                    With oDbCmd : .Connection = oDbCon
                        '====================================================================================================
                        .CommandText = qRowSCnt : .CommandType = CommandType.Text
                        FormUtil.o0GrpA(nGrp).nFilS = FormUtil.n_Cchg(.ExecuteScalar.ToString) : .Dispose()
                        '====================================================================================================
                    End With
                    '============================================================================================================
                    oDbCon.Close()
                Else
                    GoTo zExit
                End If
            Next : oDbCon.Dispose()
            '================================================================================================================
            'GET DMY GRP Info
            '================================================================================================================
            Dim qSveDir As String = ActionHelpers.GetDataFolder(), qSvePfx As String = "bas", nSveFil As Integer = -2
            Dim qSveFilNme As String = qSveDir & ActionHelpers.GetFileName(qSvePfx, nSveFil, 0)
            FormUtil.b0Dmy = FormUtil.b_GrpSve(qSveFilNme, 0, 0, 0, "")
            '================================================================================================================
        Catch ex As Exception
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
            GoTo zExit
        End Try
        bOk = True
        '================================================================================================================
zExit:
        '================================================================================================================
        Return bOk
        '================================================================================================================
    End Function
    Private Function TryImportClipboard(ByVal qClp As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '================================================================================================================
        '1.ByVal...1.qClp.....1.1.String
        '2.ByRef...2.nRetErr....2.1.Integer
        '3.ByRef...3.qRetErr....3.1.String
        '================================================================================================================
        'Desc...: Import QCLP into Aas.XssAas1
        '================================================================================================================
        Dim bOk As Boolean = False, nRetRowS As Integer = 0
        '================================================================================================================
        If TryPasteClipboardRows(qClp, nRetRowS, nRetErr, qRetErr) Then
            If ImportRows(nRetRowS, nRetErr, qRetErr) Then
                bOk = True
            Else
                AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount = nRetRowS
            End If
        End If
        '================================================================================================================
        Return bOk
        '================================================================================================================
    End Function
    Private Function TryPasteClipboardRows(ByVal qClp As String, ByRef nRetRowS As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        '================================================================================================================
        '1.ByVal...1.qClp.....1.1.String
        '2.ByRef...2.nRetRowS.....2.1.Integer
        '3.ByRef...3.nRetErr....3.1.Integer
        '4.ByRef...4.qRetErr....4.1.String
        '================================================================================================================
        'NOTE: 
        'QCLP PASTED FROM A WORKSHEET...TO OUR 2D GRID (XSS)... MaxCol =72 
        '================================================================================================================
        Dim bOk As Boolean = False
        Dim nClpRowS As Integer = 0, nClpColS As Integer = 0
        Dim nClpRow As Integer = 0, nClpCol As Integer = 0
        Dim dIdzBas As Decimal = 0D
        '================================================================================================================
        Dim aClpCol(0) As String 'OUR QCLP COTA TO BE TRANSFORMED INTO CELL ENTRIES (EACH NODE)...
        Dim aClpRow(0) As String 'OUR QCLP ROWS COTA (EVERY NODE IS A ROW)...
        '================================================================================================================
        If ReadBaseIndex(FormUtil.o0App.nGrpNow, dIdzBas, nRetErr, qRetErr) Then
            '============================================================================================================
            FormUtil.a_ClpAryRow(qClp, nClpRowS, aClpRow)
            If aClpRow(nClpRowS) = "" Then 'LAST ROW EMPTY...
                nClpRowS = nClpRowS - 1
            End If
            '============================================================================================================
            'EXPAND NEW RECORD ROWS...
            '============================================================================================================
            With AppForms.o1FrmAas1.XssAas1 : .SuspendLayout() : End With
            'Find LastRow...before adding more rows...
            With AppForms.o1FrmAas1.XssAas1.ActiveSheet : nRetRowS = .RowCount : .RowCount += nClpRowS
                If .RowCount > ActionHelpers.o1Max.nAasRowS Then
                    .RowCount = ActionHelpers.o1Max.nAasRowS : nClpRowS = ActionHelpers.o1Max.nAasRowS - nRetRowS
                End If
                For nClpRow = 1 To nClpRowS
                    '========================================================================================================
                    FormUtil.a_ClpAryCol(aClpRow(nClpRow), nClpColS, aClpCol)
                    For nClpCol = 1 To nClpColS
                        Select Case nClpCol
                            Case 1 To 72
                                Try : .SetValue(nRetRowS + nClpRow - 1, 1 + nClpCol - 1, aClpCol(nClpCol))
                                Catch ex As Exception
                                    With Err() : nRetErr = .Number : qRetErr = .Description : End With
                                    .RowCount = nRetRowS : AppForms.o1FrmAas1.XssAas1.ResumeLayout() : GoTo zExit
                                End Try
                        End Select
                    Next
                    .SetValue(nRetRowS + nClpRow - 1, 81 - 1, FormUtil.q_Dte(-1, False, 11))
                    .SetValue(nRetRowS + nClpRow - 1, 85 - 1, (dIdzBas + nClpRow).ToString)
                    '=========================================================================================================
                Next
            End With
            AppForms.o1FrmAas1.XssAas1.ResumeLayout()
            bOk = True
        Else : GoTo zExit
        End If
        '================================================================================================================
zExit:
        '================================================================================================================
        Return bOk
    End Function

End Module
