Public Class MessageForm
    Inherits Form

    Public Function n_MsgBox(nKnd As Integer, qMsg As String, qTtl As String, nSec As Integer, bBep As Boolean) As Integer
        Throw New NotImplementedException()
    End Function

    Public Function b_ErrRetry(ByRef nErr As Integer, qTtl As String, ByRef qErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function b_UrlExe(qUrl As String, qArg As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Sub a_MailExe(qTo As String, qCc As String, qBcc As String, qSub As String, qBdy As String, qAtt As String)
        Throw New NotImplementedException()
    End Sub

End Class
