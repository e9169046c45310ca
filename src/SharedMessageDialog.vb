''' <summary>
''' 共有伝言（mes1）：o0App.qMesDtx を表示
''' </summary>
Public Class SharedMessageDialog
    Inherits Form

    Friend WithEvents TxtMes1 As New TextBox
    Friend WithEvents BtnClo1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.TxtMes1.Location = New Point(16, 16)
        Me.TxtMes1.Size = New Size(420, 220)
        Me.TxtMes1.Multiline = True
        Me.TxtMes1.ReadOnly = True
        Me.TxtMes1.ScrollBars = ScrollBars.Vertical
        Me.Controls.Add(Me.TxtMes1)
        a_DiaSet(Me, 452, 290, Nothing, "", Me.BtnClo1, "閉じる", True)
    End Sub

    Private Sub SharedMessageDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = z1AppNme & "－「共有伝言」"
        Me.BackColor = BackgroundColor
        ' Copies o0App.qMesDtx into the read-only box. The dialog only displays the text and never
        ' writes it back.
        TxtMes1.Text = o0App.qMesDtx
    End Sub

End Class
