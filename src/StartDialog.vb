''' <summary>
''' 起動時の最初の画面（fst0）：初期メニューへ／そのまま『顧客番』稼働／終了 を選ぶ
''' FlowState に "fst"（初期メニュー）・""（稼働）・"end"（終了）を返す
''' </summary>
Public Class StartDialog
    Inherits Form

    Friend WithEvents LblApp1 As New Label
    Friend WithEvents BtnFst1 As New Button
    Friend WithEvents BtnStt1 As New Button
    Friend WithEvents BtnEnd1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LblApp1.Location = New Point(16, 16)
        Me.LblApp1.AutoSize = True
        Me.BtnFst1.Text = "初期メニュー(&M)"
        Me.BtnFst1.Location = New Point(16, 84)
        Me.BtnFst1.Size = New Size(150, 36)
        Me.BtnStt1.Text = "『顧客番』稼働(&S)"
        Me.BtnStt1.Location = New Point(172, 84)
        Me.BtnStt1.Size = New Size(150, 36)
        Me.BtnEnd1.Text = "終了(&X)"
        Me.BtnEnd1.Location = New Point(328, 84)
        Me.BtnEnd1.Size = New Size(110, 36)
        Me.Controls.Add(Me.LblApp1)
        Me.Controls.Add(Me.BtnFst1)
        Me.Controls.Add(Me.BtnStt1)
        Me.Controls.Add(Me.BtnEnd1)
        Me.ClientSize = New Size(454, 136)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "StartDialog"
    End Sub

    ''' <summary>
    ''' Load runs on every show, so FlowState is reset to "end" each time. A choice from an earlier
    ''' show therefore never survives a close by ×.
    ''' </summary>
    Private Sub StartDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FlowState = "end"                   '×で閉じた場合は終了
        Me.Text = z1AppNme & "－「起動」"
        Me.BackColor = BackgroundColor
        ' The first argument to qZzc_AppNme is a flag that is True when o0App.nKndPay is 1.
        LblApp1.Text = qZzc_AppNme(o0App.nKndPay = 1, o0App.qEdi, o0App.nIstS) & "　Ver " & z1AppVer & vbCrLf & vbCrLf & "処理を選択してください。"
    End Sub

    Private Sub BtnFst1_Click(sender As Object, e As EventArgs) Handles BtnFst1.Click
        ' FlowState is set before Close, so the choice is already in place when the form closes.
        FlowState = "fst" : Close()
    End Sub

    Private Sub BtnStt1_Click(sender As Object, e As EventArgs) Handles BtnStt1.Click
        ' An empty FlowState stands for continuing straight into normal operation.
        FlowState = "" : Close()
    End Sub

    Private Sub BtnEnd1_Click(sender As Object, e As EventArgs) Handles BtnEnd1.Click
        ' Gives the same result as closing with ×, because Load already set "end".
        FlowState = "end" : Close()
    End Sub

End Class
