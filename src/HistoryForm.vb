''' <summary>
''' Records history edits: each cell value pushed through a DataGridView inside XssAah1 sets
''' AppConfig.IsChanged, but only while FormUtil.b0Evt is on, then recounts checks for column
''' z1ColAahChk or recomputes the running total for column z1ColAahNum.
''' </summary>
Public Class HistoryForm
    Inherits Form

    Friend WithEvents XssAah1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents XssTop1 As New FarPoint.Win.Spread.FpSpread

    Public Sub New()
        InitializeComponent()
        For Each oDgv In XssAah1.Controls.OfType(Of DataGridView)()
            AddHandler oDgv.CellValuePushed, AddressOf XssAah1_Edited
        Next
    End Sub

    '（利用者の入力：変更あり。金額は累計を、チェックは件数を計算し直す）
    Private Sub XssAah1_Edited(sender As Object, e As DataGridViewCellValueEventArgs)
        If Not FormUtil.b0Evt Then Exit Sub
        AppConfig.IsChanged = True
        Select Case e.ColumnIndex + 1
            Case z1ColAahChk : ActionHelpers.UpdateHeaderCheckCount(0)
            Case z1ColAahNum : ActionHelpers.aZzc_AahSum()
        End Select
    End Sub

End Class
