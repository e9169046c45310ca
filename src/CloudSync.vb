Module CloudSync

    Public o0SkoT As SkoStr
    Public o0SksA As SksStr()

    '設定（aSky_SetBas／aSky_SetApp／aSky_SetEch で受け取ったまま保持）
    Private oBasT As BasStr
    Private oSapT As SapStr

    '***************************************************************
    '　処理　：基本設定（ＦＴＰ基本パス・アカウント・ログ・テンプレート）
    '***************************************************************
    Public Sub aSky_SetBas(qBasUrl As String, qEvrAcoUrl As String, qEvrLog As String, qSkyAcoUrl As String, qSkyLog As String, qLogin As String, qPwd As String, qRotUrl As String, qEvrAco As String, qSkyAco As String, qHedFil As String, qTplFol As String)
        With oBasT
            .qBasUrl = qBasUrl
            .qFtpEvrAco = qEvrAcoUrl
            .qFtpEvrLog = qEvrLog
            .qFtpSkyAco = qSkyAcoUrl
            .qFtpSkyLog = qSkyLog
            .qLogin = qLogin
            .qPwd = qPwd
            .qRotUrl = qRotUrl
            .qEvrAco = qEvrAco
            .qSkyAco = qSkyAco
            .qHedFil = qHedFil
            .qTplFol = qTplFol
        End With
    End Sub

    '***************************************************************
    '　処理　：アプリ設定（製品・ＰＣ・メール送信）
    '***************************************************************
    Public Sub aSky_SetApp(b1 As Boolean, qHedFil As String, n3 As Integer, n4 As Integer, qAppNme As String, qAppVer As String, qDbPwd As String, qMachine As String, qMacAdr As String, mCntS As Long, qAdrFrom As String, qNmeFrom As String, qSmtp As String, qPort As String, qUsr As String, qPwd As String)
        With oSapT
            .b1 = b1
            .qHedFil = qHedFil
            .n3 = n3
            .n4 = n4
            .qAppNme = qAppNme
            .qAppVer = qAppVer
            .qDbPwd = qDbPwd
            .qMachine = qMachine
            .qMacAdr = qMacAdr
            .mCntS = mCntS
            .qAdrFrom = qAdrFrom
            .qNmeFrom = qNmeFrom
            .qSmtp = qSmtp
            .qPort = qPort
            .qUsr = qUsr
            .qPwd = qPwd
        End With
        '製品名・自PC名（排他クリア通知メールの本文で使用）
        FormUtil.o0App.qApp = qAppNme
        FormUtil.o0App.qMyPc = qMachine
    End Sub

    '***************************************************************
    '　処理　：各サーバー設定（o0SksA の全要素へ）
    '***************************************************************
    Public Sub aSky_SetEch(nKnd As Integer, qEvrDatUrl As String, qEvrBakUrl As String, qSkyDatUrl As String, qLogin As String, qPwd As String)
        Dim n As Integer
        For n = 0 To UBound(o0SksA)
            With o0SksA(n)
                .nKnd = nKnd
                .qFtpEvrDat = qEvrDatUrl
                .qFtpEvrBak = qEvrBakUrl
                .qFtpSkyDat = qSkyDatUrl
                .qLogin = qLogin
                .qPwd = qPwd
            End With
        Next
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
        Dim nKnd As Integer
        Dim qFtpEvrBak As String
        Dim qFtpEvrDat As String
        Dim qFtpSkyDat As String
        Dim qLogin As String
        Dim qPwd As String
    End Structure

    Private Structure BasStr
        Dim qBasUrl As String
        Dim qEvrAco As String
        Dim qFtpEvrAco As String
        Dim qFtpEvrLog As String
        Dim qFtpSkyAco As String
        Dim qFtpSkyLog As String
        Dim qHedFil As String
        Dim qLogin As String
        Dim qPwd As String
        Dim qRotUrl As String
        Dim qSkyAco As String
        Dim qTplFol As String
    End Structure

    Private Structure SapStr
        Dim b1 As Boolean
        Dim mCntS As Long
        Dim n3 As Integer
        Dim n4 As Integer
        Dim qAdrFrom As String
        Dim qAppNme As String
        Dim qAppVer As String
        Dim qDbPwd As String
        Dim qHedFil As String
        Dim qMacAdr As String
        Dim qMachine As String
        Dim qNmeFrom As String
        Dim qPort As String
        Dim qPwd As String
        Dim qSmtp As String
        Dim qUsr As String
    End Structure

    Public Structure SkoStr
        Dim bEnt As Boolean
        Dim qMal As String
        Dim qNbx As String
        Dim qPwd As String
    End Structure

End Module
