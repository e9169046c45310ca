Partial Module FormUtil

    Public b0CldBak As Boolean
    Public b0Dmy As Boolean
    Public b0DmyA As Boolean()
    Public b0Evt As Boolean
    Public b0Passive As Boolean
    Public n0Dmy As Integer
    Public n0DmyA As Integer()
    Public o0App As AppStr
    Public o0GrpA As GrpStr()
    Public o0Upx2 As UpxStr
    Public q0Dmy As String
    Public q0DmyA As String()
    Public q0Msg As String
    Public q0Ttl As String

    Public Sub a_ClpAryCol(qClp As String, ByRef nRetColS As Integer, ByRef qRetA As String())
        Throw New NotImplementedException()
    End Sub

    Public Sub a_ClpAryRow(qClp As String, ByRef nRetRowS As Integer, ByRef qRetA As String())
        Throw New NotImplementedException()
    End Sub

    Public Sub a_FrmCtr(oFrm As Form, bPar As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub a_FrmHid(oFrm As Form, bHid As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub a_Sleep(nSec As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub a_Srt(nKnd As Integer, ByRef qAry As String())
        Throw New NotImplementedException()
    End Sub

    Public Sub a_TolTip(oCtl As Control, qTip As String, nDly As Integer, nPop As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Function bSrt_PrtChgWMI() As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSrt_PrtSetWMI(qPrt As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSrt_WinVer(jVerL As Decimal, jVerH As Decimal, nBldL As Integer, nBldH As Integer, qAppNme As String, qOsx As String, bMsg As Boolean, qUrl As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_AppOne(qKnd As String, qAppId As String, qAppNme As String, bMsg As Boolean) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_Cchg(oVal As Object) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_Dev() As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_HddSsd(qAppNme As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_Reg(nKnd As Integer, qApp As String, qSec As String, qKey As String, ByRef qVal As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_RegDel(qApp As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function d_Cchg(oVal As Object) As Double
        Throw New NotImplementedException()
    End Function

    Public Function j_Cchg(oVal As Object) As Decimal
        Throw New NotImplementedException()
    End Function

    Public Function m_Cchg(oVal As Object) As Long
        Throw New NotImplementedException()
    End Function

    Public Function n_Cchg(oVal As Object) As Integer
        Throw New NotImplementedException()
    End Function

    Public Function n_Dte(qDte As String) As Integer
        Throw New NotImplementedException()
    End Function

    Public Function n_Instr(qStr As String, qFnd As String, bFzy As Boolean, nStt As Integer) As Integer
        Throw New NotImplementedException()
    End Function

    Public Function n_Tme(qTme As String) As Integer
        Throw New NotImplementedException()
    End Function

    Public Function q_Dte(nDte As Integer, bWek As Boolean, nKnd As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_MacAdr() As String
        Throw New NotImplementedException()
    End Function

    Public Function q_PwdDec(nKnd As Integer, qStr As String, ByRef bRet As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_PwdEnc(nKnd As Integer, qStr As String, ByRef bRet As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_RplApoDQ(qStr As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_SqlWld(qStr As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_StrLft(qStr As String, nLen As Integer, nKnd As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_StrMid(qStr As String, nStt As Integer, nLen As Integer, nKnd As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_StrRit(qStr As String, nLen As Integer, nKnd As Integer) As String
        '右から nLen 文字
        If qStr Is Nothing OrElse nLen <= 0 Then Return ""
        If qStr.Length <= nLen Then Return qStr
        Return qStr.Substring(qStr.Length - nLen)
    End Function

    Public Function q_Trim(nKnd As Integer, qStr As String) As String
        Throw New NotImplementedException()
    End Function

    Public Structure AppStr
        Dim bLclStt As Boolean
        Dim bOfflin As Boolean
        Dim mCntS As Long
        Dim nCtg As Integer
        Dim nGrpNow As Integer
        Dim nIstS As Integer
        Dim nKndEdi As Integer
        Dim nKndPay As Integer
        Dim nLmt As Integer
        Dim nMdiHei As Integer
        Dim nMdiLft As Integer
        Dim nMdiTop As Integer
        Dim nMdiWid As Integer
        Dim nMdiWin As Integer
        Dim nSvrNbr As Integer
        Dim nSvrS As Integer
        Dim qApp As String
        Dim qAppNme As String
        Dim qCldBak As String
        Dim qCldBaq As String
        Dim qCldBax As String
        Dim qClpSkv As String
        Dim qCst As String
        Dim qEdi As String
        Dim qFilPay As String
        Dim qFolDatE As String
        Dim qFolDatF As String
        Dim qFolDatS As String
        Dim qFolTmp As String
        Dim qFolTpl As String
        Dim qLicInf As String
        Dim qMesDtx As String
        Dim qMyPc As String
        Dim qNbx As String
        Dim qPay As String
        Dim qPwd As String
        Dim qPwdMry As String
        Dim qUsrMal As String
        Dim qUsrNme As String
        Dim qUsrReg As String
    End Structure

    Public Structure GrpStr
        Dim nCla As Integer
        Dim nFilS As Integer
        Dim qCla As String
        Dim qExt As String
        Dim qGrp As String
    End Structure

    Public Structure UpxStr
        Dim qExe As String
        Dim qFol As String
        Dim qNme As String
    End Structure

End Module
