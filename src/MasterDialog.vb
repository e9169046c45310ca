''' <summary>
''' マスター（mas1）：MasterData.Price 3 は編集・保存、それ以外は選択（MasterData.Selection・Enter）
''' MasterData.Clipboard は 1行 1データ（改行付き）、nRowS はその件数
''' </summary>
Public Class MasterDialog
    Inherits Form

    Friend WithEvents LstMas1 As New ListBox
    Friend WithEvents TxtMas1 As New TextBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LstMas1.Location = New Point(16, 16)
        Me.LstMas1.Size = New Size(400, 300)
        Me.TxtMas1.Location = New Point(16, 16)
        Me.TxtMas1.Size = New Size(400, 300)
        Me.TxtMas1.Multiline = True
        Me.TxtMas1.ScrollBars = ScrollBars.Vertical
        Me.BtnOk1.Location = New Point(210, 326)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(316, 326)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.LstMas1)
        Me.Controls.Add(Me.TxtMas1)
        Me.Controls.Add(Me.BtnOk1)
        Me.Controls.Add(Me.BtnCan1)
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(432, 370)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "MasterDialog"
    End Sub

    Private Sub MasterDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.BackColor = BackgroundColor
        With AaxRecordLoader.MasterData
            .Enter = False
            If .Price = 3 Then
                Me.Text = z1AppNme & "－「マスター編集（" & .KindText & "）」"
                BtnOk1.Text = "保存(&S)"
                LstMas1.Visible = False
                TxtMas1.Text = .Clipboard
                TxtMas1.ImeMode = If(.Immediate, ImeMode.On, ImeMode.Off)
            Else
                Me.Text = z1AppNme & "－「マスター呼出（" & .KindText & "）」"
                BtnOk1.Text = "選択(&O)"
                TxtMas1.Visible = False
                For Each qMas As String In (If(.Clipboard, "")).Replace(vbCrLf, vbLf).Split(ChrW(10))
                    If qMas.TrimEnd <> "" Then LstMas1.Items.Add(qMas)
                Next
                If LstMas1.Items.Count > 0 Then LstMas1.SelectedIndex = 0
                Me.AcceptButton = BtnOk1
            End If
        End With

    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click, LstMas1.DoubleClick

        Dim oClp As New System.Text.StringBuilder
        Dim nRowS As Integer = 0

        With AaxRecordLoader.MasterData
            If .Price = 3 Then
                ' 空行を除き 1行 1データに整えて保存
                For Each qMas As String In TxtMas1.Text.Replace(vbCrLf, vbLf).Split(ChrW(10))
                    If qMas.TrimEnd <> "" Then
                        If nRowS >= o1Max.MasterLimit Then Exit For
                        oClp.Append(qMas.TrimEnd & vbCrLf)
                        nRowS += 1
                    End If
                Next
                .Clipboard = oClp.ToString
                .nRowS = nRowS
                If Not AaxRecordLoader.SaveFile("mas", Nothing, Nothing, Nothing) Then Exit Sub
            Else
                If LstMas1.SelectedIndex < 0 Then Exit Sub
                .Selection = CStr(LstMas1.SelectedItem)
            End If
            .Enter = True
        End With
        Close()

    End Sub

End Class
