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
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.Location = New Point(336, 246)
        Me.BtnClo1.Size = New Size(100, 30)
        Me.BtnClo1.DialogResult = DialogResult.OK
        Me.Controls.Add(Me.TxtMes1)
        Me.Controls.Add(Me.BtnClo1)
        Me.AcceptButton = Me.BtnClo1
        Me.CancelButton = Me.BtnClo1
        Me.ClientSize = New Size(452, 290)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "SharedMessageDialog"
    End Sub

    Private Sub SharedMessageDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = z1AppNme & "－「共有伝言」"
        Me.BackColor = BackgroundColor
        TxtMes1.Text = o0App.qMesDtx
    End Sub

End Class
