Imports FarPoint.Win.Spread

Module SpreadReader

    Public o0XssClrA As Color()
    Public Const z0DteNon As String = ""

    Public Sub aXss_CelLok(oXss As FpSpread, nCol As Integer, nRow As Integer, bLok As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_CelMve(oXss As FpSpread, nCol As Integer, nRow As Integer, b4 As Boolean, b5 As Boolean, b6 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_CelNow(oXss As FpSpread, ByRef nRetCol As Integer, ByRef nRetRow As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_ClrXss(oXss As FpSpread, oClrA As Color(), nHedColS As Integer, nHedRowS As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_Cls(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, b6 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_ColWidFil(oXss As FpSpread, nCol1 As Integer, nCol2 As Integer, qWid As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_FmtNum(oXss As FpSpread, nKnd As Integer, nCol As Integer, b4 As Boolean, b5 As Boolean, b6 As Boolean, b7 As Boolean, nDec As Integer, bCma As Boolean, dMin As Double, dMax As Double, b12 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_FmtTxt(oXss As FpSpread, nKnd As Integer, nCol As Integer, bIme As Boolean, nLen As Integer, bLok As Boolean, qFmt As String, bMul As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_Ini(oXss As FpSpread, nKnd As Integer, b3 As Boolean, b4 As Boolean, b5 As Boolean, b6 As Boolean, b7 As Boolean, b8 As Boolean, b9 As Boolean, b10 As Boolean, b11 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_RowAlternation(oXss As FpSpread, oClr1 As Color, oClr2 As Color)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_RowEdt(oXss As FpSpread, qKnd As String, nRow As Integer, nRowS As Integer, b5 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SelFoc(oXss As FpSpread, nCol As Integer, nRow As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SetBtn(oXss As FpSpread, nCol As Integer, nRow As Integer, qTxt As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SetClp(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, qClp As String, b1 As Boolean, b2 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SetClpFst(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, qClp As String, b1 As Boolean, b2 As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SetHedCol(oXss As FpSpread, nCol As Integer, qTxt As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SetImgFil(oXss As FpSpread, nCol As Integer, nRow As Integer, qPthFil As String, nKnd As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub aXss_SetTxt(oXss As FpSpread, nCol As Integer, nRow As Integer, qTxt As String)
        Throw New NotImplementedException()
    End Sub

    Public Function bXss_GetChk(oXss As FpSpread, nCol As Integer, nRow As Integer) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function dXss_GetNum(oXss As FpSpread, nCol As Integer, nRow As Integer) As Double
        Throw New NotImplementedException()
    End Function

    Public Function nXss_GetNum(oXss As FpSpread, nCol As Integer, nRow As Integer) As Integer
        Throw New NotImplementedException()
    End Function

    Public Function qXss_GetClp(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, bHed As Boolean) As String
        Throw New NotImplementedException()
    End Function

    Public Function qXss_GetDte(oXss As FpSpread, nCol As Integer, nRow As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function qXss_GetHedNme(oXss As FpSpread, nKnd As Integer, nCol As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function qXss_GetTxt(oXss As FpSpread, nCol As Integer, nRow As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Function qXss_Idz(oXss As FpSpread, nCol As Integer, nRow As Integer) As String
        Throw New NotImplementedException()
    End Function

    Public Enum zz4_FpSpdTrn_CLM
        qIdz
        qStr01
        qStr02
        qStr03
        qStr04
        qStr05
        qStr06
        qStr07
        qStr08
        qStr09
        qStr10
        qStr11
        qStr12
        qStr13
        qStr14
        qStr15
        qStr16
        qStr17
        qStr18
        qStr19
        qStr20
        qStr21
        qStr22
        qStr23
        qStr24
        qStr25
        qStr26
        qStr27
        qStr28
        qStr29
        qStr30
        qStr31
        qStr32
        qStr33
        qStr34
        qStr35
        qStr36
        qDte01
        qDte02
        qDte03
        qDte04
        qDte05
        qDte06
        qDte07
        qDte08
        qDte09
        qDte10
        qDte11
        qDte12
        dNum01
        dNum02
        dNum03
        dNum04
        dNum05
        dNum06
        dNum07
        dNum08
        dNum09
        dNum10
        dNum11
        dNum12
        bChk01
        bChk02
        bChk03
        bChk04
        bChk05
        bChk06
        bChk07
        bChk08
        bChk09
        bChk10
        bChk11
        bChk12
    End Enum

End Module
