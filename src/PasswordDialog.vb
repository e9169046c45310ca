Public Class PasswordDialog
    Inherits Form

    Public Function q_Pwd(qMsg As String, qTtl As String, qDef As String, ByRef bRetChk As Boolean) As String
        Throw New NotImplementedException()
    End Function

End Class
