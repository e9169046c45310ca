Public Class MainWindowForm
    Inherits Form

    Friend WithEvents XssHed1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents LblGrp1 As New Label
    Friend WithEvents LblIdz1 As New Label
    Friend WithEvents LblNav1 As New Label
    Friend WithEvents PnlLft1 As New Panel
    Friend WithEvents PnlMid1 As New Panel
    Friend WithEvents StaLbl1 As New ToolStripStatusLabel
    Friend WithEvents BcdBcd1 As New C1.Win.BarCode.C1BarCode

    Public Sub aAaa_Aaa(qKnd As String)
        Throw New NotImplementedException()
    End Sub

End Class
