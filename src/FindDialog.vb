''' <summary>
''' 検索文字列入力（fnd1）：Find.FindText1（FindText2～8 は履歴）
''' </summary>
Public Class FindDialog
    Inherits Form

    Friend WithEvents CboFnd1 As New ComboBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.CboFnd1.Location = New Point(16, 16)
        Me.CboFnd1.Size = New Size(320, 24)
        Me.BtnOk1.Text = "検索(&F)"
        Me.BtnOk1.Location = New Point(130, 52)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(236, 52)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.CboFnd1)
        Me.Controls.Add(Me.BtnOk1)
        Me.Controls.Add(Me.BtnCan1)
        Me.AcceptButton = Me.BtnOk1
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(352, 96)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "FindDialog"
    End Sub

    Private Sub FindDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = z1AppNme & "－「検索」"
        Me.BackColor = BackgroundColor
        With Find
            .IsEntered = False
            For Each qFnd As String In {.FindText1, .FindText2, .FindText3, .FindText4, .FindText5, .FindText6, .FindText7, .FindText8}
                If qFnd <> "" Then CboFnd1.Items.Add(qFnd)
            Next
            CboFnd1.Text = .FindText1
        End With
    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click

        Dim qFndA As New List(Of String)

        If CboFnd1.Text = "" Then Exit Sub
        ' 入力文字列を先頭に、履歴を 8件まで
        qFndA.Add(CboFnd1.Text)
        For Each qFnd As String In CboFnd1.Items
            If Not qFndA.Contains(qFnd) Then qFndA.Add(qFnd)
        Next
        Do While qFndA.Count < 8
            qFndA.Add("")
        Loop
        With Find
            .FindText1 = qFndA(0) : .FindText2 = qFndA(1) : .FindText3 = qFndA(2) : .FindText4 = qFndA(3)
            .FindText5 = qFndA(4) : .FindText6 = qFndA(5) : .FindText7 = qFndA(6) : .FindText8 = qFndA(7)
            .IsEntered = True
        End With
        Close()

    End Sub

End Class
