Public Class CustomerListForm
    Inherits Form

    Friend WithEvents XssAas1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents BtnFlt1 As New Button
    Friend WithEvents LblFlt1 As New Label
    Friend WithEvents LblIpf1 As New Label
    Friend WithEvents TxtBcd1 As New TextBox
    Friend WithEvents TxtIpf1 As New TextBox

End Class
