Imports System.Data.OleDb

Partial Friend Module AaxRecordLoader

    ''' <summary>
    ''' Fills qRetSqlFld and qRetSqlVal with matching comma lists for an INSERT that copies the
    ''' reader's current row under the ID qIdz, and fills oPrm with one value per ? marker. Every
    ''' column except the ID and the three update columns goes through a parameter; those four are
    ''' written into the SQL text directly. The reader must already be positioned on a row, and its
    ''' result set must contain every column named here, or the name lookup throws.
    ''' </summary>
    Private Sub BuildCopyFieldList(ByVal oRdr As OleDbDataReader, ByVal qIdz As String, ByVal qUpd As String, ByRef qRetSqlFld As String, ByRef qRetSqlVal As String, ByVal oPrm As OleDbParameterCollection)
        '================================================================================================================
        'Build Insert Fields & Values
        '================================================================================================================
        qRetSqlFld = "[qIdz]" : qRetSqlVal = "'" & qIdz & "'" : oPrm.Clear()

        ' OLE DB matches ? markers by position, not by the @ names, so each field name, marker and
        ' AddWithValue call must be added in the same order; adding a column to only one of the
        ' three lists shifts every later value into the wrong column.
        qRetSqlFld = qRetSqlFld & ",[qStr01]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr01", oRdr("qStr01"))
        qRetSqlFld = qRetSqlFld & ",[qStr02]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr02", oRdr("qStr02"))
        qRetSqlFld = qRetSqlFld & ",[qStr03]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr03", oRdr("qStr03"))
        qRetSqlFld = qRetSqlFld & ",[qStr04]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr04", oRdr("qStr04"))
        qRetSqlFld = qRetSqlFld & ",[qStr05]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr05", oRdr("qStr05"))
        qRetSqlFld = qRetSqlFld & ",[qStr06]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr06", oRdr("qStr06"))
        qRetSqlFld = qRetSqlFld & ",[qStr07]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr07", oRdr("qStr07"))
        qRetSqlFld = qRetSqlFld & ",[qStr08]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr08", oRdr("qStr08"))
        qRetSqlFld = qRetSqlFld & ",[qStr09]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr09", oRdr("qStr09"))
        qRetSqlFld = qRetSqlFld & ",[qStr10]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr10", oRdr("qStr10"))
        qRetSqlFld = qRetSqlFld & ",[qStr11]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr11", oRdr("qStr11"))
        qRetSqlFld = qRetSqlFld & ",[qStr12]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr12", oRdr("qStr12"))
        qRetSqlFld = qRetSqlFld & ",[qStr13]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr13", oRdr("qStr13"))
        qRetSqlFld = qRetSqlFld & ",[qStr14]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr14", oRdr("qStr14"))
        qRetSqlFld = qRetSqlFld & ",[qStr15]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr15", oRdr("qStr15"))
        qRetSqlFld = qRetSqlFld & ",[qStr16]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr16", oRdr("qStr16"))
        qRetSqlFld = qRetSqlFld & ",[qStr17]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr17", oRdr("qStr17"))
        qRetSqlFld = qRetSqlFld & ",[qStr18]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr18", oRdr("qStr18"))
        qRetSqlFld = qRetSqlFld & ",[qStr19]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr19", oRdr("qStr19"))
        qRetSqlFld = qRetSqlFld & ",[qStr20]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr20", oRdr("qStr20"))
        qRetSqlFld = qRetSqlFld & ",[qStr21]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr21", oRdr("qStr21"))
        qRetSqlFld = qRetSqlFld & ",[qStr22]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr22", oRdr("qStr22"))
        qRetSqlFld = qRetSqlFld & ",[qStr23]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr23", oRdr("qStr23"))
        qRetSqlFld = qRetSqlFld & ",[qStr24]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr24", oRdr("qStr24"))
        qRetSqlFld = qRetSqlFld & ",[qStr25]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr25", oRdr("qStr25"))
        qRetSqlFld = qRetSqlFld & ",[qStr26]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr26", oRdr("qStr26"))
        qRetSqlFld = qRetSqlFld & ",[qStr27]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr27", oRdr("qStr27"))
        qRetSqlFld = qRetSqlFld & ",[qStr28]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr28", oRdr("qStr28"))
        qRetSqlFld = qRetSqlFld & ",[qStr29]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr29", oRdr("qStr29"))
        qRetSqlFld = qRetSqlFld & ",[qStr30]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr30", oRdr("qStr30"))
        qRetSqlFld = qRetSqlFld & ",[qStr31]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr31", oRdr("qStr31"))
        qRetSqlFld = qRetSqlFld & ",[qStr32]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr32", oRdr("qStr32"))
        qRetSqlFld = qRetSqlFld & ",[qStr33]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr33", oRdr("qStr33"))
        qRetSqlFld = qRetSqlFld & ",[qStr34]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr34", oRdr("qStr34"))
        qRetSqlFld = qRetSqlFld & ",[qStr35]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr35", oRdr("qStr35"))
        qRetSqlFld = qRetSqlFld & ",[qStr36]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStr36", oRdr("qStr36"))
        qRetSqlFld = qRetSqlFld & ",[qClpStr]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpStr", oRdr("qClpStr"))
        ' Values are passed as read, so a null column arrives as DBNull.Value and is inserted as
        ' null, and AddWithValue takes each parameter's type from the runtime type of its value.
        qRetSqlFld = qRetSqlFld & ",[qStrX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qStrX", oRdr("qStrX"))

        qRetSqlFld = qRetSqlFld & ",[nDte01]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte01", oRdr("nDte01"))
        qRetSqlFld = qRetSqlFld & ",[nDte02]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte02", oRdr("nDte02"))
        qRetSqlFld = qRetSqlFld & ",[nDte03]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte03", oRdr("nDte03"))
        qRetSqlFld = qRetSqlFld & ",[nDte04]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte04", oRdr("nDte04"))
        qRetSqlFld = qRetSqlFld & ",[nDte05]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte05", oRdr("nDte05"))
        qRetSqlFld = qRetSqlFld & ",[nDte06]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte06", oRdr("nDte06"))
        qRetSqlFld = qRetSqlFld & ",[nDte07]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte07", oRdr("nDte07"))
        qRetSqlFld = qRetSqlFld & ",[nDte08]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte08", oRdr("nDte08"))
        qRetSqlFld = qRetSqlFld & ",[nDte09]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte09", oRdr("nDte09"))
        qRetSqlFld = qRetSqlFld & ",[nDte10]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte10", oRdr("nDte10"))
        qRetSqlFld = qRetSqlFld & ",[nDte11]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte11", oRdr("nDte11"))
        qRetSqlFld = qRetSqlFld & ",[nDte12]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nDte12", oRdr("nDte12"))

        qRetSqlFld = qRetSqlFld & ",[qDte01]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte01", oRdr("qDte01"))
        qRetSqlFld = qRetSqlFld & ",[qDte02]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte02", oRdr("qDte02"))
        qRetSqlFld = qRetSqlFld & ",[qDte03]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte03", oRdr("qDte03"))
        qRetSqlFld = qRetSqlFld & ",[qDte04]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte04", oRdr("qDte04"))
        qRetSqlFld = qRetSqlFld & ",[qDte05]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte05", oRdr("qDte05"))
        qRetSqlFld = qRetSqlFld & ",[qDte06]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte06", oRdr("qDte06"))
        qRetSqlFld = qRetSqlFld & ",[qDte07]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte07", oRdr("qDte07"))
        qRetSqlFld = qRetSqlFld & ",[qDte08]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte08", oRdr("qDte08"))
        qRetSqlFld = qRetSqlFld & ",[qDte09]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte09", oRdr("qDte09"))
        qRetSqlFld = qRetSqlFld & ",[qDte10]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte10", oRdr("qDte10"))
        qRetSqlFld = qRetSqlFld & ",[qDte11]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte11", oRdr("qDte11"))
        qRetSqlFld = qRetSqlFld & ",[qDte12]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDte12", oRdr("qDte12"))
        qRetSqlFld = qRetSqlFld & ",[qClpDte]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpDte", oRdr("qClpDte"))
        qRetSqlFld = qRetSqlFld & ",[qDteX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qDteX", oRdr("qDteX"))

        qRetSqlFld = qRetSqlFld & ",[dNum01]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum01", oRdr("dNum01"))
        qRetSqlFld = qRetSqlFld & ",[dNum02]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum02", oRdr("dNum02"))
        qRetSqlFld = qRetSqlFld & ",[dNum03]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum03", oRdr("dNum03"))
        qRetSqlFld = qRetSqlFld & ",[dNum04]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum04", oRdr("dNum04"))
        qRetSqlFld = qRetSqlFld & ",[dNum05]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum05", oRdr("dNum05"))
        qRetSqlFld = qRetSqlFld & ",[dNum06]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum06", oRdr("dNum06"))
        qRetSqlFld = qRetSqlFld & ",[dNum07]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum07", oRdr("dNum07"))
        qRetSqlFld = qRetSqlFld & ",[dNum08]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum08", oRdr("dNum08"))
        qRetSqlFld = qRetSqlFld & ",[dNum09]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum09", oRdr("dNum09"))
        qRetSqlFld = qRetSqlFld & ",[dNum10]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum10", oRdr("dNum10"))
        qRetSqlFld = qRetSqlFld & ",[dNum11]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum11", oRdr("dNum11"))
        qRetSqlFld = qRetSqlFld & ",[dNum12]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dNum12", oRdr("dNum12"))
        qRetSqlFld = qRetSqlFld & ",[qClpNum]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpNum", oRdr("qClpNum"))
        qRetSqlFld = qRetSqlFld & ",[qNumX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qNumX", oRdr("qNumX"))

        qRetSqlFld = qRetSqlFld & ",[bChk01]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk01", oRdr("bChk01"))
        qRetSqlFld = qRetSqlFld & ",[bChk02]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk02", oRdr("bChk02"))
        qRetSqlFld = qRetSqlFld & ",[bChk03]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk03", oRdr("bChk03"))
        qRetSqlFld = qRetSqlFld & ",[bChk04]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk04", oRdr("bChk04"))
        qRetSqlFld = qRetSqlFld & ",[bChk05]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk05", oRdr("bChk05"))
        qRetSqlFld = qRetSqlFld & ",[bChk06]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk06", oRdr("bChk06"))
        qRetSqlFld = qRetSqlFld & ",[bChk07]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk07", oRdr("bChk07"))
        qRetSqlFld = qRetSqlFld & ",[bChk08]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk08", oRdr("bChk08"))
        qRetSqlFld = qRetSqlFld & ",[bChk09]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk09", oRdr("bChk09"))
        qRetSqlFld = qRetSqlFld & ",[bChk10]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk10", oRdr("bChk10"))
        qRetSqlFld = qRetSqlFld & ",[bChk11]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk11", oRdr("bChk11"))
        qRetSqlFld = qRetSqlFld & ",[bChk12]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bChk12", oRdr("bChk12"))
        qRetSqlFld = qRetSqlFld & ",[qClpChk]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpChk", oRdr("qClpChk"))
        qRetSqlFld = qRetSqlFld & ",[qChkX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qChkX", oRdr("qChkX"))

        qRetSqlFld = qRetSqlFld & ",[qClpObo1]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpObo1", oRdr("qClpObo1"))
        qRetSqlFld = qRetSqlFld & ",[qClpObo2]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpObo2", oRdr("qClpObo2"))
        qRetSqlFld = qRetSqlFld & ",[qOboX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qOboX", oRdr("qOboX"))

        ' Row and check counts such as nXpdRowS, nAahRowS and nAahChkS are copied as stored and
        ' are not recomputed from the copied data.
        qRetSqlFld = qRetSqlFld & ",[nXpdRowS]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nXpdRowS", oRdr("nXpdRowS"))
        qRetSqlFld = qRetSqlFld & ",[qClpXpdStr]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpXpdStr", oRdr("qClpXpdStr"))
        qRetSqlFld = qRetSqlFld & ",[qClpXpdDte]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpXpdDte", oRdr("qClpXpdDte"))
        qRetSqlFld = qRetSqlFld & ",[qClpXpdNum]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpXpdNum", oRdr("qClpXpdNum"))
        qRetSqlFld = qRetSqlFld & ",[qClpXpdChk]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpXpdChk", oRdr("qClpXpdChk"))
        qRetSqlFld = qRetSqlFld & ",[qXpdX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qXpdX", oRdr("qXpdX"))

        qRetSqlFld = qRetSqlFld & ",[qAabX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qAabX", oRdr("qAabX"))

        qRetSqlFld = qRetSqlFld & ",[nAahRowS]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nAahRowS", oRdr("nAahRowS"))
        qRetSqlFld = qRetSqlFld & ",[nAahChkS]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nAahChkS", oRdr("nAahChkS"))
        qRetSqlFld = qRetSqlFld & ",[nAahDteLast]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nAahDteLast", oRdr("nAahDteLast"))
        qRetSqlFld = qRetSqlFld & ",[qAahDteLast]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qAahDteLast", oRdr("qAahDteLast"))
        qRetSqlFld = qRetSqlFld & ",[dAahSum]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@dAahSum", oRdr("dAahSum"))

        qRetSqlFld = qRetSqlFld & ",[qClpAahChk]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahChk", oRdr("qClpAahChk"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahDte]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahDte", oRdr("qClpAahDte"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr1]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahStr1", oRdr("qClpAahStr1"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr2]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahStr2", oRdr("qClpAahStr2"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr3]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahStr3", oRdr("qClpAahStr3"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahStr4]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahStr4", oRdr("qClpAahStr4"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahNum]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahNum", oRdr("qClpAahNum"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahSum]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahSum", oRdr("qClpAahSum"))
        qRetSqlFld = qRetSqlFld & ",[qClpAahX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qClpAahX", oRdr("qClpAahX"))
        qRetSqlFld = qRetSqlFld & ",[qAahX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qAahX", oRdr("qAahX"))

        qRetSqlFld = qRetSqlFld & ",[bExtX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@bExtX", oRdr("bExtX"))
        qRetSqlFld = qRetSqlFld & ",[nExtX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@nExtX", oRdr("nExtX"))
        qRetSqlFld = qRetSqlFld & ",[jExtX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@jExtX", oRdr("jExtX"))
        qRetSqlFld = qRetSqlFld & ",[qExt]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qExt", oRdr("qExt"))
        qRetSqlFld = qRetSqlFld & ",[qExtX]" : qRetSqlVal = qRetSqlVal & ",?" : oPrm.AddWithValue("@qExtX", oRdr("qExtX"))

        ' The three update columns are not taken from the reader: nUpdDte comes from
        ' FormUtil.n_Dte applied to qUpd, nUpdTme from FormUtil.n_Tme called with "now", and
        ' qUpdDte is qUpd itself, so the copy carries the caller's update stamp rather than the
        ' source row's.
        qRetSqlFld = qRetSqlFld & ",[nUpdDte]" : qRetSqlVal = qRetSqlVal & "," & FormUtil.n_Dte(qUpd)
        qRetSqlFld = qRetSqlFld & ",[nUpdTme]" : qRetSqlVal = qRetSqlVal & "," & FormUtil.n_Tme("now").ToString
        ' qUpd is placed between single quotes as is, so it must hold no single quote; qIdz at the
        ' head of the list has the same requirement.
        qRetSqlFld = qRetSqlFld & ",[qUpdDte]" : qRetSqlVal = qRetSqlVal & ",'" & qUpd & "'"
        '================================================================================================================
    End Sub
    ''' <summary>
    ''' Returns True only when the open, the count and the close all succeed, with the error code
    ''' and text coming back through the ByRef arguments. nRetRowS is set only after the count query
    ''' runs, so a failed open leaves it untouched while a failed close returns False with the count
    ''' already set.
    ''' </summary>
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
        qFilNme = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrp, 0)
        '================================================================================================================
        Dim oDbCon As New OleDbConnection
        Try
            ' COUNT([qIdz]) skips rows whose qIdz is null, so the result is the number of rows
            ' that have an ID.
            qRowSCnt = "SELECT COUNT([qIdz]) FROM TblAax"
            Dim oDbCmd As New OleDbCommand
            ' The file is opened with a fixed password literal; a failed open jumps straight to
            ' zExit with bOk still False.
            If AccessDatabase.bMdb_Open(oDbCon, qFilNme, "<database-password>", nRetErr, qRetErr) Then
                With oDbCmd
                    .Connection = oDbCon
                    .CommandText = qRowSCnt
                    .CommandType = CommandType.Text
                    ' ExecuteScalar returns the single count, which is turned into text and then
                    ' converted by FormUtil.n_Cchg; Dispose releases the command while the
                    ' connection stays open for the close that follows.
                    nRetRowS = FormUtil.n_Cchg(.ExecuteScalar.ToString)
                    .Dispose()
                End With
                ' The empty Then branch means only a failed close changes the flow, jumping past
                ' bOk = True.
                If AccessDatabase.bMdb_Close(oDbCon, nRetErr, qRetErr) Then
                Else
                    GoTo zExit
                End If
            Else
                GoTo zExit
            End If
            '============================================================================================================
        Catch ex As Exception
            ' Inside a Catch block the VB Err object holds the caught exception, so its Number and
            ' Description become the returned error code and text.
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
            GoTo zExit
        End Try
        bOk = True
        '================================================================================================================
zExit:
        '================================================================================================================
        oDbCon.Close()
        ' Close runs on every path, including after bMdb_Close succeeded; calling Close on an
        ' already closed OleDbConnection does not throw.
        Return bOk
        '================================================================================================================
    End Function
    ''' <summary>
    ''' For each group from 1 to GroupLimit, stores the count of rows with an ID in that group's
    ''' TblAax table in FormUtil.o0GrpA(group).nFilS, then calls FormUtil.b_GrpSve for the group -2
    ''' file and keeps its result in FormUtil.b0Dmy. The first group whose file fails to open stops
    ''' the work: later groups keep their old counts and the group -2 step is skipped. Both error
    ''' arguments are Optional, so a caller that omits them still gets True or False but no error
    ''' details.
    ''' </summary>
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
        Dim oDbCon As New OleDbConnection
        Try
            '
            qRowSCnt = "SELECT COUNT([qIdz]) FROM TblAax"
            ' One connection and one command object serve every group; the connection is closed at
            ' the end of each pass so the next open can start on the same object.
            Dim oDbCmd As New OleDbCommand
            ' When GroupLimit is below 1 the loop body never runs, so no counts change and only
            ' the group -2 step runs.
            For nGrp = 1 To ActionHelpers.o1Max.GroupLimit
                '============================================================================================================
                qFilNme = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrp, 0)
                '============================================================================================================
                If AccessDatabase.bMdb_Open(oDbCon, qFilNme, "<database-password>", nRetErr, qRetErr) Then
                    '============================================================================================================
                    With oDbCmd : .Connection = oDbCon
                        '====================================================================================================
                        .CommandText = qRowSCnt : .CommandType = CommandType.Text
                        ' Each count goes straight into its group's slot of the shared
                        ' FormUtil.o0GrpA array, so groups already processed keep their new counts
                        ' even when a later group fails.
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
            Dim qSveFilNme As String = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", -2, 0)
            ' The group -2 file name is built the same way as for the numbered groups; the Boolean
            ' from b_GrpSve is stored but not checked, so a False from it still lets this function
            ' return True.
            FormUtil.b0Dmy = FormUtil.b_GrpSve(qSveFilNme, 0, 0, 0, "")
            '================================================================================================================
        Catch ex As Exception
            ' An exception from any group, or from the group -2 step, lands here and the function
            ' returns False.
            With Err() : nRetErr = .Number : qRetErr = .Description : End With
            GoTo zExit
        End Try
        bOk = True
        '================================================================================================================
zExit:
        '================================================================================================================
        oDbCon.Close()
        ' zExit is reached on success and on failure alike, so the shared connection is closed
        ' before every return.
        Return bOk
        '================================================================================================================
    End Function
    ''' <summary>
    ''' Pastes qClp below the grid's existing rows, then passes the row count from before the paste
    ''' to ImportRows. If ImportRows fails, the grid is cut back to that count, dropping every
    ''' pasted row; if the paste itself fails, it has either added nothing or already cut its own
    ''' rows back. Returns True only when both steps succeed.
    ''' </summary>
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
            ' nRetRowS here is the row count from before the paste, as set by
            ' TryPasteClipboardRows, not the number of rows pasted.
            If ImportRows(nRetRowS, nRetErr, qRetErr) Then
                bOk = True
            Else
                ' Setting RowCount back to the old count removes the rows the paste appended, e.g.
                ' 40 existing rows plus 5 pasted give 45, and this returns the sheet to 40.
                AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount = nRetRowS
            End If
        End If
        '================================================================================================================
        Return bOk
        '================================================================================================================
    End Function
    ''' <summary>
    ''' Splits qClp into rows with FormUtil.a_ClpAryRow and each row into cells with
    ''' FormUtil.a_ClpAryCol, appends the rows after the sheet's current last row, and writes
    ''' clipboard columns 1 to 72 into the zero-based sheet columns 1 to 72, leaving column 0 alone.
    ''' Each new row also gets an update date and an ID counting up from the group's base index. On
    ''' return nRetRowS holds the row count from before the paste, which callers use to undo it.
    ''' </summary>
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
        ' The split helpers return their counts separately, and the loops below read the arrays
        ' from index 1 up to those counts.
        Dim nClpRowS As Integer = 0, nClpColS As Integer = 0
        Dim nClpRow As Integer = 0, nClpCol As Integer = 0
        ' ReadBaseIndex sets jIdzBas for the current group, and it is the base for the new IDs; as
        ' a Decimal, the sum with the row number is also Decimal before it becomes text.
        Dim jIdzBas As Decimal = 0D
        '================================================================================================================
        Dim aClpCol(0) As String 'OUR QCLP COTA TO BE TRANSFORMED INTO CELL ENTRIES (EACH NODE)...
        Dim aClpRow(0) As String 'OUR QCLP ROWS COTA (EVERY NODE IS A ROW)...
        '================================================================================================================
        If ReadBaseIndex(FormUtil.o0App.nGrpNow, jIdzBas, nRetErr, qRetErr) Then
            '============================================================================================================
            FormUtil.a_ClpAryRow(qClp, nClpRowS, aClpRow)
            ' Clipboard text that ends in a line break gives an empty last row, which is dropped
            ' so no blank record is appended; e.g. a split giving three rows whose third is empty
            ' leaves two.
            If aClpRow(nClpRowS) = "" Then 'LAST ROW EMPTY...
                nClpRowS = nClpRowS - 1
            End If
            '============================================================================================================
            'EXPAND NEW RECORD ROWS...
            '============================================================================================================
            With AppForms.o1FrmAas1.XssAas1 : .SuspendLayout() : End With
            'Find LastRow...before adding more rows...
            With AppForms.o1FrmAas1.XssAas1.ActiveSheet : nRetRowS = .RowCount : .RowCount += nClpRowS
                ' Growth is capped at nAasRowS, and nClpRowS is cut to the space that was left, so
                ' extra clipboard rows are ignored: with 95 existing rows, 10 pasted and a limit
                ' of 100, RowCount becomes 100 and only the first 5 rows are written.
                If .RowCount > ActionHelpers.o1Max.nAasRowS Then
                    .RowCount = ActionHelpers.o1Max.nAasRowS : nClpRowS = ActionHelpers.o1Max.nAasRowS - nRetRowS
                End If
                ' When the sheet already holds exactly nAasRowS rows, nClpRowS becomes 0 and this
                ' loop does not run, yet the function still returns True.
                For nClpRow = 1 To nClpRowS
                    '========================================================================================================
                    FormUtil.a_ClpAryCol(aClpRow(nClpRow), nClpColS, aClpCol)
                    For nClpCol = 1 To nClpColS
                        Select Case nClpCol
                            ' Only the first 72 clipboard columns are placed; further cells in a
                            ' row are ignored without error.
                            Case 1 To 72
                                ' Row index nRetRowS + nClpRow - 1 puts clipboard row 1 at
                                ' zero-based index nRetRowS, directly after the old last row;
                                ' column index 1 + nClpCol - 1 equals nClpCol, so clipboard column
                                ' 3 lands in sheet column index 3.
                                Try : .SetValue(nRetRowS + nClpRow - 1, 1 + nClpCol - 1, aClpCol(nClpCol))
                                Catch ex As Exception
                                    With Err() : nRetErr = .Number : qRetErr = .Description : End With
                                    ' A failed cell write cuts RowCount back to the old count,
                                    ' which removes every row added by this call, including rows
                                    ' already filled. It then resumes the layout suspended above
                                    ' and returns False.
                                    .RowCount = nRetRowS : AppForms.o1FrmAas1.XssAas1.ResumeLayout() : GoTo zExit
                                End Try
                        End Select
                    Next
                    ' z1ColAasUpd and z1ColAasIdz are reduced by 1 for the zero-based SetValue,
                    ' the same shift applied to nClpCol above; these writes come after the
                    ' clipboard cells, so if either column lies within the pasted 72, the value
                    ' written here replaces the pasted one.
                    .SetValue(nRetRowS + nClpRow - 1, z1ColAasUpd - 1, FormUtil.q_Dte(-1, False, 11))
                    ' IDs follow the base: with jIdzBas 500, pasted rows 1, 2 and 3 get the text
                    ' 501, 502 and 503.
                    .SetValue(nRetRowS + nClpRow - 1, z1ColAasIdz - 1, (jIdzBas + nClpRow).ToString)
                    '=========================================================================================================
                Next
            End With
            ' Pairs with the SuspendLayout above on the success path; the failed cell write
            ' resumes the layout itself, and the ReadBaseIndex failure path never suspended it.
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
