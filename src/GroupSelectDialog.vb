''' <summary>
''' グループ選択（selg）：CurrentSelection.Selection（グループ番号）と SelectionText（グループ名）を返す
''' </summary>
Public Class GroupSelectDialog
    Inherits Form

    Friend WithEvents LstGrp1 As New ListBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LstGrp1.Location = New Point(16, 16)
        Me.LstGrp1.Size = New Size(320, 260)
        Me.BtnOk1.Text = "選択(&O)"
        Me.BtnOk1.Location = New Point(130, 286)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(236, 286)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.LstGrp1)
        Me.Controls.Add(Me.BtnOk1)
        Me.Controls.Add(Me.BtnCan1)
        Me.AcceptButton = Me.BtnOk1
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(352, 330)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "GroupSelectDialog"
    End Sub

    Private Sub GroupSelectDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nGrp As Integer

        Me.Text = z1AppNme & "－「グループ選択」"
        Me.BackColor = BackgroundColor
        CurrentSelection.IsEntered = False
        For nGrp = 1 To o1Max.GroupLimit
            LstGrp1.Items.Add(nGrp.ToString("000") & "：" & o0GrpA(nGrp).qGrp)
        Next
        Select Case CurrentSelection.Selection
            Case 1 To LstGrp1.Items.Count
                LstGrp1.SelectedIndex = CurrentSelection.Selection - 1
            Case Else
                If LstGrp1.Items.Count > 0 Then LstGrp1.SelectedIndex = 0
        End Select

    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click, LstGrp1.DoubleClick

        If LstGrp1.SelectedIndex < 0 Then Exit Sub
        With CurrentSelection
            .Selection = LstGrp1.SelectedIndex + 1
            .SelectionText = o0GrpA(.Selection).qGrp
            .IsEntered = True
        End With
        Close()

    End Sub

End Class
