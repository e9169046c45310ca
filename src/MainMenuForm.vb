''' <summary>
''' Start menu form: Load sets the shared FlowState to "end", moves the form out of view and applies
''' styling, and Shown then focuses the start button, centres the form and refreshes the maintenance
''' label, which MaintenanceTimer also refreshes on every tick. Each button hands off to a private
''' routine. Most routines first ask for confirmation through MessageForm.n_MsgBox, where only a
''' return of 1 goes on, and they build every message in the shared q0Msg and q0Ttl. Backup, restore
''' and optimisation all stage files in o0App.qFolTmp and empty it before they work, and the
''' conversion, data fill, restore and licence removal routines close the form once they succeed.
''' Only the start routine sets FlowState to "" before closing, so a close from any other path
''' leaves it at "end".
''' </summary>
Public Class MainMenuForm

    Private Const z2FrmTtl As String = "初期メニュー"        'フォーム領域　表題
    ''' <summary>
    ''' Each long-running routine in this form puts this text back into StatusLabel at its exit
    ''' label, replacing the progress text it showed.
    ''' </summary>
    Private Const z2FrmMsg As String = "　処理を選択してください。"      'フォーム領域　メッセージ

    Private Sub MainMenuForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' This runs before anything else, so every close except the one in aFst_Stt leaves this
        ' value in place.
        FlowState = "end"
        ' This pairs with a_FrmCtr in the Shown handler, which places the form centrally once it
        ' has been displayed.
        a_FrmHid(Me, True)                  'フォーム・ムーブ（一旦退避）

        aFst_Prp()                          'プロパティー等設定

    End Sub

    Private Sub MainMenuForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Focus is set in Shown rather than Load because a control can take focus only once the
        ' form is visible.
        BtnStt1.Focus()                     '最初のコントロールにフォーカス

        a_FrmCtr(Me, False)                 'フォーム・センタリング

        Cursor = Cursors.Default            'カーソルを戻す
        ' The developer group follows b_Dev on each display, and BtnDev1 can hide it again for the
        ' rest of the session.
        GrpDev1.Visible = b_Dev()           '開発用エバー表示

        ' The label and the timer are both passed, and the same call runs on every
        ' MaintenanceTimer tick, so the maintenance state is checked again while the menu stays
        ' open.
        CheckMaintenance(MaintenanceLabel, MaintenanceTimer)          'メンテ中ラベル表示

    End Sub

    Private Sub MaintenanceTimer_Tick(sender As Object, e As EventArgs) Handles MaintenanceTimer.Tick
        CheckMaintenance(MaintenanceLabel, MaintenanceTimer)          'メンテ中ラベル表示
    End Sub

    Private Sub BtnBak1_Click(sender As Object, e As EventArgs) Handles BtnBak1.Click
        aFst_Bak()
    End Sub

    Private Sub ConvertButton_Click(sender As Object, e As EventArgs) Handles ConvertButton.Click
        aFst_Cnv()
    End Sub

    Private Sub BtnDat1_Click(sender As Object, e As EventArgs) Handles BtnDat1.Click
        ' The menu closes only when bZzc_FolSet returns True. aFst_Prp enables this button only
        ' for edition kind 1 with nIstS above 1.
        If bZzc_FolSet(True) Then
            Close()         '終了
        End If
    End Sub

    Private Sub BtnDatF_Click(sender As Object, e As EventArgs) Handles BtnDatF.Click
        ' aFst_Prp enables this button only when o0App.nKndEdi is 1.
        aFst_DatFill()
    End Sub

    Private Sub BtnDev1_Click(sender As Object, e As EventArgs) Handles BtnDev1.Click
        GrpDev1.Visible = False
    End Sub

    Private Sub BtnEnd1_Click(sender As Object, e As EventArgs) Handles BtnEnd1.Click
        Close()         '終了
    End Sub

    Private Sub BtnExcS_Click(sender As Object, e As EventArgs) Handles BtnExcS.Click
        aFst_Exc()
    End Sub

    Private Sub BtnGrp1_Click(sender As Object, e As EventArgs) Handles BtnGrp1.Click
        aFst_GrpSel()
    End Sub

    Private Sub BtnGrx1_Click(sender As Object, e As EventArgs) Handles BtnGrx1.Click
        aZzb_Aaa("grp1")
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As EventArgs) Handles HelpButton.Click
        ShowHelp(Me, "fst1")
    End Sub

    Private Sub BtnInf1_Click(sender As Object, e As EventArgs) Handles BtnInf1.Click
        ' The licence text comes from o0App.qLicInf and is shown as a type-1 message, and the
        ' return value is discarded into n0Dmy.
        q0Msg = o0App.qLicInf
        q0Ttl = "■ ライセンス情報 ■"
        n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 0, True)
    End Sub

    Private Sub BtnLix1_Click(sender As Object, e As EventArgs) Handles BtnLix1.Click
        aFst_Lix()
    End Sub

    Private Sub BtnMes1_Click(sender As Object, e As EventArgs) Handles BtnMes1.Click
        aFst_Mes()
    End Sub

    Private Sub BtnPak1_Click(sender As Object, e As EventArgs) Handles BtnPak1.Click
        aFst_Pak()
    End Sub

    Private Sub ChangePasswordButton_Click(sender As Object, e As EventArgs) Handles ChangePasswordButton.Click
        aFst_Pwd()
    End Sub

    Private Sub BtnRes1_Click(sender As Object, e As EventArgs) Handles BtnRes1.Click
        aFst_Res()
    End Sub

    Private Sub BtnSpd1_Click(sender As Object, e As EventArgs) Handles BtnSpd1.Click
        aSky_Spd("kob7")
    End Sub

    Private Sub BtnStt1_Click(sender As Object, e As EventArgs) Handles BtnStt1.Click
        aFst_Stt()
    End Sub

    Private Sub BtnVer1_Click(sender As Object, e As EventArgs) Handles BtnVer1.Click
        aZzb_Aaa("ver1")
    End Sub

    '***************************************************************
    '　処理　：データのバックアップを行う
    '***************************************************************
    Private Sub aFst_Bak()

        ' This holds the total from mZzc_DatCapacity, which returns -1 on failure. That sentinel
        ' is tested before any space comparison.
        Dim lTtlByt As Long = 0             'バイト総数
        Dim lBakByt As Long = 0             'バックアップ空き容量バイト
        Dim nZipCnt As Integer = 0          'サイズチェック用Zipパスの添字
        Dim nErrNum As Integer = 0          'エラーナンバー
        Dim nEndLop As Integer              'End(ループ用)
        Dim nLopNow As Integer = 0          'ループカウンター
        Dim qErrMsg As String = ""          'エラーメッセージ
        Dim qFilNme As String = ""          'ファイル名（フォルダ名なし）
        Dim qToFolNme As String = ""        'コピー先フォルダーネーム
        Dim nFilMax As Integer              '最大ファイル数（ワーク）
        Dim qRefPth As String               'フォルダー参照パス名
        ' Only element 1 is filled here, with the path of the file that bXc1_ZipFilPak zips on
        ' each pass.
        Dim qZipPth(2) As String            '圧縮にあたり　保管先パス
        Dim qChkZip() As String             'サイズチェック用のZipパス

        ' Two files plus one per group. With GroupLimit 10, nFilMax is 12. The loop from -2 to 10
        ' makes 13 passes, so nZipCnt runs 1..13, which is nFilMax+1. That is why qChkZip is sized
        ' nFilMax+1, and index 0 is left unused.
        nFilMax = 2 + o1Max.GroupLimit           'ファイル数（2＋グループ数）

        ' This is the folder the picker opens at first.
        qRefPth = "c:\"

        ReDim qChkZip(nFilMax + 1)


        '-----------------------------------------------------------------------
        '　バックアップを実行する
        '-----------------------------------------------------------------------
        q0Msg = "バックアップを実行します。" & vbCrLf &
                "（バックアップ先メディアとして、（空き容量の多い）USBメモリー等をご用意ください）" & vbCrLf & vbCrLf &
                "まず バックアップ先を指定します。" & vbCrLf &
                "よろしいですか？"
        q0Ttl = "■ バックアップ ■"

        ' Any answer other than 1 skips straight to ExitSub, which still empties the temp folder
        ' and resets the status text.
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

            q0Msg = "USBメモリー等の バックアップ先を指定してください。" & vbCrLf &
                    "指定後、バックアップを実行いたします。"
            qRefPth = q_FolRef(q0Msg, qRefPth, False)

            ' An empty path means the picker was cancelled.
            If qRefPth = "" Then GoTo ExitSub       'キャンセル

            ' The folder name is later joined directly to a date-time folder name, so it must end
            ' in a backslash.
            qRefPth = q_AddYen(qRefPth)         '末尾にYenが無ければセットする

            Cursor = Cursors.WaitCursor         'カーソルを砂時計に

            ' Only the wording of the progress text depends on the edition kind, and the backup
            ' steps are the same for both.
            Select Case o0App.nKndEdi

                Case 2          'スカイ製品
                    StatusLabel.Text = "　バックアップを実行中です（スカイ製品ですので、長時間を要します）・・・"

                Case Else
                    StatusLabel.Text = "　バックアップを実行中です・・・"

            End Select

            ' The status strip is repainted now because the zipping and copying below run on the
            ' UI thread and block further painting until they finish.
            StaStr1.Refresh()

            '---------------------------------------------
            'データを圧縮
            '---------------------------------------------
            a_FolDelMak(o0App.qFolTmp)          'テンポラリーフォルダーを空にする

            ' Zipping reads from o0App.qFolTmp, which was just emptied and is filled here. A False
            ' return ends the backup without any message from this method.
            If bZzc_FolTmp1(Me, nErrNum, qErrMsg) = False Then GoTo ExitSub

            nEndLop = o1Max.GroupLimit
            ' The indices run from -2 to GroupLimit, and GetFileName("bas", n, 0) gives the base
            ' name for each one. Restore walks the same range, so it looks for exactly the names
            ' written here.
            For nLopNow = -2 To nEndLop         '(今回ファイル数多いため、添字を使わない)

                nZipCnt += 1
                qFilNme = GetFileName("bas", nLopNow, 0)
                qZipPth(1) = o0App.qFolTmp & qFilNme      'ローカルTemp内のパス

                ' The expected zip path is recorded so that mZzc_DatCapacity can add up the sizes
                ' after every file is zipped.
                qChkZip(nZipCnt) = qZipPth(1) & ".zip"    'サイズチェック用　Zipパス

' A retry jumps back here, after nZipCnt has been incremented, so retrying a file does not shift
' the index of its entry in qChkZip.
RtyZip:
                If bXc1_ZipFilPak(1, qZipPth, o0App.qFolTmp, "kob7pwd", qFilNme, "", nErrNum, qErrMsg) = False Then   '圧縮

                    If MessageForm.b_ErrRetry(nErrNum, "ファイルエラー", qErrMsg) Then

                        GoTo RtyZip

                    Else
                        GoTo ExitSub

                    End If

                End If

            Next

            '---------------------------------------------
            'データ容量チェック
            '---------------------------------------------
            lTtlByt = mZzc_DatCapacity(nFilMax, qChkZip, nErrNum, qErrMsg)

            ' A -1 result means the size calculation failed. The error is reported and nothing is
            ' copied.
            If lTtlByt = -1 Then

                q0Msg = "データ処理でエラーがありました。" & vbCrLf & vbCrLf &
                        "エラー内容(" & nErrNum.ToString & ")： " & qErrMsg & vbCrLf & vbCrLf &
                        "エラーを確認し、ご対応の程お願い申しあげます。"
                q0Ttl = "■ バックアップ ■"
                n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)

            Else

                '-----------------------------------------------
                'バックアップ容量チェック→バックアップ実行
                '-----------------------------------------------
                ' A network share (\\server\share\) is no drive that DriveInfo takes; its free space is
                ' not checked.
                If Not qRefPth.StartsWith("\\") Then
                    With New System.IO.DriveInfo(qRefPth)

                        ' Free space is compared only when the drive reports ready. Otherwise the
                        ' check is skipped and the copy is attempted, and its own error path
                        ' handles a failure.
                        If .IsReady Then

                            lBakByt = .TotalFreeSpace       'バックアップ空き容量

                            ' Example: if the zips total 5,000,000 bytes and the target has
                            ' 4,000,000 free, the shortfall message appears and the backup stops
                            ' before any folder is created.
                            If lBakByt < lTtlByt Then

                                q0Msg = "バックアップ先の空き容量が、不足しています。" & vbCrLf & vbCrLf &
                                        "●ソフトデータ容量： " & Format(lTtlByt, "#,###,###,###,###,##0") & "バイト" & vbCrLf &
                                        "◯バックアップ先空き容量： " & Format(lBakByt, "#,###,###,###,###,##0") & "バイト" & vbCrLf & vbCrLf &
                                        "別の空き容量の多い USBメモリー等を用意し、処理をやり直してください。"
                                q0Ttl = "■ バックアップ ■"
                                n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)

                                GoTo ExitSub

                            End If

                        End If

                    End With
                End If


                ' Each backup gets a new folder named from n_Dte plus the time. Adding 1000000
                ' makes n_Tme's value a seven-digit string for any value under 1000000 before
                ' q_StrRit cuts it to six characters, so the time part has a fixed width.
                qToFolNme = qRefPth & n_Dte("now").ToString & q_StrRit((n_Tme("now") + 1000000).ToString, 6, 0) & "\"
                ' The result of b_FolMak is discarded, so a folder that could not be created shows
                ' up through the copy failing below.
                b0Dmy = b_FolMak(qToFolNme, 0, "")         '日付＋時刻フォルダー作成


' The wildcard picks up the zips made in the loop above from the temp folder. On failure the user
' can retry the whole copy or give up.
RtyCpy:
                'ファイルコピー
                If b_FilCpyWil(True, o0App.qFolTmp, "kob7x*.*.zip", qToFolNme, nErrNum, qErrMsg) = False Then

                    q0Msg = "ファイル処理でエラーがありました。" & vbCrLf & vbCrLf &
                            "エラー内容(" & nErrNum.ToString & ")： " & qErrMsg & vbCrLf & vbCrLf &
                            "再試行しますか？"
                    q0Ttl = "■ バックアップ ■"
                    If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

                        GoTo RtyCpy

                    End If

                    GoTo ExitSub

                End If

                q0Msg = "バックアップを完了いたしました。" & vbCrLf & vbCrLf &
                        "バックアップ先：" & qToFolNme
                q0Ttl = "■ バックアップ ■"
                n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

            End If

        End If

ExitSub:
        ' Every path of this routine ends here, whether it was cancelled, failed or succeeded, so
        ' the staged zips are always removed and the cursor and status text are always restored.
        a_FolDelMak(o0App.qFolTmp)
        StatusLabel.Text = z2FrmMsg
        Cursor = Cursors.Default            'カーソルを戻す

    End Sub

    '***************************************************************
    '　処理　：コンバージョン処理
    '***************************************************************
    Private Sub aFst_Cnv()

        Dim nVer1 As Integer            'スタート　バージョン番号
        Dim nVer2 As Integer            'エンド　バージョン番号
        Dim qChkMdbA() As String        'チェック用のmdbファイル一覧
        Dim qChkZipA() As String        'チェック用のZipファイル一覧
        Dim qPwdMdbA() As String        'mdbのパスワード一覧

        '-----------------------------------------------------------------------
        ' 初期設定
        '-----------------------------------------------------------------------
        nVer1 = 5                   'スタートバージョンは、Ver5
        nVer2 = 6                   'エンドバージョンは、Ver6
        ' The arrays are sized to nVer2+1 so that they can be indexed directly by version number.
        ' Only indices 5 and 6 are filled, and 0 to 4 stay unset.
        ReDim qChkMdbA(nVer2 + 1)         'バージョン配列は、最大Ver+1
        ReDim qChkZipA(nVer2 + 1)         'バージョン配列は、最大Ver+1
        ReDim qPwdMdbA(nVer2 + 1)         'バージョン配列は、最大Ver+1

        qChkMdbA(5) = "kob5x000.mdb"
        qChkMdbA(6) = "kob6x000.mdb"
        qChkZipA(5) = "kob5x000.zip"
        qChkZipA(6) = "kob6x000.zip"
        qPwdMdbA(5) = "kob5pwd"
        qPwdMdbA(6) = "kob6pwd"


        '-----------------------------------------------------------------------
        '　実行時確認メッセージ
        '-----------------------------------------------------------------------
        q0Msg = "旧『顧客番』データを、『顧客番７』データに コンバージョン（データ変換）します。" & vbCrLf &
                "（設定値等は、仕様変更で変換できないデータも多くありますので、ご了承ください）" & vbCrLf & vbCrLf &
                "『顧客番７』の既存データがあれば 上書きされますので、ご留意ください。" & vbCrLf & vbCrLf &
                "マルチ（複数）インストールや スカイ製品の場合、他のユーザーが『顧客番７』を使用していないことを確認の上、実行してください。" & vbCrLf & vbCrLf &
                "コンバージョンを実行してよろしいですか？" & vbCrLf & vbCrLf &
                "※コンバージョンは、（二重保存を回避する意味で）一回のみの実行をお願いいたします。" & vbCr &
                "　そして 整合性保持のため、コンバージョン実行後『顧客番７』を終了します。"
        q0Ttl = "■ コンバージョン ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 60, True) = 1 Then


            '-------------------------------------------------------------------
            'コンバージョン処理実行
            '-------------------------------------------------------------------
            Select Case o0App.nKndEdi

                ' Edition kind 2 gets its old data through bFst_CnvSky, and the other editions
                ' read a local folder through bFst_CnvEvr.
                Case 2          'スカイ製品

                    ' Only the end version is passed. A False result leaves the routine at once,
                    ' without the closing message.
                    If bFst_CnvSky(nVer2, qChkMdbA) = False Then Exit Sub

                Case Else
                    ' A False result skips to ExitSub, which has the same effect as the Exit Sub
                    ' above: the form stays open.
                    If bFst_CnvEvr(nVer1, nVer2, qChkMdbA, qChkZipA, qPwdMdbA) = False Then GoTo ExitSub

            End Select


            '-------------------------------------------------------------------
            'コンバージョン処理完了
            '-------------------------------------------------------------------
            q0Msg = "コンバージョンを終了しました。" & vbCrLf & vbCrLf &
                    "整合性保持のため、『顧客番７』を終了します。"
            q0Ttl = "■ コンバージョン ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
            ' The form closes only after a conversion routine has returned True.
            Close()         '終了

ExitSub:
        End If

    End Sub

    '***************************************************************
    '　処理　：データ補充を行う
    '***************************************************************
    Private Sub aFst_DatFill()

        ' GetDataFolder is called once for the prompt and again for the fill itself.
        q0Msg = "次のデータフォルダーに データ補充します。" & vbCrLf & vbCrLf &
                GetDataFolder() & vbCrLf & vbCrLf & vbCrLf &
                "よろしいですか？" & vbCrLf &
                "（既存データに上書きしませんので、安心して実行してください）" & vbCrLf & vbCrLf & vbCrLf &
                "※データ補充後、整合性保持のため、『顧客番７』を終了します。"
        q0Ttl = "■ データ補充 ■"

        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

            ' The form closes only when bZzc_DatFill returns True. This method shows no message
            ' for a False result.
            If bZzc_DatFill(GetDataFolder()) Then
                q0Msg = "データ補充を完了しました。" & vbCrLf & vbCrLf &
                        "整合性保持のため、『顧客番７』を終了します。"
                q0Ttl = "■ データ補充 ■"
                n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)

                Close()         '終了

            End If
        End If

    End Sub

    '***************************************************************
    '　処理　：排他クリア処理
    '***************************************************************
    Private Sub aFst_Exc()

        Dim nErrNum As Integer = 0      'エラーナンバー
        Dim qErrMsg As String = ""      'エラーメッセージ

        '-----------------------------------------------------------------------
        '　クリア実行時確認メッセージ
        '-----------------------------------------------------------------------
        q0Msg = "排他管理情報を、すべてクリアします。" & vbCrLf & vbCrLf &
                "マルチ（複数）インストールの場合、他のユーザーが『顧客番７』を使用していないことを確認の上、実行してください。" & vbCrLf & vbCrLf &
                "他のユーザーが使用中の場合、データ矛盾やデータ破損等 重大なトラブルが発生します。" & vbCrLf & vbCrLf & vbCrLf &
                "以上、リスキーな処理ということを理解の上、クリアしますか？" & vbCrLf & vbCrLf &
                "（※処理後、登録メールアドレスに送信いたします）"
        q0Ttl = "■ 排他クリア ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

            Cursor = Cursors.WaitCursor   'カーソルを砂時計に
            StatusLabel.Text = "　クラウド処理中です。しばらくお待ちください・・・"
            StaStr1.Refresh()

            ' bSky_UseCls is handed o0App.qNbx and o0App.qClpSkv. On failure the user can retry
            ' the same call or stop.
            With o0App      'スカイのみの処理
RtySkyUseCls:
                If bSky_UseCls(.qNbx, .qClpSkv, nErrNum, qErrMsg) = False Then

                    q0Msg = "排他クリアで、エラーが発生しました。" & vbCrLf & vbCrLf &
                            "エラー内容(" & nErrNum.ToString & ")： " & qErrMsg & vbCrLf & vbCrLf &
                            "再試行しますか？"
                    q0Ttl = "■ 排他クリア ■"
                    If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

                        GoTo RtySkyUseCls

                    End If

                    GoTo ExitSub

                End If

                ' The notice names the application and o0App.qMyPc. Its send result goes to b0Dmy
                ' and is not checked, so the completion message appears either way.
                q0Msg = .qApp & "製品で、" &
                        "ユーザー様のPC " & "≪" & .qMyPc & "≫" & " により" &
                        " 排他管理クリアされました。"


                b0Dmy = bSky_MalSnd(q0Msg, 0, "")

            End With

            q0Msg = "排他管理情報を、全クリアしました。"
            q0Ttl = "■ 排他クリア ■"
            n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

        End If

' A declined prompt also arrives here, so the status text and cursor are reset on every path.
ExitSub:
        StatusLabel.Text = z2FrmMsg
        Cursor = Cursors.Default   'カーソルを戻す

    End Sub
    '***************************************************************
    '　処理　：グループ選択
    '***************************************************************
    Private Sub aFst_GrpSel()

        ' The selection state is reset and then preloaded with the current group before the shared
        ' selection step runs.
        ResetSelectState()                          '選択初期設定

        With CurrentSelection
            .Selection = o0App.nGrpNow              '前回のグループ番号設定
            ' aZzb_Aaa("selg") runs between setting and reading CurrentSelection. The group and
            ' its label change only when IsEntered is True afterward, so a selection with no entry
            ' keeps the previous group.
            aZzb_Aaa("selg")                        '補助選択処理
            If .IsEntered = True Then               '入力・選択があったか？

                o0App.nGrpNow = .Selection          '新規グループ記録

                PreviousGroupLabel.Text = .SelectionText     '新規グループラベル表示
            End If
        End With

    End Sub

    '***************************************************************
    '　処理　：ライセンス削除処理
    '***************************************************************
    Private Sub aFst_Lix()

        Dim nErrNum As Integer = 0     'エラーナンバー
        Dim qErrMsg As String = ""     'エラーメッセージ

        q0Msg = "現在 登録しているライセンスを 削除します。" & vbCrLf & vbCrLf &
                "一度ライセンスを削除しますと、再度ライセンス登録が必要となります。" & vbCrLf & vbCrLf &
                "ライセンスを削除しますか？"
        q0Ttl = "■ ライセンス削除 ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, False) = 1 Then

            ' If removal fails, Exit Sub keeps the menu open. Only the success path reaches Close.
            If bZza_RegLix(nErrNum, qErrMsg) = True Then
                q0Msg = "ライセンスを 削除しました。" & vbCrLf & vbCrLf &
                        "整合性保持のため、『顧客番７』を終了します。"
                q0Ttl = "■ ライセンス削除 ■"
                n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

            Else

                q0Msg = "ライセンス削除処理でエラーがありました。" & vbCrLf & vbCrLf &
                        "エラー内容(" & nErrNum.ToString & ")： " & qErrMsg
                q0Ttl = "■ ライセンス削除 ■"
                n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)
                Exit Sub

            End If

            Close()         '終了

        End If

    End Sub
    '***************************************************************
    '　処理　：共有伝言の設定取得
    '***************************************************************
    Private Sub aFst_Mes()

        Dim nErrNum As Integer = 0      'エラーナンバー
        Dim qMesDtx As String = ""      '共有伝言
        Dim qErrMsg As String = ""      'エラーメッセージ

        ' After aZzb_Aaa("mes1"), the shared message is fetched by file name and customer number.
        aZzb_Aaa("mes1")

        ' The global copy and the registry are updated only on success, so a failed fetch leaves
        ' the previous message in place with no prompt.
        If bSky_MesDtx(GetFileName("etc", -21, 0), o0App.qNbx, qMesDtx, nErrNum, qErrMsg) Then

            o0App.qMesDtx = qMesDtx             'グローバルワークに共有伝言セット

            aZza_RegSet()                       '共有伝言をレジストリーへ保存

        End If

    End Sub

    '***************************************************************
    '　処理　：データベースの最適化
    '***************************************************************
    Private Sub aFst_Pak()

        Dim nErrNum As Integer = 0          'エラーナンバー
        Dim qOptArg As String = ""          'オプションモジュール用引数
        Dim qErrMsg As String = ""          'エラーメッセージ

        q0Msg = "『顧客番７』データベースのファイルを、最適化します。" & vbCrLf & vbCrLf &
                "マルチ（複数）インストールの場合、他のユーザーが『顧客番７』を使用していないことを確認の上、実行してください。" & vbCrLf & vbCrLf &
                "最適化してよろしいですか？"
        q0Ttl = "■ データベース最適化 ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

            Cursor = Cursors.WaitCursor             'カーソルを砂時計に
            StatusLabel.Text = "　DB最適化実行中です。長時間を要しますが、お待ちください・・・"
            StaStr1.Refresh()

            ' The temp folder is emptied and then filled by bZzc_FolTmp1 before the external tool
            ' runs. A failure there ends the routine with no message from this method.
            a_FolDelMak(o0App.qFolTmp)              'テンポラリーフォルダーを空にする

            If bZzc_FolTmp1(Me, nErrNum, qErrMsg) = False Then GoTo ExitSub

            ' The tool receives the temp folder without its trailing backslash, then a space and a
            ' fixed second argument.
            qOptArg = o0App.qFolTmp.TrimEnd("\"c) & " kob7pwd"
            ' WaitForExit blocks until the tool ends. This keeps bZzc_FolTmp2 from touching the
            ' folder while the tool is still working on it.
            With Process.Start(q_AppPth(True) & "dbx1.exe", qOptArg)
                .WaitForExit()
                .Dispose()
            End With


            ' This step runs only after the external tool has exited, and its failure skips the
            ' completion message.
            If bZzc_FolTmp2(Me, nErrNum, qErrMsg) = False Then GoTo ExitSub


            a_FolDelMak(o0App.qFolTmp)              'テンポラリーフォルダーを空にする


            q0Msg = "データベース最適化を終了しました。"
            q0Ttl = "■ データベース最適化 ■"
            n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
        End If

ExitSub:
        StatusLabel.Text = z2FrmMsg
        Cursor = Cursors.Default                    'カーソルを戻す

    End Sub

    '***************************************************************
    '　処理　：フォームの標準設定プロパティー
    '***************************************************************
    Private Sub aFst_Prp()

        ' The shared styling also places the idle text z2FrmMsg in StatusLabel.
        ApplyFormStyle(Me, StatusLabel, z2FrmTtl, z2FrmMsg)
        a_TolTip(HelpButton, "表示しているウインドウのヘルプを表示します", 500, 5000)

        ' Edition kind 2 shows SkyIcon, and every other value shows EverIcon.
        Select Case o0App.nKndEdi

            Case 2          'スカイ製品
                SkyIcon.Visible = True

            Case Else
                EverIcon.Visible = True

        End Select

        With o0App
            ' Both conditions must hold. For example, nKndEdi 1 with nIstS 1 leaves BtnDat1
            ' disabled while BtnDatF is enabled.
            BtnDat1.Enabled = .nKndEdi = 1 And .nIstS > 1
            BtnDatF.Enabled = .nKndEdi = 1
        End With

    End Sub

    '***************************************************************
    '　処理　：パスワード変更処理
    '***************************************************************
    Private Sub aFst_Pwd()

        Dim qPwd As String              'パスワード変数
        Dim bPwdChk As Boolean = False  'パスワードエラーチェック

        q0Msg = "パスワードを入力してください。"
        q0Ttl = "■ パスワード入力 ■"
        With PasswordDialog
            ' An empty return is treated as a cancel, and the routine then does nothing.
            qPwd = .q_Pwd(q0Msg, q0Ttl, "", bPwdChk)
        End With

        If qPwd <> "" Then

            ' A mismatch shows a message and then waits in a_Sleep(3) before returning, so
            ' aSky_Skp runs only after an exact match with o0App.qPwd.
            If qPwd <> o0App.qPwd Then

                q0Msg = "パスワードが異なります。"
                q0Ttl = "■ パスワード不合致 ■"
                n0Dmy = MessageForm.n_MsgBox(3, q0Msg, q0Ttl, 30, True)
                a_Sleep(3)
                Exit Sub

            End If
            aSky_Skp()      '登録処理

        End If

    End Sub

    '***************************************************************
    '　処理　：リストア（復元）処理
    '***************************************************************
    Private Sub aFst_Res()

        Dim bFolChk As Boolean      'フォルダー・ファイル存在チェック
        Dim bEndOk As Boolean       '終了フラグ
        Dim qRefPth As String       'フォルダー参照パス名
        Dim nErrNum As Integer      'エラーナンバー
        Dim qErrMsg As String       'エラーメッセージ
        Dim nEndLop As Integer      'ファイル数
        Dim nLopNow As Integer      'ループカウンター
        Dim qFilNme As String       'ファイル名（フォルダ名なし）
        Dim qZipPth(2) As String    '圧縮にあたり　保管先パス

        bFolChk = False
        bEndOk = False
        nErrNum = 0
        nLopNow = 0
        nEndLop = 0
        qErrMsg = ""
        qFilNme = ""
        qRefPth = "c:\"


        '-----------------------------------------------------------------------
        '　リストアを実行する
        '-----------------------------------------------------------------------
        q0Msg = "リストア（復元）を実行します。" & vbCrLf & vbCrLf &
                "リストアは、既存ファイルをバックアップ元ファイルで上書きします。" & vbCrLf &
                "（一度上書きされたファイルを元に戻すことはできませんので、慎重に実行してください）" & vbCrLf & vbCrLf &
                "※マルチ（複数）インストール使用の場合、他のユーザーが『顧客番７』を使用していないことを確認の上、実行してください。" & vbCrLf & vbCrLf &
                "まず バックアップ元を指定します。" & vbCrLf &
                "よろしいですか？"
        q0Ttl = "■ リストア ■"

        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then

            ' The loop repeats until a usable folder is found, the picker is cancelled, the
            ' listing fails or the user declines to choose again. A second pass opens the picker
            ' at the last folder chosen.
            Do

                q0Msg = "USBメモリー等の バックアップ元を指定してください。" & vbCrLf &
                        "指定後、リストアを実行いたします。"
                qRefPth = q_FolRef(q0Msg, qRefPth, False)

                If qRefPth = "" Then Exit Do             'キャンセル

                qRefPth = q_AddYen(qRefPth)         '末尾にYenが無ければセットする

                ' b_Dir2 puts the number of matching backup files in nEndLop. A False return shows
                ' the error and leaves the loop with bFolChk still False.
                If b_Dir2(qRefPth & "kob7x*.*", nEndLop, nErrNum, qErrMsg) = False Then

                    q0Msg = "データ処理でエラーがありました。" & vbCrLf & vbCrLf &
                            "エラー内容(" & nErrNum.ToString & ")： " & qErrMsg & vbCrLf & vbCrLf &
                            "エラーを確認し、ご対応の程お願い申しあげます。"
                    q0Ttl = "■ リストア ■"
                    n0Dmy = MessageForm.n_MsgBox(4, q0Msg, q0Ttl, 30, True)


                    Exit Do

                End If

                ' One or more matches is enough to go on, and bFolChk records that a usable folder
                ' was found.
                If nEndLop > 0 Then

                    bFolChk = True
                    Exit Do

                Else
                    If nEndLop <= 0 Then

                        q0Msg = "バックアップ元に 必要なファイルがないようです。" & vbCrLf &
                                "バックアップ元：" & qRefPth & vbCrLf & vbCrLf &
                                "バックアップ元を再指定しますか？"
                        q0Ttl = "■ リストア ■"
                        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then

                            Exit Do

                        End If
                    End If
                End If
            Loop

            ' bFolChk is still False after a cancel, a listing error or a declined re-pick, and
            ' all of these skip to clean-up.
            If bFolChk = False Then GoTo ExitSub        'チェック失敗は　処理を終了


            '----------------------------------------------
            'データを展開
            '----------------------------------------------
            Cursor = Cursors.WaitCursor         'カーソルを砂時計に
            StatusLabel.Text = "　リストアを実行中です・・・"
            StaStr1.Refresh()


            ' The temp folder is emptied so that only files extracted from this backup are staged.
            a_FolDelMak(o0App.qFolTmp)          'テンポラリーフォルダーを空にする

            ' The same -2 to GroupLimit range and the same GetFileName names are used as in
            ' backup. b_Dir1 reuses bFolChk to report whether each zip exists, and missing zips
            ' are skipped, so only the files present are extracted.
            For nLopNow = -2 To o1Max.GroupLimit     '(今回ファイル数多いため、添字を使わない)

                qFilNme = GetFileName("bas", nLopNow, 0)
                qZipPth(1) = qRefPth & qFilNme & ".zip"   'バックアップ元フル・パス(zip含む)

                If b_Dir1(qZipPth(1), bFolChk, 0, "") Then

                    If bFolChk Then

RtyZip:
                        ' Each zip is extracted into the temp folder. A failure offers a retry of
                        ' the same file or abandons the restore.
                        If bXc1_ZipFilExp(1, qZipPth, o0App.qFolTmp, "kob7pwd", nErrNum, qErrMsg) = False Then

                            If MessageForm.b_ErrRetry(nErrNum, "ファイルエラー", qErrMsg) Then

                                GoTo RtyZip

                            Else
                                GoTo ExitSub

                            End If

                        End If


                    End If
                End If

            Next


            ' The restore counts as done only when bZzc_FolTmp2 returns True. bEndOk then makes
            ' ExitSub close the form.
            If bZzc_FolTmp2(Me, nErrNum, qErrMsg) Then

                bEndOk = True

                q0Msg = "リストアを完了いたしました。" & vbCrLf & vbCrLf &
                        "整合性保持のため、『顧客番７』を終了します。"
                q0Ttl = "■ リストア ■"
                n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 30, True)

            End If

        End If

ExitSub:
        a_FolDelMak(o0App.qFolTmp)          'テンポラリーフォルダーを空にする

        StatusLabel.Text = z2FrmMsg
        Cursor = Cursors.Default            'カーソルを戻す
        ' Close comes last, so the temp folder is emptied and the cursor restored before the form
        ' goes.
        If bEndOk Then Close()              '終了
    End Sub

    '***************************************************************
    '　処理　：処理開始処理
    '***************************************************************
    Private Sub aFst_Stt()

        ' On success FlowState is cleared and the form closes. If TryAcquireGroup fails, the menu
        ' stays open and FlowState remains "end".
        If TryAcquireGroup(o0App.nGrpNow) Then      '排他管理
            FlowState = ""                  'FlowState初期戻し

            Close()         '終了

        End If

    End Sub

    '***************************************************************
    '　処理　：コンバージョン
    '　機能　：イベントプロシジャからのコールのため戻り値はBooleanとする
    '　　　　　戻り値：　True=コンバート実施、False=中止
    '　引数　：nVer1 = スタート　バージョン
    '　　　　：nVer2 = エンド　　バージョン
    '　　　　：qChkMdbA() = チェック用のmdbファイル配列
    '　　　　：qChkZipA() = チェック用のZipファイル配列
    '　　　　：qPwdMdbA() = mdbパスワード配列
    '***************************************************************
    Private Function bFst_CnvEvr(ByVal nVer1 As Integer, ByVal nVer2 As Integer, ByVal qChkMdbA() As String, ByVal qChkZipA() As String, ByVal qPwdMdbA() As String) As Boolean

        Dim bFilExi As Boolean      'ファイル存在フラグ
        Dim bZipMdb As Boolean      'Zipコンバージョン判別
        Dim nErrNum As Integer      'エラーナンバー
        Dim nVrs As Integer = 0     'ファイル番号ループカウンター
        Dim nVerSet As Integer      'コンバージョン対象バージョン
        Dim qRefPth As String       'フォルダー参照パス名
        Dim qErrMsg As String       'エラーメッセージ
        Dim qOldFil As String       'コンバージョン元ファイル名（バージョン番号なし）
        Dim qStrVrs As String       'string型バージョン番号
        Dim qZipPth(2) As String    'Zip保存場所

        bFilExi = False
        bZipMdb = False
        nErrNum = 0
        nVerSet = 0
        qRefPth = ""
        qErrMsg = ""
        qOldFil = ""
        qStrVrs = ""

        '-----------------------------------------------------------------------
        '　コンバージョン元が有るフォルダーを指定する処理
        '-----------------------------------------------------------------------
Rty:
        ' The prompt to retry after finding no old files jumps back here to ask for another
        ' folder.
        q0Msg = "旧『顧客番』の存在するフォルダーを指定してください。" & vbCrLf &
                "（コンバージョンは、通常は最初一回のみ実行します）" & vbCrLf &
                "≪コンバージョン対象バージョン：5.0以降≫"
        ' The picker starts with no folder, and an empty result means cancel, which returns False.
        qRefPth = q_FolRef(q0Msg, "", False)

        If qRefPth = "" Then GoTo ExitSub

        ' Versions are tried from newest to oldest, with the mdb checked before the zip at each
        ' one, and the first hit wins. Example: a folder holding only kob5x000.mdb and
        ' kob6x000.zip stops at version 6 with bZipMdb True.
        For nVerSet = nVer2 To nVer1 Step -1

            If b_Dir1(q_AddYen(qRefPth) & qChkMdbA(nVerSet), bFilExi, 0, "") Then

                If bFilExi = True Then

                    Exit For

                End If

            End If

            If b_Dir1(q_AddYen(qRefPth) & qChkZipA(nVerSet), bFilExi, 0, "") Then

                If bFilExi = True Then

                    bZipMdb = True
                    Exit For

                End If

            End If

        Next

        ' If no file is found for any version, the loop ends with nVerSet one below nVer1 and
        ' bFilExi False, so that value is never used.
        If bFilExi = False Then  'ディレクトリー等がない場合

            q0Msg = "指定した「" & qRefPth & "」フォルダーには、旧『顧客番』のファイルが存在しません。" & vbCrLf & vbCrLf &
                    "もう一度、旧『顧客番』の存在するフォルダーを指定しますか？"
            q0Ttl = "■ コンバージョン ■"
            If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then GoTo Rty

            GoTo ExitSub

        End If


        '-----------------------------------------------------------------------
        '　最終コンバージョン実行の確認
        '-----------------------------------------------------------------------
        q0Msg = "次のフォルダーから コンバージョン（データ変換）を開始します。" & vbCrLf &
                qRefPth & vbCrLf & vbCrLf &
                "コンバージョンしてよろしいですか？"
        q0Ttl = "■ コンバージョン ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then


            Cursor = Cursors.WaitCursor         'カーソルを砂時計に
            StatusLabel.Text = "　コンバージョン中です。長時間を要しますが、お待ちください・・・"
            StaStr1.Refresh()

            '-------------------------------------------------------------------
            'ZipからのmdbをTempへ展開
            '-------------------------------------------------------------------
            If bZipMdb Then

                a_FolDelMak("C:\ProgramWxTmp\")             'Tempフォルダー作成

                ' Only version 5 gets its own base name, and any other found version uses the
                ' version-6 name.
                If nVerSet = 5 Then           'コンバージョン元ファイル名
                    qOldFil = q_AddYen(qRefPth) & "kob5x"
                Else
                    qOldFil = q_AddYen(qRefPth) & "kob6x"
                End If

                ' When nVrs is -1 the loop variable is raised to 0, so the passes run -2, 0, 1 …
                ' GroupLimit. Index -2 gives the base name followed directly by ".zip", and each
                ' other index adds a numbered suffix from q_StrRit.
                For nVrs = -2 To o1Max.GroupLimit

                    If nVrs = -1 Then nVrs = 0

                    '-----------------------------------------------
                    '　圧縮ファイルセット
                    '-----------------------------------------------
                    If nVrs = -2 Then             'バージョン無し
                        qStrVrs = ".zip"
                    Else
                        qStrVrs = q_StrRit((nVrs + 1000).ToString, 3, 0) & ".zip"
                    End If

                    qZipPth(1) = qOldFil & qStrVrs

RtyZip:
                    ' Each zip is opened with the password stored for the detected version. A
                    ' failure offers a retry of the same file or abandons the conversion.
                    If bXc1_ZipFilExp(1, qZipPth, "C:\ProgramWxTmp\", qPwdMdbA(nVerSet), nErrNum, qErrMsg) = False Then

                        If MessageForm.b_ErrRetry(nErrNum, "ファイルエラー", qErrMsg) Then

                            GoTo RtyZip

                        Else

                            GoTo ExitSub

                        End If

                    End If

                Next

                qRefPth = "C:\ProgramWxTmp\"

            End If


            '-------------------------------------------------------------------
            'コンバージョン実行
            '-------------------------------------------------------------------
            qRefPth = q_AddYen(qRefPth)
            ' qRefPth now ends in a backslash, whether it is the folder the user chose or the temp
            ' folder.
            RunConversion(Me, StaStr1, StatusLabel, nVerSet, qRefPth, True)


            ' The function returns True only after RunConversion, and every other path leaves the
            ' default False.
            bFst_CnvEvr = True        'コンバージョン実施

        End If

' Every path reaches this label, including a cancel and the non-zip case, so the fixed temp folder
' is always cleared before returning.
ExitSub:
        'Tempファイル削除
        a_DelTmp("C:\ProgramWxTmp\")
        StatusLabel.Text = z2FrmMsg
        Cursor = Cursors.Default            'カーソルを戻す
    End Function

    '***************************************************************
    '　処理　：コンバージョン
    '　機能　：イベントプロシジャからのコールのため戻り値はBooleanとする
    '　　　　　戻り値：　True=コンバート処理実施、False=中止
    '　引数　：nVer = コンバージョン対象バージョン
    '　　　　：qChkMdbA() = チェック用のmdbファイル
    '***************************************************************
    Private Function bFst_CnvSky(ByVal nVer As Integer, ByVal qChkMdbA() As String) As Boolean

        Dim nErrNum As Integer          'エラーナンバー
        Dim nLopNum As Integer          'ループカウンター
        Dim qChk As String              '比較文字
        Dim qFolNme As String           'フォルダー名
        Dim qDwlGrp As String           'ダウンロードグループ
        Dim qDwlMdb As String           'ダウンロードmdb
        Dim qErrMsg As String           'エラーメッセージ
        Dim qSkyUrl As String           '該当顧客の取得先パス
        Dim qFolUrl As String           'フォルダーパス追加アドレス
        Dim qReqStr As String           'サーバー上のデータフォルダーネーム要求パス
        Dim qDatFtp As String           'データ格納ディレクトリー
        Dim qChkNbx As String           '顧客番号チェック
        Dim qChkPwd As String           'パスワードチェック
        Dim qChkMal As String           'メールアドレスチェック
        Dim qGrpSky As String           'FTP先グループファイル名


        nErrNum = 0
        nLopNum = 0
        qChk = ""
        qFolNme = ""
        qDwlGrp = ""
        qDwlMdb = ""
        qErrMsg = ""
        qSkyUrl = ""
        qFolUrl = ""
        qReqStr = ""
        qDatFtp = ""
        qChkNbx = "" : qChkPwd = "" : qChkMal = ""
        qGrpSky = ""

        ' The server folder, the group file base name and the lookup address are fixed here. The
        ' lookup path is built as the address, then the entered number, then ".sky".
        qFolNme = ".sky"        '該当顧客のフォルダーには、顧客名.skyがある
        qDatFtp = "ftp://ftp.vendor.example/public_html/kob6/dat/"
        qGrpSky = "kob6x"       'FTPにあるグループファイル名
        qFolUrl = "https://www.vendor.example/kob6/aco/"         '転送テーブル取得用フォルダーパス追加アドレス


        '-----------------------------------------------------------------------
        '　スカイ製品情報入力
        '-----------------------------------------------------------------------
        With o0SkoT
            ' o0SkoT is cleared on every call so that an earlier entry never pre-fills the form.
            ' It is not cleared again inside the loop, so a retry starts from the values just
            ' entered.
            .bEnt = False
            .qNbx = ""          'その都度、前回情報はクリアする
            .qPwd = ""
            .qMal = ""
        End With

        Do

            With o0SkoT

                aSky_Sko(.qNbx, .qPwd, .qMal)                   'スカイログイン情報取得（共通処理）

                ' The login goes ahead only when o0SkoT.bEnt is True after aSky_Sko and the
                ' entered number is not blank. Otherwise the conversion is abandoned and False is
                ' returned.
                If .bEnt AndAlso .qNbx.TrimEnd <> "" Then

                    qSkyUrl = qFolUrl & .qNbx & qFolNme

GetSkuTbl1:

                    ' The values compared below are those that bSky_GetSku1 leaves in qChkNbx,
                    ' qChkMal and qChkPwd. A failure offers a retry or ends the conversion.
                    If bSky_GetSku1(qSkyUrl, "", "", qChkNbx, 0, "", 0, "", False, qChkMal, qChkPwd, 0, "", nErrNum, qErrMsg) = False Then

                        If MessageForm.b_ErrRetry(nErrNum, "クラウドエラー", qErrMsg) Then

                            GoTo GetSkuTbl1

                        Else
                            GoTo ExitSub

                        End If

                    End If

                Else

                    GoTo ExitSub

                End If

                qChk = ""

                ' Each later check overwrites qChk, so the message names the last field that
                ' differs in the order number, password, mail. If both the number and the mail
                ' differ, mail is reported.
                If .qNbx <> qChkNbx Then qChk = "お客様番号／製品番号"
                If .qPwd <> qChkPwd Then qChk = "パスワード"
                If .qMal <> qChkMal Then qChk = "メールアドレス"

                If qChk = "" Then

                    Exit Do

                Else

                    q0Msg = "ご登録の" & qChk & "と、入力した情報が異なります。" & vbCrLf & vbCrLf &
                            "再度 旧製品情報を入力しますか？"
                    q0Ttl = "■ 旧製品情報相違 ■"
                    ' Declining ends the conversion with False, and accepting repeats the entry
                    ' and the lookup.
                    If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) <> 1 Then GoTo ExitSub


                End If

            End With

        Loop


        '-----------------------------------------------------------------------
        '　実行時確認メッセージ
        '-----------------------------------------------------------------------
        q0Msg = "スカイ製品のコンバージョンは、かなり長時間となります。" & vbCrLf & vbCrLf &
                "実行してよろしいですか？"
        q0Ttl = "■ コンバージョン ■"
        If MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 30, True) = 1 Then


            Cursor = Cursors.WaitCursor         'カーソルを砂時計に
            StatusLabel.Text = "　コンバージョン中です。長時間を要しますが、お待ちください・・・"
            StaStr1.Refresh()

            a_FolDelMak(o0App.qFolTmp)          'テンポラリーフォルダー作成

            ' The server folder is built from the registered number, which equals the entered one
            ' once the checks above have passed.
            qReqStr = qDatFtp & qChkNbx & "/"       'サーバー上のフォルダー・フル・パス

            qDwlGrp = qGrpSky & ".grp"

            '- - - - - - - - - - - - - - - - - - - 
            '　grpファイルダウンロード
            '- - - - - - - - - - - - - - - - - - - 
DwlGrp:
            ' The group file is downloaded first, and a failure there abandons the conversion
            ' before any mdb is fetched.
            If bSky_DwlFilBas(qReqStr, o0App.qFolTmp, qDwlGrp, nErrNum, qErrMsg) = False Then

                If MessageForm.b_ErrRetry(nErrNum, "クラウドエラー", qErrMsg) Then

                    GoTo DwlGrp

                Else
                    GoTo ExitSub

                End If

            End If

            '- - - - - - - - - - - - - - - - - - - 
            '　旧データmdbファイル分ループダウンロード
            '- - - - - - - - - - - - - - - - - - - 
            For nLopNum = 0 To o1Max.GroupLimit

                qDwlMdb = qGrpSky & q_StrRit((1000 + nLopNum).ToString, 3, 0) & ".mdb"

RtyDwl:
                ' The wait cursor is set again on every pass and every retry, after any retry
                ' dialog has closed.
                Cursor = Cursors.WaitCursor         'カーソルを砂時計に

                If bSky_DwlFilBas(qReqStr, o0App.qFolTmp, qDwlMdb, nErrNum, qErrMsg) = False Then

                    If MessageForm.b_ErrRetry(nErrNum, "クラウドエラー", qErrMsg) Then

                        GoTo RtyDwl

                    Else
                        GoTo ExitSub

                    End If

                End If

            Next


            ' The conversion reads the downloaded files from the temp folder, with the version
            ' passed in by aFst_Cnv.
            RunConversion(Me, StaStr1, StatusLabel, nVer, q_AddYen(o0App.qFolTmp), False)

            ' True is set only here, after RunConversion has run.
            bFst_CnvSky = True

        End If

' Cancelled, failed and completed runs all end here, and only the status text and the cursor are
' restored.
ExitSub:

        StatusLabel.Text = z2FrmMsg
        Cursor = Cursors.Default            'カーソルを戻す

    End Function
End Class
