''' <summary>
''' 項目移動（mvh1）：文字・日付・金額・チェックの各項目の並びを入れ替え、確認のうえ
''' 全グループの顧客データ（ProcessData "mvh"）・項目設定（"mvi"）・文字項目の選択候補（"mvm"）を
''' 一時フォルダーで入れ替えてデータフォルダーへ戻す
''' nRowA(移動先 1-72) = 移動元（種類内の番号　文字 1-36、日付 37-48、金額 49-60、チェック 61-72 の位置に 1-12）
''' </summary>
Public Class ItemMoveDialog
    Inherits Form

    Friend WithEvents CboKnd1 As New ComboBox
    Friend WithEvents LstItm1 As New ListBox
    Friend WithEvents BtnUpp1 As New Button
    Friend WithEvents BtnDwn1 As New Button
    Friend WithEvents BtnExe1 As New Button
    Friend WithEvents BtnHlp1 As New Button
    Friend WithEvents BtnClo1 As New Button

    ''' <summary>
    ''' Slot 0 is unused. Load sets it to the identity mapping, so nRowA(k) starts at k's own number
    ''' within its kind.
    ''' </summary>
    Public nRowA(72) As Integer
    ''' <summary>
    ''' Names stay at their original slots and are never reordered. The list shows them by looking
    ''' up each source through nRowA.
    ''' </summary>
    Private qNmeA(72) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.CboKnd1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CboKnd1.Items.AddRange(New Object() {"文字項目", "日付項目", "金額項目", "チェック項目"})
        Me.CboKnd1.SetBounds(16, 16, 200, 24)
        Me.LstItm1.SetBounds(16, 48, 300, 420)
        Me.BtnUpp1.Text = "上へ(&U)"
        Me.BtnUpp1.SetBounds(328, 48, 90, 30)
        Me.BtnDwn1.Text = "下へ(&D)"
        Me.BtnDwn1.SetBounds(328, 84, 90, 30)
        Me.BtnExe1.Text = "移動実行(&E)"
        Me.BtnExe1.SetBounds(16, 480, 120, 30)
        Me.BtnHlp1.Text = "ヘルプ"
        Me.BtnHlp1.SetBounds(222, 480, 90, 30)
        Me.BtnClo1.Text = "閉じる"
        Me.BtnClo1.SetBounds(328, 480, 90, 30)
        Me.BtnClo1.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {Me.CboKnd1, Me.LstItm1, Me.BtnUpp1, Me.BtnDwn1, Me.BtnExe1, Me.BtnHlp1, Me.BtnClo1})
        Me.CancelButton = Me.BtnClo1
        Me.ClientSize = New Size(434, 526)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "ItemMoveDialog"
    End Sub

    Private Sub ItemMoveDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim nKnd As Integer
        Dim nNbr As Integer
        Dim qNme(0) As String

        Me.Text = z1AppNme & "－「項目移動」"
        Me.BackColor = BackgroundColor
        For nKnd = 1 To 4
            ActionHelpers.LoadHeaderArrays(nKnd, 2, FormUtil.b0DmyA, qNme, FormUtil.b0DmyA, FormUtil.n0DmyA, FormUtil.b0DmyA)
            For nNbr = 1 To If(nKnd = 1, 36, 12)
                ' Start with no moves, so position equals source for every item.
                nRowA(nPos(nKnd, nNbr)) = nNbr
                qNmeA(nPos(nKnd, nNbr)) = qNme(nNbr)
            Next
        Next
        CboKnd1.SelectedIndex = 0

    End Sub

    ' 種類（1 文字 2 日付 3 金額 4 チェック）と番号から nRowA の位置
    Private Shared Function nPos(nKnd As Integer, nNbr As Integer) As Integer
        ' Kind 1 maps to nNbr itself. Kinds 2 to 4 add 36, 48 and 60, so amount item 5 is 12 + 36
        ' + 5 = 53.
        Return If(nKnd = 1, 0, 12 + nKnd * 12) + nNbr
    End Function

    Private Sub aLst_Dsp(nSel As Integer)
        Dim nKnd As Integer = CboKnd1.SelectedIndex + 1
        Dim nNbr As Integer
        LstItm1.Items.Clear()
        For nNbr = 1 To If(nKnd = 1, 36, 12)
            LstItm1.Items.Add(nNbr.ToString("00") & "：" & qNmeA(nPos(nKnd, nRowA(nPos(nKnd, nNbr)))) &
                              If(nRowA(nPos(nKnd, nNbr)) <> nNbr, "　（元 " & nRowA(nPos(nKnd, nNbr)).ToString("00") & "）", ""))
        Next
        LstItm1.SelectedIndex = nSel
    End Sub

    Private Sub CboKnd1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboKnd1.SelectedIndexChanged
        aLst_Dsp(0)
    End Sub

    ' 選んだ項目を一つ上（nStp -1）・下（+1）の項目と入れ替える
    Public Sub aItm_Mve(nStp As Integer)
        Dim nKnd As Integer = CboKnd1.SelectedIndex + 1
        Dim nNbr As Integer = LstItm1.SelectedIndex + 1
        Dim nWrk As Integer
        ' Exits when nothing is selected (nNbr 0) or when the move would leave the list. Up on the
        ' first item gives 1 - 1 = 0.
        If nNbr < 1 OrElse nNbr + nStp < 1 OrElse nNbr + nStp > LstItm1.Items.Count Then Exit Sub
        nWrk = nRowA(nPos(nKnd, nNbr))
        nRowA(nPos(nKnd, nNbr)) = nRowA(nPos(nKnd, nNbr + nStp))
        nRowA(nPos(nKnd, nNbr + nStp)) = nWrk
        ' The selection follows the moved item to its new line.
        aLst_Dsp(nNbr + nStp - 1)
    End Sub

    Private Sub BtnUpp1_Click(sender As Object, e As EventArgs) Handles BtnUpp1.Click
        aItm_Mve(-1)
    End Sub

    Private Sub BtnDwn1_Click(sender As Object, e As EventArgs) Handles BtnDwn1.Click
        aItm_Mve(1)
    End Sub

    Private Sub BtnHlp1_Click(sender As Object, e As EventArgs) Handles BtnHlp1.Click
        ActionHelpers.ShowHelp(Me, "mvh1")
    End Sub

    Private Sub BtnExe1_Click(sender As Object, e As EventArgs) Handles BtnExe1.Click
        If bMve_Exe() Then Close()
    End Sub

    '---------------------------------------------------------------------------
    '　機能：確認のうえ項目移動を実行する（一時フォルダーで入れ替えてデータフォルダーへ戻す）
    '　戻値：True = 移動した（動かした項目が無いとき・取消は False で何も変えない）
    '---------------------------------------------------------------------------
    Public Function bMve_Exe() As Boolean

        Dim nNbr As Integer
        Dim nErr As Integer = 0
        Dim qErr As String = ""
        Dim bOk As Boolean = False

        bMve_Exe = False
        For nNbr = 1 To 72
            ' Compares each slot with the identity value. Above 36 this is (n - 37) Mod 12 + 1, so
            ' slot 50 expects 2. Any difference means an item moved.
            If nRowA(nNbr) <> If(nNbr > 36, (nNbr - 37) Mod 12 + 1, nNbr) Then bOk = True
        Next
        If Not bOk Then
            q0Msg = "移動した項目がありません。" & vbCrLf & vbCrLf & "［上へ］［下へ］で項目の並びを変えてから実行してください。"
            q0Ttl = "■ 項目移動 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
            Exit Function
        End If

        q0Msg = "全グループの顧客データ・項目設定・選択候補の項目を、指定の並びに入れ替えます。" & vbCrLf & vbCrLf &
                "事前に［バックアップ］を実行しておくことをお勧めします。" & vbCrLf & vbCrLf & vbCrLf &
                "項目移動してよろしいですか？"
        q0Ttl = "■ 項目移動 ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then Exit Function

        ActionHelpers.aZzc_Msg(True, "　項目移動中です。しばらくお待ちください・・・")
        ' The temp folder is recreated before the steps and again after them, whether or not they
        ' succeed, so no leftovers remain.
        a_FolDelMak(o0App.qFolTmp)
        ' AndAlso stops at the first step that returns False. ProcessData runs "mvh", then "mvi",
        ' then "mvm" on the same nRowA, and bZzc_FolTmp2 runs only if all of them succeed.
        bOk = ActionHelpers.bZzc_FolTmp1(Me, nErr, qErr) _
              AndAlso AaxRecordLoader.ProcessData("mvh", 0, nRowA, 0, "") _
              AndAlso AaxRecordLoader.ProcessData("mvi", 0, nRowA, 0, "") _
              AndAlso AaxRecordLoader.ProcessData("mvm", 0, nRowA, 0, "") _
              AndAlso ActionHelpers.bZzc_FolTmp2(Me, nErr, qErr)
        a_FolDelMak(o0App.qFolTmp)
        Me.Cursor = Cursors.Default
        ActionHelpers.aZzc_Msg(False)
        ' On failure the function returns False after cleanup, and nothing is reloaded.
        If Not bOk Then Exit Function

        ' 入れ替えた設定を読み直し、各画面に反映（一覧の読み直しを含む）
        b0Dmy = AaxRecordLoader.LoadFile("hed")
        ActionHelpers.FormatHeaders(0)
        If AppConfig.FlowState <> "abt" Then ActionHelpers.aZzc_LnkSet()

        q0Msg = "項目移動を完了しました。"
        q0Ttl = "■ 項目移動 ■"
        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
        bMve_Exe = True

    End Function

End Class
