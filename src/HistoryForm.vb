Public Class HistoryForm
    Inherits Form

    Friend WithEvents XssAah1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents XssTop1 As New FarPoint.Win.Spread.FpSpread

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
