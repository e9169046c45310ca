''' <summary>
''' 補助選択（sel1）：CurrentSelection.Kind により一覧を作り、Selection（番号）と SelectionText を返す
''' "hedS" 条件検索の項目（1～86）、"ipf" 一発検索の項目（1～SelectionCount）、"zip" 他 ClipText の行
''' </summary>
Public Class ItemSelectDialog
    Inherits Form

    Friend WithEvents LstSel1 As New ListBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Private nSelA As New List(Of Integer)       '行ごとの番号
    Private qSelA As New List(Of String)        '行ごとの文字列

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LstSel1.Location = New Point(16, 16)
        Me.LstSel1.Size = New Size(360, 320)
        Me.BtnOk1.Text = "選択(&O)"
        Me.BtnOk1.Location = New Point(170, 346)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(276, 346)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.LstSel1)
        Me.Controls.Add(Me.BtnOk1)
        Me.Controls.Add(Me.BtnCan1)
        Me.AcceptButton = Me.BtnOk1
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(392, 390)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "ItemSelectDialog"
    End Sub

    Private Sub ItemSelectDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nNbr As Integer
        Dim qNme As String = ""
        Dim qRowA() As String

        With CurrentSelection
            Me.Text = z1AppNme & "－「" & .Display & "」"
            Me.BackColor = BackgroundColor
            .IsEntered = False

            Select Case .Kind
                Case "hedS", "ipf"
                    ' 項目番号（GetHeadingLabel の 1～86）で選ぶ。一発検索は 1～SelectionCount（60）
                    For nNbr = 1 To If(.Kind = "hedS", 86, .SelectionCount)
                        qNme = ""
                        q0Dmy = GetHeadingLabel(nNbr, qNme, b0Dmy, n0Dmy, b0Dmy)
                        nSelA.Add(nNbr)
                        qSelA.Add(qNme)
                        LstSel1.Items.Add(nNbr.ToString("00") & "：" & qNme)
                    Next
                Case Else
                    ' ClipText の行（改行区切り）を 1 から順に
                    qRowA = (If(.ClipText, "")).Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
                    For nNbr = 1 To qRowA.Length
                        If .SelectionCount > 0 AndAlso nNbr > .SelectionCount Then Exit For
                        nSelA.Add(nNbr)
                        qSelA.Add(qRowA(nNbr - 1))
                        LstSel1.Items.Add(qRowA(nNbr - 1))
                    Next
            End Select

            nNbr = nSelA.IndexOf(.Selection)
            If nNbr < 0 AndAlso LstSel1.Items.Count > 0 Then nNbr = 0
            LstSel1.SelectedIndex = nNbr
        End With

    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click, LstSel1.DoubleClick

        If LstSel1.SelectedIndex < 0 Then Exit Sub
        With CurrentSelection
            .Selection = nSelA(LstSel1.SelectedIndex)
            .SelectionText = qSelA(LstSel1.SelectedIndex)
            .IsEntered = True
        End With
        Close()

    End Sub

End Class
