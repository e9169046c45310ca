''' <summary>
''' 一覧の行選択（flx1）：Operation.SelectionCount と SelectionArray(1..n)（一覧の行番号・昇順）を返す
''' </summary>
Public Class RowSelectDialog
    Inherits Form

    Friend WithEvents LstRow1 As New CheckedListBox
    Friend WithEvents BtnAll1 As New Button
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.LstRow1.Location = New Point(16, 16)
        Me.LstRow1.Size = New Size(520, 340)
        Me.LstRow1.CheckOnClick = True
        Me.BtnAll1.Text = "全選択(&A)"
        Me.BtnAll1.Location = New Point(16, 366)
        Me.BtnAll1.Size = New Size(100, 30)
        Me.Controls.Add(Me.LstRow1)
        Me.Controls.Add(Me.BtnAll1)
        a_DiaSet(Me, 552, 410, Me.BtnOk1, "ＯＫ", Me.BtnCan1, "キャンセル", False)
    End Sub

    ''' <summary>
    ''' IsEntered is reset on every load, so it stays False unless BtnOk1 runs; closing by Cancel or
    ''' the × leaves it False.
    ''' </summary>
    Private Sub RowSelectDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nRow As Integer
        Dim nCol As Integer
        Dim qRow As String

        Select Case Operation.Kind
            Case "cpy" : Me.Text = z1AppNme & "－「顧客ファイルコピー」"
            Case "del" : Me.Text = z1AppNme & "－「顧客ファイル削除」"
            Case Else : Me.Text = z1AppNme & "－「顧客ファイル移動」"
        End Select
        Me.BackColor = BackgroundColor
        Operation.IsEntered = False

        ' 一覧（XssAas1）の行を 行番号と文字項目1～8 で表示し、アクティブ行をチェック
        With o1FrmAas1.XssAas1.ActiveSheet
            ' List item k corresponds to sheet row k, which is 1-based here; GetValue uses nRow -
            ' 1.
            For nRow = 1 To .RowCount
                qRow = nRow.ToString("#,##0")
                For nCol = z1ColAasStr01 To z1ColAasStr08
                    ' Columns are joined with full-width spaces, and an empty cell contributes
                    ' only the separator.
                    qRow &= "　" & CStr(If(.GetValue(nRow - 1, nCol - 1), ""))
                Next
                LstRow1.Items.Add(qRow.TrimEnd("　"c), nRow - 1 = .ActiveRowIndex)
            Next
        End With

    End Sub

    Private Sub BtnAll1_Click(sender As Object, e As EventArgs) Handles BtnAll1.Click
        Dim nRow As Integer
        For nRow = 0 To LstRow1.Items.Count - 1
            LstRow1.SetItemChecked(nRow, True)
        Next
    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click

        Dim nSel As Integer = 0

        With Operation
            .SelectionCount = LstRow1.CheckedIndices.Count
            ' The array is sized to SelectionCount + 1 and filled from index 1, leaving index 0
            ' unused. For example, checking items 0 and 2 gives SelectionCount 2 and
            ' SelectionArray(1..2) = 1, 3. With nothing checked, the count is 0 but IsEntered
            ' still becomes True.
            ReDim .SelectionArray(.SelectionCount)
            ' CheckedIndices は昇順
            For Each nRow As Integer In LstRow1.CheckedIndices
                nSel += 1
                .SelectionArray(nSel) = nRow + 1
            Next
            .IsEntered = True
        End With
        Close()

    End Sub

End Class
