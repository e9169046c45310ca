Public Class CustomerListForm
    Inherits Form

    Friend WithEvents XssAas1 As New FarPoint.Win.Spread.FpSpread
    Friend WithEvents BtnFlt1 As New Button
    Friend WithEvents LblFlt1 As New Label
    Friend WithEvents LblIpf1 As New Label
    Friend WithEvents TxtBcd1 As New TextBox
    Friend WithEvents TxtIpf1 As New TextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    '（一発検索：Enter）
    Private Sub TxtIpf1_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtIpf1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            BtnIpf1_Click(sender, e)
        End If
    End Sub

    '（一発検索）
    Private Sub BtnIpf1_Click(sender As Object, e As EventArgs) Handles BtnIpf1.Click
        ActionHelpers.QuickFind()
        ActionHelpers.aZzc_NavDsp()
    End Sub

    '（一発検索項目の選択）
    Private Sub LblIpf1_Click(sender As Object, e As EventArgs) Handles LblIpf1.Click, BtnIpf2.Click
        ActionHelpers.ChooseQuickSearchColumns(True)
    End Sub

    '（バーコード照合：読取機は Enter で終わる）
    Private Sub TxtBcd1_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBcd1.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ActionHelpers.FindBarcodeRow()
            ActionHelpers.aZzc_NavDsp()
        End If
    End Sub

    '（条件検索）
    Private Sub BtnSch1_Click(sender As Object, e As EventArgs) Handles BtnSch1.Click
        AppForms.o1FrmAaa1.aAaa_Cmd("sch")
    End Sub

    '（絞り込み解除）
    Private Sub BtnFlt1_Click(sender As Object, e As EventArgs) Handles BtnFlt1.Click
        AppForms.o1FrmAaa1.aAaa_Cmd("flt")
    End Sub

End Class
