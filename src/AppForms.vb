''' <summary>
''' Opens the application's screens and dialogs modally by a short kind code and keeps the other
''' open forms blocked while each one is shown. aZzb_Aaa picks the form: the main window is kept in
''' o1FrmAaa1 and never disposed, and every other kind is created by oZzb_Frm and disposed once it
''' closes. aZzb_Dia shows the form and installs a ZzbFlt message filter. The filter re-enables the
''' forms that ShowDialog disabled but drops their mouse and key input, so screens can still read
''' each other's Enabled state. Screens report results through shared structures, not return values.
''' </summary>
Module AppForms

    ''' <summary>
    ''' Assigned only for kind "aaa1" and still referring to the closed main window after it
    ''' returns, so its contents stay readable.
    ''' </summary>
    Public o1FrmAaa1 As MainWindowForm
    Public o1FrmAab1 As InspectionSheetForm
    Public o1FrmAah1 As HistoryForm
    Public o1FrmAas1 As CustomerListForm

    '---------------------------------------------------------------------------
    '　機能：画面・ダイアログをモーダル表示（閉じるまで戻らない）
    '　　　　結果は各画面が FlowState・CurrentSelection 等の共有構造体に返す
    '---------------------------------------------------------------------------
    Public Sub aZzb_Aaa(qKnd As String)

        Select Case qKnd
            Case "aaa1"
                ' 閉じた後も一覧（o1FrmAas1）を読むため Dispose しない
                o1FrmAaa1 = New MainWindowForm
                aZzb_Dia(o1FrmAaa1)
            Case Else
                ' Using disposes the dialog once ShowDialog returns, even after an exception. An
                ' unknown code throws from oZzb_Frm before anything is shown.
                Using oFrm As Form = oZzb_Frm(qKnd)
                    aZzb_Dia(oFrm)
                End Using
        End Select

    End Sub

    '---------------------------------------------------------------------------
    '　機能：モーダル表示
    '　　　　Mono の ShowDialog は 他のフォームを使用不可にし、その上のコントロールの Enabled も False を
    '　　　　返す（Windows では True のまま）。表示中に画面のボタンの Enabled を読む処理（条件検索実行後の
    '　　　　LoadAasSheet の BtnFlt1 等）のため、表示後に 他のフォームを使用可に戻し、その入力（マウス・
    '　　　　キー）だけを止めて モーダルを保つ
    '---------------------------------------------------------------------------
    Private Sub aZzb_Dia(oFrm As Form)

        ' Each dialog gets its own filter, so nested dialogs each track only the forms they
        ' blocked.
        Dim oFlt As New ZzbFlt

        ' Shown fires after ShowDialog has disabled the other forms. Any other open form found
        ' disabled at that moment is recorded, re-enabled and then blocked by the filter.
        AddHandler oFrm.Shown, Sub()
                                   For Each oOth As Form In Application.OpenForms
                                       If oOth IsNot oFrm AndAlso Not oOth.Enabled Then oFlt.oFrmA.Add(oOth)
                                   Next
                                   For Each oOth As Form In oFlt.oFrmA
                                       oOth.Enabled = True
                                   Next
                                   Application.AddMessageFilter(oFlt)
                               End Sub
        Try
            oFrm.ShowDialog()
        Finally
            ' Finally removes the filter even when ShowDialog throws, so input to the other forms
            ' is never left blocked.
            Application.RemoveMessageFilter(oFlt)
        End Try

    End Sub

    ' 他のフォーム（oFrmA）宛のマウス・キー入力を捨てる
    Private Class ZzbFlt
        Implements IMessageFilter

        Public oFrmA As New List(Of Form)

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                ' Non-client mouse (&HA0–&HAD), keyboard (&H100–&H109) and client mouse
                ' (&H200–&H20E) messages are checked. Returning True discards the message.
                Case &HA0 To &HAD, &H100 To &H109, &H200 To &H20E       'WM_NC*BUTTON*・WM_KEY*・WM_MOUSE*
                    Dim oCtl As Control = Control.FromHandle(m.HWnd)
                    ' FindForm maps any child control to its form, so clicks on a blocked form's
                    ' buttons are dropped too. Windows that are not controls pass through.
                    Return oCtl IsNot Nothing AndAlso oFrmA.Contains(oCtl.FindForm())
            End Select
            Return False
        End Function

    End Class

    ''' <summary>
    ''' Returns a new instance that the caller owns and must dispose.
    ''' </summary>
    Private Function oZzb_Frm(qKnd As String) As Form

        Select Case qKnd
            Case "fst0" : Return New StartDialog              '起動
            Case "fst1" : Return New MainMenuForm             '初期メニュー
            Case "sch1" : Return New ConditionSearchForm      '条件検索
            Case "sch2" : Return New ConditionDialog          '条件検索の条件指定
            Case "selg" : Return New GroupSelectDialog        'グループ選択
            Case "grp1" : Return New GroupSettingsDialog      'グループ管理
            Case "ver1" : Return New VersionDialog            'バージョン情報
            Case "mes1" : Return New SharedMessageDialog      '共有伝言
            Case "flx1" : Return New RowSelectDialog          '行選択（コピー・削除・移動）
            Case "fnd1" : Return New FindDialog               '検索
            Case "sel1" : Return New ItemSelectDialog         '補助選択
            Case "lnk1" : Return New LinkSelectDialog         '項目紐付け
            Case "mlx1" : Return New MailDialog               '独自メーラー
            Case "mas1" : Return New MasterDialog             'マスター
            Case "dio1" : Return New TransferDialog           'インポート・エクスポート
            Case "hed1" : Return New HeaderSettingsDialog     '項目設定
            Case "mvh1" : Return New ItemMoveDialog           '項目移動
            Case "prv1" : Return New PrintPreviewForm         '印刷プレビュー（印刷書式）
            Case Else
                Throw New ArgumentException("aZzb_Aaa: " & qKnd)
        End Select

    End Function

End Module
