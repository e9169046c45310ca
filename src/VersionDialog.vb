''' <summary>
''' バージョン情報（ver1）
''' </summary>
Public Class VersionDialog
    Inherits Form

    Friend WithEvents LblVer1 As New Label
    Friend WithEvents BtnOk1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LblVer1.Location = New Point(16, 16)
        Me.LblVer1.AutoSize = True
        Me.BtnOk1.Text = "ＯＫ"
        Me.BtnOk1.Location = New Point(236, 110)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnOk1.DialogResult = DialogResult.OK
        Me.Controls.Add(Me.LblVer1)
        Me.Controls.Add(Me.BtnOk1)
        Me.AcceptButton = Me.BtnOk1
        Me.CancelButton = Me.BtnOk1
        Me.ClientSize = New Size(352, 154)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "VersionDialog"
    End Sub

    Private Sub VersionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = z1AppNme & "－「バージョン情報」"
        Me.BackColor = BackgroundColor
        LblVer1.Text = z1AppNme & vbCrLf & vbCrLf & "バージョン　" & z1AppVer & vbCrLf & vbCrLf & z1AppCpy
    End Sub

End Class
