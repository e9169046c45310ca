Module CloudSync

    Public o0SkoT As SkoStr
    Public o0SksA As SksStr()

    Public Sub aSky_SetApp(b1 As Boolean, qHedFil As String, n3 As Integer, n4 As Integer, qAppNme As String, qAppVer As String, qDbPwd As String, qMachine As String, qMacAdr As String, mCntS As Long, qAdrFrom As String, qNmeFrom As String, qSmtp As String, qPort As String, qUsr As String, qPwd As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aSky_SetBas(qBasUrl As String, qEvrAcoUrl As String, qEvrLog As String, qSkyAcoUrl As String, qSkyLog As String, qLogin As String, qPwd As String, qRotUrl As String, qEvrAco As String, qSkyAco As String, qHedFil As String, qTplFol As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aSky_SetEch(nKnd As Integer, qEvrDatUrl As String, qEvrBakUrl As String, qSkyDatUrl As String, qLogin As String, qPwd As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aSky_Skb()
        Throw New NotImplementedException()
    End Sub

    Public Sub aSky_Sko(ByRef qNbx As String, ByRef qPwd As String, ByRef qMal As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aSky_Skp()
        Throw New NotImplementedException()
    End Sub

    Public Sub aSky_Spd(qKnd As String)
        Throw New NotImplementedException()
    End Sub

    Public Function bSky_AcsUpl2(qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_DwlFilBas(qReq As String, qFil As String, qGrp As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_DwlFilEch(nSvrNbr As Integer, qDir As String, qFol As String, qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_DwlGrp(qFar As String, qFol As String, ByRef qRetFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_GetSku1(qUrl As String, q2 As String, q3 As String, ByRef qRetNbx As String, ByRef n5 As Integer, ByRef q6 As String, ByRef n7 As Integer, ByRef q8 As String, b9 As Boolean, ByRef qRetMal As String, ByRef qRetPwd As String, ByRef n12 As Integer, ByRef q13 As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_MalSnd(qMsg As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_MesDtx(qUrl As String, qFil As String, ByRef qRetDtx As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_UplFilEch(nSvrNbr As Integer, qDir As String, qFol As String, qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_UplGrp(qFar As String, qFol As String, ByRef qRetFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_UseCls(qNbx As String, qGrp As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_UseDwl(qFil As String, nKnd As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_UseSttEnd(nKnd As Integer, qNbx As String, nGrp As Integer, ByRef nRetGrp As Integer, ByRef qRetUse As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bSky_UseUpl(qFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function nSky_UseCnf(qNbx As String, ByRef nGrp As Integer, ByRef qRetUse As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Integer
        Throw New NotImplementedException()
    End Function

    Public Structure SksStr
        Dim qFtpEvrDat As String
        Dim qFtpSkyDat As String
    End Structure

    Public Structure SkoStr
        Dim bEnt As Boolean
        Dim qMal As String
        Dim qNbx As String
        Dim qPwd As String
    End Structure

End Module
