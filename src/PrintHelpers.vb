Module PrintHelpers

    Public o1PrnT As PrnStr

    Public Structure PrnStr
        Dim bExe As Boolean
        Dim nCpyS As Integer
        Dim nEnd As Integer
        Dim nKndFlw As Integer
        Dim nPos As Integer
        Dim nStt As Integer
    End Structure

End Module
