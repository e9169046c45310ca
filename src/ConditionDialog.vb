''' <summary>
''' 条件検索の条件指定（sch2）：SearchData.nTmpHed の項目の種類に合う条件を選び、
''' nTmpNbr（条件番号）、qTmpCon1・qTmpCon2（値）、qTmpConDsp（表示文字列）、bTmpEnt を返す
''' 文字 101 含む/102 含まない/103 空白/104 空白以外、日付 201 範囲内/202 範囲外/203 0/204 0以外/211～222 月、
''' 数値 301 範囲内/302 範囲外/303 0/304 0以外、チェック 401 レ/402 なし（ConditionSearchForm.aSch_SetDat）
''' </summary>
Public Class ConditionDialog
    Inherits Form

    Friend WithEvents LblHed1 As New Label
    Friend WithEvents RadCon1 As New RadioButton
    Friend WithEvents RadCon2 As New RadioButton
    Friend WithEvents RadCon3 As New RadioButton
    Friend WithEvents RadCon4 As New RadioButton
    Friend WithEvents RadCon5 As New RadioButton
    Friend WithEvents TxtCon1 As New TextBox
    Friend WithEvents TxtCon2 As New TextBox
    Friend WithEvents CboMon1 As New ComboBox
    Friend WithEvents BtnOk1 As New Button
    Friend WithEvents BtnCan1 As New Button

    Private nKnd As Integer = 1         '項目の種類 1:文字 2:日付 3:数値 4:チェック
    Private oRadA() As RadioButton

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim nIdx As Integer
        Me.oRadA = {Me.RadCon1, Me.RadCon2, Me.RadCon3, Me.RadCon4, Me.RadCon5}
        Me.LblHed1.Location = New Point(16, 16)
        Me.LblHed1.AutoSize = True
        For nIdx = 0 To 4
            Me.oRadA(nIdx).Location = New Point(16, 48 + nIdx * 30)
            Me.oRadA(nIdx).AutoSize = True
            Me.Controls.Add(Me.oRadA(nIdx))
        Next
        Me.TxtCon1.Location = New Point(200, 48)
        Me.TxtCon1.Size = New Size(180, 24)
        Me.TxtCon2.Location = New Point(200, 78)
        Me.TxtCon2.Size = New Size(180, 24)
        Me.CboMon1.Location = New Point(200, 168)
        Me.CboMon1.Size = New Size(100, 24)
        Me.CboMon1.DropDownStyle = ComboBoxStyle.DropDownList
        For nIdx = 1 To 12
            Me.CboMon1.Items.Add(nIdx.ToString & "月")
        Next
        Me.BtnOk1.Text = "指定(&O)"
        Me.BtnOk1.Location = New Point(174, 206)
        Me.BtnOk1.Size = New Size(100, 30)
        Me.BtnCan1.Text = "キャンセル"
        Me.BtnCan1.Location = New Point(280, 206)
        Me.BtnCan1.Size = New Size(100, 30)
        Me.BtnCan1.DialogResult = DialogResult.Cancel
        Me.Controls.Add(Me.LblHed1)
        Me.Controls.Add(Me.TxtCon1)
        Me.Controls.Add(Me.TxtCon2)
        Me.Controls.Add(Me.CboMon1)
        Me.Controls.Add(Me.BtnOk1)
        Me.Controls.Add(Me.BtnCan1)
        Me.AcceptButton = Me.BtnOk1
        Me.CancelButton = Me.BtnCan1
        Me.ClientSize = New Size(396, 250)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "ConditionDialog"
    End Sub

    Private Sub ConditionDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim qNme As String = ""
        Dim qRadA() As String
        Dim nIdx As Integer

        Me.Text = z1AppNme & "－「条件指定」"
        Me.BackColor = BackgroundColor

        With SearchData
            .bTmpEnt = False
            q0Dmy = GetHeadingLabel(.nTmpHed, qNme, b0Dmy, n0Dmy, b0Dmy)
            LblHed1.Text = "項目：" & qNme

            Select Case .nTmpHed
                Case 37 To 48, 75, 77
                    nKnd = 2
                    qRadA = {"範囲内にある", "範囲内にない", "0（日付なし）", "0以外（日付あり）", "月で指定"}
                Case 49 To 60, 73, 74, 76
                    nKnd = 3
                    qRadA = {"範囲内にある", "範囲内にない", "0", "0以外"}
                Case 61 To 72
                    nKnd = 4
                    qRadA = {"レ（チェックあり）", "なし（チェックなし）"}
                Case Else
                    nKnd = 1
                    qRadA = {"を含む", "を含まない", "空白", "空白以外"}
            End Select
            For nIdx = 0 To 4
                oRadA(nIdx).Visible = nIdx < qRadA.Length
                If nIdx < qRadA.Length Then oRadA(nIdx).Text = qRadA(nIdx)
            Next
            TxtCon1.Visible = nKnd <= 3
            TxtCon2.Visible = nKnd = 2 Or nKnd = 3
            CboMon1.Visible = nKnd = 2

            ' 前回の条件を戻す（条件番号の下2桁が選択肢、日付の 211～222 は月）
            Select Case .nTmpNbr Mod 100
                Case 1 To qRadA.Length
                    oRadA((.nTmpNbr Mod 100) - 1).Checked = True
                Case 11 To 22
                    RadCon5.Checked = True
                    CboMon1.SelectedIndex = .nTmpNbr - 211
                Case Else
                    RadCon1.Checked = True
            End Select
            TxtCon1.Text = .qTmpCon1
            TxtCon2.Text = .qTmpCon2
            If CboMon1.SelectedIndex < 0 Then CboMon1.SelectedIndex = 0
        End With

    End Sub

    Private Sub BtnOk1_Click(sender As Object, e As EventArgs) Handles BtnOk1.Click

        Dim nSel As Integer = Array.FindIndex(oRadA, Function(o) o.Checked) + 1
        Dim qCon1 As String = TxtCon1.Text.Trim
        Dim qCon2 As String = TxtCon2.Text.Trim
        Dim qDsp As String = ""

        Select Case nKnd
            Case 1
                Select Case nSel
                    Case 1, 2
                        If qCon1 = "" Then GoTo ErrCon
                        qDsp = "「" & qCon1 & "」" & oRadA(nSel - 1).Text
                    Case Else
                        qCon1 = ""
                End Select
                qCon2 = ""
            Case 2, 3
                Select Case nSel
                    Case 1, 2
                        If nKnd = 2 Then
                            If Not (IsDate(qCon1) And IsDate(qCon2)) Then GoTo ErrCon
                            qCon1 = CDate(qCon1).ToString("yyyy/MM/dd")
                            qCon2 = CDate(qCon2).ToString("yyyy/MM/dd")
                        Else
                            If Not (IsNumeric(qCon1) And IsNumeric(qCon2)) Then GoTo ErrCon
                        End If
                        qDsp = qCon1 & " ～ " & qCon2 & " の" & oRadA(nSel - 1).Text
                    Case 5
                        qCon1 = "" : qCon2 = ""
                        qDsp = CStr(CboMon1.SelectedItem)
                        nSel = 10 + CboMon1.SelectedIndex + 1
                    Case Else
                        qCon1 = "" : qCon2 = ""
                End Select
            Case Else
                qCon1 = "" : qCon2 = ""
        End Select
        If qDsp = "" Then qDsp = oRadA(Math.Min(nSel, 5) - 1).Text

        With SearchData
            .nTmpNbr = nKnd * 100 + nSel
            .qTmpCon1 = qCon1
            .qTmpCon2 = qCon2
            .qTmpConDsp = qDsp
            .bTmpEnt = True
        End With
        Close()
        Exit Sub

ErrCon:
        q0Msg = "条件の値を正しく入力してください。"
        q0Ttl = "■ 条件指定 ■"
        n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 10, True)

    End Sub

End Class
