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
        Me.Controls.Add(Me.LblVer1)
        a_DiaSet(Me, 352, 154, Nothing, "", Me.BtnOk1, "ＯＫ", True)
    End Sub

    ''' <summary>
    ''' Filled at load rather than in the constructor; the label was set to AutoSize there, so it
    ''' grows to fit this multi-line text.
    ''' </summary>
    Private Sub VersionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = z1AppNme & "－「バージョン情報」"
        Me.BackColor = BackgroundColor
        LblVer1.Text = z1AppNme & vbCrLf & vbCrLf & "バージョン　" & z1AppVer & vbCrLf & vbCrLf & z1AppCpy
    End Sub

End Class
