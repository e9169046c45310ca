Imports System.Data.OleDb

Module AccessDatabase


    Public Function bMdb_Close(ByRef cn As OleDbConnection, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bMdb_Idz(ByRef cn As OleDbConnection, qTbl As String, qFld As String, ByRef qRetIdz As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bMdb_Open(ByRef cn As OleDbConnection, qPthFil As String, qPwd As String, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function bMdb_ZipAdr(nKnd As Integer, b2 As Boolean, b3 As Boolean, qPthFil As String, qZip As String, qAdr As String, ByRef nRetCnt As Integer, ByRef qRetA As String(), ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
