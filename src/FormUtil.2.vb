Partial Module FormUtil

    Public Sub a_DelTmp(qFol As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub a_FolDelMak(qFol As String)
        Throw New NotImplementedException()
    End Sub

    Public Function bXc1_ZipFilExp(nKnd As Integer, qZipA As String(), qFol As String, qPwd As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bXc1_ZipFilPak(nKnd As Integer, qZipA As String(), qFol As String, qPwd As String, qFil As String, qCmt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_DiaFilOpn(nKnd As Integer, qFol As String, qFlt As String, ByRef qRetFil As String, bMul As Boolean, qTtl As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_Dir1(qPth As String, ByRef bRetExs As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_Dir2(qPtn As String, ByRef nRetCnt As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_Dir3(qPtn As String, ByRef nRetFilS As Integer, ByRef qRetFilA As String(), ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilCpy(bOvr As Boolean, qSrc As String, qDst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilCpyWil(bOvr As Boolean, qFol As String, qPtn As String, qDstFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilDel(qPthFil As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilDioI(qPthFil As String, ByRef qRetTxt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilDioO(qPthFil As String, qTxt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilDiv(qPthFil As String, ByRef qRetFol As String, ByRef qRetFil As String, ByRef qRetNme As String, ByRef qRetExt As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FilMve(qSrc As String, qDst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FolDel(qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_FolMak(qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_GrpLod(qPthFil As String, bMsg As Boolean, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_GrpSve(qPthFil As String, nGrp As Integer, ByRef nRetFilS As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_ImgChgSiz(nKnd As Integer, qSrc As String, qDst As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function q_AddYen(qPth As String) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_AppPth(bYen As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_FilNmePtn(nPtn As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function q_FolRef(qMsg As String, qPth As String, bNew As Boolean) As String
        Throw New NotImplementedException()
    End Function

End Module
