Partial Module FormUtil

    Public Function b_Upx2(qUrl As String, qFil As String, qVer As String, ByRef qRetMsg As String, ByRef oUpx As UpxStr, bMsg As Boolean) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_WebHttpGet(nPn As Integer, qUrl As String, ByRef qRetAns As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function n_ZipAdrUpd(qUrl As String, qFil As String, qFol As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Integer
        Throw New NotImplementedException()
    End Function

End Module
