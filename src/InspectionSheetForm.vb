Public Class InspectionSheetForm
    Inherits Form

    Friend WithEvents XssAab1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents XssAab2 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents TxtObo1 As New TextBox
    Friend WithEvents TxtObo2 As New TextBox
    Friend WithEvents XpdRowS As New TextBox
    Friend WithEvents XpdClpS As New TextBox
    Friend WithEvents XpdClpD As New TextBox
    Friend WithEvents XpdClpN As New TextBox
    Friend WithEvents XpdClpC As New TextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    '（備考の編集）
    Private Sub TxtObo_TextChanged(sender As Object, e As EventArgs) Handles TxtObo1.TextChanged, TxtObo2.TextChanged
        If FormUtil.b0Evt Then AppConfig.IsChanged = True
    End Sub

End Class
