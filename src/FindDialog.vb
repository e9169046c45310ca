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
        Me.Controls.Add(Me.CboFnd1)
        a_DiaSet(Me, 352, 96, Me.BtnOk1, "検索(&F)", Me.BtnCan1, "キャンセル", True)
    End Sub

    Private Sub FindDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = z1AppNme & "－「検索」"
        Me.BackColor = BackgroundColor
        With Find
            ' Reset on load so that Cancel reports no entry; only BtnOk1_Click sets it True.
            .IsEntered = False
            ' Empty history slots are skipped, so the list holds only saved strings.
            For Each qFnd As String In {.FindText1, .FindText2, .FindText3, .FindText4, .FindText5, .FindText6, .FindText7, .FindText8}
                If qFnd <> "" Then CboFnd1.Items.Add(qFnd)
            Next
            CboFnd1.Text = .FindText1
        End With
    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click

        Dim qFndA As New List(Of String)

        ' With an empty box nothing is stored and the dialog stays open.
        If CboFnd1.Text = "" Then Exit Sub
        ' 入力文字列を先頭に、履歴を 8件まで
        qFndA.Add(CboFnd1.Text)
        For Each qFnd As String In CboFnd1.Items
            ' Duplicates are dropped keeping the typed text first, e.g. history A, B, C with B
            ' typed gives B, A, C.
            If Not qFndA.Contains(qFnd) Then qFndA.Add(qFnd)
        Next
        ' Padding to 8 keeps indexes 0–7 valid; a ninth distinct string is dropped.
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
