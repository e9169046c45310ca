' Converts data saved by versions 5 and 6 into the current format by reading the old Access
' databases through OleDb and writing records, header settings, master lists and group information
' into the o0App.qFolTmp folder. RunConversion is the only public entry: it prepares that folder,
' dispatches to ConvertFromVersion5 or ConvertFromVersion6, and then, for version 5 only, merges
' and saves the group table. Each version path converts groups, header settings and masters first,
' then copies each numbered group file's TblAax rows through a per-row reader and InsertRecord.
' InsertRecord builds a parameterized INSERT from BuildRecordInsertSql and
' AddRecordInsertParameters, whose orders must match. Success, failure and partial-error totals
' travel back by reference and appear in the final message box.
Imports System.IO

Module DatabaseConverter

    '   このモジュールは、旧バージョンのデータのコンバージョンを実装しているモジュールです。

    '***************************************************************************************
    '   定数定義
    '***************************************************************************************
    Private Const Mdb5Password As String = "<MDB5_PASSWORD>"
    ''' <summary>
    ''' Mdb5Password, Mdb6Password and Mdb7Password are handed to bMdb_Open: the first for version 5
    ''' source files, the second for version 6 source files, the third for the target files in the
    ''' qFolTmp folder. Changing one affects only the opens that pass it.
    ''' </summary>
    Private Const Mdb6Password As String = "<MDB6_PASSWORD>"
    Private Const Mdb7Password As String = "<MDB7_PASSWORD>"
    ''' <summary>
    ''' Suffix for the version 5 master files, which ConvertVersion5Masters searches for with b_Dir3
    ''' in the same folder as the old databases.
    ''' </summary>
    Private Const MasterFileExtension As String = ".msx"

    '***************************************************************************************
    '   呼び出し先
    '***************************************************************************************
    '---------------------------------------------------------------------------------------
    '   関数    ： コンバージョン
    '---------------------------------------------------------------------------------------
    Sub RunConversion(ByRef oFrm As Form, _
                      ByRef oStaStr As ToolStrip, _
                      ByRef oStaLbl As ToolStripStatusLabel, _
                      ByVal nVerOld As Integer, _
                      ByVal qFolOld As String, _
                      ByVal bFolTmp As Boolean)

        ' グループ情報の保存要否
        Dim bResult As Boolean = False

        ' Three running totals that every step updates by reference. nCntO and nCntX move by one
        ' per step (groups, header, masters, and each group file found), while nCntV counts single
        ' rows, master files or master saves that failed without failing their whole step.
        Dim nCntO As Integer = 0 ' コンバージョン成功数
        Dim nCntX As Integer = 0 ' コンバージョン失敗数
        Dim nCntV As Integer = 0 ' 一部エラー数

        Dim nCnt1 As Integer = 0 ' ループカウンタ

        ' Receives the serialized group table, one line per group; it is built only on the version
        ' 5 path.
        Dim qStr As String = ""

        ' Index 0 is not used; groups occupy indexes 1 through GroupLimit.
        Dim bGrpOld(ActionHelpers.o1Max.GroupLimit + 1) As Boolean
        ' nGrpOld(n) collects how many rows were inserted for group n and qGrpOld(n) holds the
        ' group name to keep; ConvertFromVersion5 fills both before they are merged into
        ' FormUtil.o0GrpA.
        Dim nGrpOld(ActionHelpers.o1Max.GroupLimit + 1) As Integer
        Dim qGrpOld(ActionHelpers.o1Max.GroupLimit + 1) As String

        ' Error code and text filled by the helper calls below; they are handed to the retry
        ' dialog when saving the group table fails.
        Dim nRet As Integer = 0
        Dim qRet As String = ""

        '   処理開始
        '   *******
        If bFolTmp = True Then
            ' When bFolTmp is True, a_FolDelMak runs on the qFolTmp folder before bZzc_FolTmp1;
            ' the same call runs again near the end, after bZzc_FolTmp2.
            FormUtil.a_FolDelMak(FormUtil.o0App.qFolTmp)
        End If

        ' コンバージョン作業フォルダの作成
        If ActionHelpers.bZzc_FolTmp1(oFrm, nRet, qRet) = False Then Exit Sub

        ' バージョン別のコンバージョン
        Select Case nVerOld
            ' Version 5 also returns group names and per-group insert counts through nGrpOld and
            ' qGrpOld, so bResult asks for the group table to be rebuilt and saved below.
            Case 5 : ConvertFromVersion5(oStaStr, _
                                         oStaLbl, _
                                         qFolOld, _
                                         nCntO, nCntX, nCntV, _
                                         nGrpOld, _
                                         qGrpOld)
                bResult = True
            ' Version 6 copies its group file directly in ConvertVersion6Groups, to the same
            ' GetFileName("bas", -2, 0) name the version 5 path writes below, so the rebuild is
            ' skipped.
            Case 6 : ConvertFromVersion6(oStaStr, _
                                         oStaLbl, _
                                         qFolOld, _
                                         nCntO, nCntX, nCntV)
                bResult = False
            Case Else
                ' Any version other than 5 or 6 leaves right after the folder step, without
                ' reaching bZzc_FolTmp2 or the completion message.
                Exit Sub
        End Select
        ' Status text for the final stage; Refresh repaints the strip at once because the whole
        ' conversion runs synchronously on the calling thread.
        oStaLbl.Text = "　最後のコンバージョン実行中です・・・"
        oStaStr.Refresh()

        If bResult = True Then

            ' グループの件数管理
            For nCnt1 = 1 To ActionHelpers.o1Max.GroupLimit
                ' Only slots 1 to GroupLimit are touched. Each name is replaced by the merged name
                ' from ConvertVersion5Groups, while nFilS is increased rather than replaced, so
                ' counts already held stay in the total. Example: nFilS 4 plus 10 inserted rows
                ' gives 14.
                With FormUtil.o0GrpA(nCnt1)
                    .qGrp = qGrpOld(nCnt1)
                    .nFilS += nGrpOld(nCnt1)
                End With
            Next nCnt1

            ' グループ情報の保存
            For nCnt1 = 1 To 999
                ' The saved table has exactly 999 lines, taken from o0GrpA(1) through o0GrpA(999),
                ' independent of GroupLimit.
                With FormUtil.o0GrpA(nCnt1)
                    ' Each line is nCla, qCla, qGrp and nFilS, every value followed by a tab, then
                    ' CRLF; for example class 2, an empty class name, group A and count 14 give 2,
                    ' tab, tab, A, tab, 14, tab, CRLF.
                    qStr = qStr & _
                           .nCla.ToString & vbTab & _
                           .qCla & vbTab & _
                           .qGrp & vbTab & _
                           .nFilS.ToString & vbTab & _
                           vbCrLf
                End With
            Next nCnt1
            ' Write-and-retry loop: a failed write asks the user through b_ErrRetry; a True answer
            ' writes again, otherwise the whole conversion stops, skipping bZzc_FolTmp2, the
            ' folder reset and the completion message.
            Do
                If FormUtil.b_FilDioO(FormUtil.o0App.qFolTmp & ActionHelpers.GetFileName("bas", -2, 0), _
                                      qStr, _
                                      nRet, _
                                      qRet) = False Then
                    If MessageForm.b_ErrRetry(nRet, _
                                              "データエラー", _
                                              qRet) = True Then
                        Continue Do
                    Else
                        Exit Sub
                    End If
                End If
                ' Reached only after a successful write, which ends the loop.
                Exit Do
            Loop
        End If

        ' コンバージョン作業フォルダの破棄
        If ActionHelpers.bZzc_FolTmp2(oFrm, nRet, qRet) = False Then Exit Sub

        ' Runs only when bZzc_FolTmp2 returned True; a False result exits without the completion
        ' message.
        FormUtil.a_FolDelMak(FormUtil.o0App.qFolTmp)

        ' 完了メッセージ表示
        FormUtil.q0Msg = "コンバージョンを完了しました。" & _
                vbCrLf & _
                vbCrLf & "　○ コンバージョン成功数： " & nCntO.ToString & _
                vbCrLf & "　× コンバージョン失敗数： " & nCntX.ToString & _
                vbCrLf & "　△ 一部エラー数： " & Format(nCntV, "###,###,###,###,##0") & _
                vbCrLf & _
                vbCrLf & _
                "コンバージョンは、バージョン間で整合性のとれる範囲で実行しました。" & _
                vbCrLf & _
                vbCrLf & _
                vbCrLf & _
                "なお できる限りデータ有効化のため、強制変更部分もございますので、ご理解の程お願い申しあげます。"
        FormUtil.q0Ttl = "■ コンバージョン ■"
        ' The partial-error count is formatted with digit grouping, so 1234 shows as 1,234 and 0
        ' as 0, while the success and failure counts are shown unformatted. The dialog result is
        ' discarded into n0Dmy.
        FormUtil.n0Dmy = MessageForm.n_MsgBox(1, _
                                              FormUtil.q0Msg, _
                                              FormUtil.q0Ttl, _
                                              0, _
                                              True)

    End Sub

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン5 からのコンバージョン
    '---------------------------------------------------------------------------------------
    Private Sub ConvertFromVersion5(ByRef oStaStr As ToolStrip, _
                                    ByRef oStaLbl As ToolStripStatusLabel, _
                                    ByVal qFol As String, _
                                    ByRef nRetCntO As Integer, _
                                    ByRef nRetCntX As Integer, _
                                    ByRef nRetCntV As Integer, _
                                    ByRef nRetGrpA() As Integer, _
                                    ByRef qRetGrpA() As String)

        ' ファイルの有無
        Dim bResult As Boolean = False

        ' Runs the version 5 steps in a fixed order: group names, header, masters, then each
        ' group's records. Each step's Boolean result moves nRetCntO or nRetCntX by one, and
        ' nothing stops after a failure, so a broken base file still lets group files convert.
        ' nRetGrpA and qRetGrpA are the caller's arrays indexed 1 to GroupLimit.
        Dim nGrp As Integer = 0 ' グループ番号
        Dim qGrp As String = "" ' グループ番号
        Dim qOldFil As String = "" ' コンバーション元ファイル

        ' メイン
        qOldFil = FormUtil.q_AddYen(qFol) & _
                  "kob5x" & _
                  "000" & _
                  ".mdb"
        ' Group names and the header both come from the base file built just above, whose number
        ' part is "000"; masters are looked up separately as files in the folder itself.
        If ConvertVersion5Groups(oStaStr, _
                                 oStaLbl, _
                                 qOldFil, _
                                 qRetGrpA) = True Then nRetCntO += 1 Else nRetCntX += 1
        If ConvertVersion5Header(oStaStr, _
                                 oStaLbl, _
                                 qOldFil) = True Then nRetCntO += 1 Else nRetCntX += 1
        ' Partial errors found in masters go into nRetCntV, but the step still counts as one
        ' success as long as the function returns True.
        If ConvertVersion5Masters(oStaStr, _
                                  oStaLbl, _
                                  qFol, nRetCntV) = True Then nRetCntO += 1 Else nRetCntX += 1

        ' データ
        For nGrp = 1 To ActionHelpers.o1Max.GroupLimit
            ' The group number, with "000" put in front and passed through q_StrRit with length 3,
            ' becomes the middle part of the file name, in the same place as "000" in the base
            ' file name.
            qGrp = FormUtil.q_StrRit("000" & nGrp.ToString, 3, 0)
            qOldFil = FormUtil.q_AddYen(qFol) & _
                      "kob5x" & _
                      qGrp & _
                      ".mdb"
            ' b_Dir1 reports the call's success through its return value and the file's presence
            ' through bResult; only when both are True is the group converted, so a missing group
            ' file changes no counter.
            If FormUtil.b_Dir1(qOldFil, bResult, 0, "") = True Then
                If bResult = True Then

                    ' 支援メッセージ表示
                    oStaLbl.Text = "　顧客グループ" & _
                                   nGrp.ToString & _
                                   " のコンバージョン実行中です・・・"
                    oStaStr.Refresh()

                    ' nRetGrpA(nGrp) is passed by reference, so the rows inserted for this group
                    ' accumulate directly in the caller's slot for the same group number.
                    If ConvertVersion5Records(nGrp, qOldFil, nRetCntV, nRetGrpA(nGrp)) = True Then nRetCntO += 1 Else nRetCntX += 1
                End If
            End If
        Next nGrp

    End Sub

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン6 からのコンバージョン
    '---------------------------------------------------------------------------------------
    Private Sub ConvertFromVersion6(ByRef oStaStr As ToolStrip, _
                                    ByRef oStaLbl As ToolStripStatusLabel, _
                                    ByVal qFol As String, _
                                    ByRef nRetCntO As Integer, _
                                    ByRef nRetCntX As Integer, _
                                    ByRef nRetCntV As Integer)

        ' ファイルの有無
        Dim bResult As Boolean = False

        ' Same step order and counter rules as ConvertFromVersion5, but header and masters both
        ' come from the base database, group information comes from a separate kob6x.grp file, and
        ' no per-group counts or names go back to the caller.
        Dim nGrp As Integer = 0 ' グループ番号
        Dim qGrp As String = "" ' グループ番号
        Dim qOldFil As String = "" ' コンバーション元ファイル
        Dim qOldGrp As String = "" ' コンバーション元グループファイル

        ' メイン
        qOldFil = FormUtil.q_AddYen(qFol) & _
                  "kob6x" & _
                  "000" & _
                  ".mdb"
        ' Version 6 group file, copied unchanged into the qFolTmp folder by ConvertVersion6Groups.
        qOldGrp = FormUtil.q_AddYen(qFol) & _
                  "kob6x" & _
                  ".grp"
        If ConvertVersion6Groups(oStaStr, _
                                 oStaLbl, _
                                 qOldGrp) = True Then nRetCntO += 1 Else nRetCntX += 1
        If ConvertVersion6Header(oStaStr, _
                                 oStaLbl, _
                                 qOldFil) = True Then nRetCntO += 1 Else nRetCntX += 1
        ' Masters are read from the TblMas table inside the base database, whereas version 5 reads
        ' separate master files from the folder.
        If ConvertVersion6Masters(oStaStr, _
                                  oStaLbl, _
                                  qOldFil) = True Then nRetCntO += 1 Else nRetCntX += 1

        ' データ
        For nGrp = 1 To ActionHelpers.o1Max.GroupLimit
            qGrp = FormUtil.q_StrRit("000" & nGrp.ToString, 3, 0)
            qOldFil = FormUtil.q_AddYen(qFol) & _
                      "kob6x" & _
                      qGrp & _
                      ".mdb"
            ' Same presence test as the version 5 loop: missing group files are skipped without
            ' touching any counter.
            If FormUtil.b_Dir1(qOldFil, bResult, 0, "") = True Then
                If bResult = True Then

                    ' 支援メッセージ表示
                    oStaLbl.Text = "　顧客グループ" & _
                                   nGrp.ToString & _
                                   " のコンバージョン実行中です・・・"
                    oStaStr.Refresh()

                    ' A success here means the copy pass finished; rows that failed to read or
                    ' insert are counted in nRetCntV, not in nRetCntX.
                    If ConvertVersion6Records(nGrp, qOldFil, nRetCntV) = True Then nRetCntO += 1 Else nRetCntX += 1
                End If
            End If
        Next nGrp

    End Sub

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン5 台帳データ ＴｂｌＡａｘ コンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion5Records(ByVal nGrp As Integer, _
                                            ByVal qOldFil As String, _
                                            ByRef nRetCntV As Integer, _
                                            ByRef nRetGrpS As Integer) As Boolean

        ' 戻り値
        Dim bResult As Boolean = False

        ' Copies the TblAax rows of one version 5 group file, ordered by qIdz, into the current
        ' group's file in the qFolTmp folder. New IDs continue from the last ID already in the
        ' target, and copying stops once the target's row count would exceed o1Max.nAasRowS. Rows
        ' that fail to read or insert are skipped and counted in nRetCntV, and nRetGrpS gains one
        ' per inserted row. Returns False when an open, the ID lookup, the count query or the
        ' reader throws or reports failure.
        Dim nCntRow As Integer = 0
        ' Holds the last used ID as a number; it is incremented before every insert attempt, so an
        ' insert that fails still uses up its ID and the next row gets the following one. Example:
        ' a last ID of 500 gives 501, 502 and so on.
        Dim nNewAax As Decimal = 0
        Dim qOldAax As String = ""

        Dim qNewFil As String = "" ' コンバーション先ファイル
        Dim qTblAax As String = "TblAax"

        ' SQL文
        Dim qSqlOld As String = ""

        Dim qOldStrA() As String ' 文字列項目配列
        Dim qOldDteA() As String ' 日付項目配列
        Dim qOldNumA() As String ' 数値項目配列
        Dim qOldChkA() As String ' チェック項目配列
        Dim qOldAahA() As String ' AAH 項目配列
        Dim qOldXpdA() As String ' XPD 項目配列
        Dim qOldOboA() As String ' OBO 項目配列
        Dim qOldDtxA() As String ' 最終更新日時配列

        '   処理開始
        '   *******
        qNewFil = _
            FormUtil.o0App.qFolTmp & ActionHelpers.GetFileName("bas", nGrp, 0)

        ' Both connections are created before the Try so the code after ErrorHandler can close
        ' them on every exit path, including the GoTo jumps that follow a failed open.
        Dim oOldCon As New System.Data.OleDb.OleDbConnection
        Dim oNewCon As New System.Data.OleDb.OleDbConnection
        Try
            ' SQL文の編集
            qSqlOld = "SELECT * FROM " & qTblAax & _
                      " " & "ORDER BY [qIdz];"

            ' oNewCmd serves both the row count query and, through InsertRecord, every INSERT on
            ' the target connection.
            Dim oOldCmd As New System.Data.OleDb.OleDbCommand
            Dim oNewCmd As New System.Data.OleDb.OleDbCommand
            Dim oRdr As System.Data.OleDb.OleDbDataReader = Nothing

            ' MDB接続
            If AccessDatabase.bMdb_Open(oOldCon, _
                                        qOldFil, _
                                        Mdb5Password, _
                                        0, "") = False Then GoTo ErrorHandler
            ' The target is the current group's file in the qFolTmp folder, opened with
            ' Mdb7Password rather than the version 5 password.
            If AccessDatabase.bMdb_Open(oNewCon, _
                                        qNewFil, _
                                        Mdb7Password, _
                                        0, "") = False Then GoTo ErrorHandler

            ' 最後のID 取得
            If AccessDatabase.bMdb_Idz(oNewCon, _
                                       "TblAax", _
                                       "[qIdz]", _
                                       qOldAax, _
                                       0, "") = False Then GoTo ErrorHandler
            ' The ID text returned in qOldAax becomes the starting number; every copied row is
            ' numbered upward from it.
            nNewAax = FormUtil.j_Cchg(qOldAax)

            ' レコード数 取得
            With oNewCmd
                .Connection = oNewCon
                .CommandType = CommandType.Text
                .CommandText = _
                    "SELECT COUNT([qIdz]) FROM " & "TblAax"
                ' nCntRow starts at the number of rows already in the target and grows by one per
                ' source row read, whether or not that row is copied. Example: with 10 existing
                ' rows and a limit of 100, at most 90 source rows are processed before the loop
                ' exits, and skipped rows use up part of that allowance.
                nCntRow = FormUtil.n_Cchg(.ExecuteScalar.ToString)
            End With

            ' レコードコピー
            With oOldCmd
                ' コマンド設定
                .Connection = oOldCon
                .CommandType = CommandType.Text
                .CommandText = qSqlOld

                ' レコードセット オープン
                oRdr = .ExecuteReader

                With oRdr

                    ' The arrays are re-created for every row, so no value from the previous row
                    ' can carry into the next one; slot 0 of each array is not used.
                    Do While .Read()

                        ' データ件数インクリメント
                        nCntRow = nCntRow + 1

                        ' データ件数チェック
                        If nCntRow > ActionHelpers.o1Max.nAasRowS Then
                            ' Reaching the limit ends the copy without an error; the function
                            ' still returns True.
                            Exit Do
                        Else

                            ' 1件分の配列確保
                            ReDim qOldStrA(38), _
                                  qOldDteA(27), _
                                  qOldNumA(14), _
                                  qOldChkA(14), _
                                  qOldAahA(20), _
                                  qOldXpdA(6), _
                                  qOldOboA(3), _
                                  qOldDtxA(4)
                            ' 旧台帳データ取得
                            If ReadVersion5Record(oRdr, _
                                                  qOldStrA, _
                                                  qOldDteA, _
                                                  qOldNumA, _
                                                  qOldChkA, _
                                                  qOldAahA, _
                                                  qOldXpdA, _
                                                  qOldOboA, _
                                                  qOldDtxA, _
                                                  nRetCntV) = False Then
                                ' A row that fails to read was already counted in nRetCntV by
                                ' ReadVersion5Record; the loop moves on without using up an ID.
                                Continue Do
                            Else
                                nNewAax += 1
                                ' データインサート
                                If InsertRecord(oNewCon, _
                                                oNewCmd, _
                                                nNewAax.ToString, _
                                                qOldStrA, _
                                                qOldDteA, _
                                                qOldNumA, _
                                                qOldChkA, _
                                                qOldAahA, _
                                                qOldXpdA, _
                                                qOldOboA, _
                                                qOldDtxA, _
                                                nRetCntV) = True Then
                                    ' Only a committed insert is added to the group total that
                                    ' RunConversion later adds to nFilS.
                                    nRetGrpS += 1
                                Else
                                    ' 台帳行コピーエラーの時は、読み飛ばすことにする。(従来処理に合わせる)
                                End If
                            End If
                        End If
                    Loop

                    ' レコードセット クローズ
                    .Close()

                End With

                ' コマンドクリア
                .Dispose()
                oNewCon.Dispose()

            End With

            ' MDB切断
            FormUtil.b0Dmy = AccessDatabase.bMdb_Close(oOldCon, 0, "")
            ' Close results are discarded into b0Dmy, so a failure here does not change the return
            ' value.
            FormUtil.b0Dmy = AccessDatabase.bMdb_Close(oNewCon, 0, "")

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        '   正常終了
        '   *******
        bResult = True

        '   異常終了
        '   *******
ErrorHandler:
        ' Reached both after success and after any jump; bResult stays False unless the Try ran to
        ' its end without a jump.
        oOldCon.Close() : oNewCon.Close()
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： 台帳データ インサート
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function InsertRecord( _
        ByRef oCon As System.Data.OleDb.OleDbConnection, _
        ByRef oCmd As System.Data.OleDb.OleDbCommand, _
        ByVal qIdz As String, _
        ByVal qStrA() As String, _
        ByVal qDteA() As String, _
        ByVal qNumA() As String, _
        ByVal qChkA() As String, _
        ByVal qAahA() As String, _
        ByVal qXpdA() As String, _
        ByVal qOboA() As String, _
        ByVal qDtxA() As String, _
        ByRef nRetCntV As Integer) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        'レコード更新
        Dim qSql As String = ""
        ' Inserts one record into TblAax inside its own transaction, so a failure rolls back only
        ' that row. Any exception, including a CDbl or CBool conversion error while parameters are
        ' added, counts one partial error and returns False, and the callers then move on to the
        ' next row.
        Dim oTra As System.Data.OleDb.OleDbTransaction = Nothing

        '   処理開始
        '   *******
        Try

            ' The same command object is reused for every row, so connection, transaction and text
            ' are reassigned on each call and the parameters are cleared in
            ' AddRecordInsertParameters.
            With oCmd

                ' コマンド設定
                .Connection = oCon
                ' トランザクション開始
                oTra = oCon.BeginTransaction
                ' OleDb requires a command on a connection with a pending local transaction to
                ' carry that transaction, so it is attached before the command runs.
                .Transaction = oTra
                .CommandType = CommandType.Text

                ' SQL文の編集
                qSql = _
                        BuildRecordInsertSql( _
                            qIdz, _
                            qStrA, _
                            qDteA, _
                            qNumA, _
                            qChkA, _
                            qAahA, _
                            qXpdA, _
                            qOboA, _
                            qDtxA)
                ' The statement text and the parameter values come from two separate functions
                ' whose column and value orders must match one to one, because OleDb binds the "?"
                ' placeholders by position, not by name.
                .CommandText = _
                    "INSERT INTO " & _
                    "TblAax" & qSql & ";"
                AddRecordInsertParameters( _
                    oCmd, _
                    qIdz, _
                    qStrA, _
                    qDteA, _
                    qNumA, _
                    qChkA, _
                    qAahA, _
                    qXpdA, _
                    qOboA, _
                    qDtxA)
                ' レコード挿入
                .ExecuteNonQuery()

                ' トランザクション完了
                oTra.Commit()

            End With
        Catch oExc As Exception

            ' 一部エラーカウンタインクリメント
            nRetCntV += 1
            ' 一部エラー時は、読み飛ばし
            GoTo ErrorHandler

        End Try

        '   正常終了
        '   *******
        bResult = True

' oTra is still Nothing if BeginTransaction itself failed; the inner Try swallows that error and
' any rollback error, so the function still returns False.
ErrorHandler:

        ' レコード挿入エラーのとき
        Try
            ' トランザクション中止
            If bResult = False Then oTra.Rollback()
        Catch oExc As Exception
        End Try

        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン5 台帳データ 1件分の取得
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ReadVersion5Record( _
        ByVal oRdr As System.Data.OleDb.OleDbDataReader, _
        ByRef qRetStrA() As String, _
        ByRef qRetDteA() As String, _
        ByRef qRetNumA() As String, _
        ByRef qRetChkA() As String, _
        ByRef qRetAahA() As String, _
        ByRef qRetXpdA() As String, _
        ByRef qRetOboA() As String, _
        ByRef qRetDtxA() As String, _
        ByRef nRetCntV As Integer) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim nCnt1 As Integer = 0 ' ループカウンタ

        '   処理開始
        '   *******
        Try

            ' 文字列項目1ケース分の取得
            qRetStrA(1) = oRdr("qStr01").ToString.TrimEnd()
            ' Fills the caller's arrays from the current reader row, by column name, into fixed
            ' slots that AddRecordInsertParameters reads later. Text columns go through ToString,
            ' so a null text value becomes an empty string, whereas date, number, check and count
            ' columns are assigned directly, and a null there raises a conversion error that skips
            ' the whole row and counts one partial error.
            qRetStrA(2) = oRdr("qStr02").ToString.TrimEnd()
            qRetStrA(3) = oRdr("qStr03").ToString.TrimEnd()
            qRetStrA(4) = oRdr("qStr04").ToString.TrimEnd()
            qRetStrA(5) = oRdr("qStr05").ToString.TrimEnd()
            qRetStrA(6) = oRdr("qStr06").ToString.TrimEnd()
            qRetStrA(7) = oRdr("qStr07").ToString.TrimEnd()
            qRetStrA(8) = oRdr("qStr08").ToString.TrimEnd()
            qRetStrA(9) = oRdr("qStr09").ToString.TrimEnd()
            qRetStrA(10) = oRdr("qStr10").ToString.TrimEnd()
            qRetStrA(11) = oRdr("qStr11").ToString.TrimEnd()
            qRetStrA(12) = oRdr("qStr12").ToString.TrimEnd()
            qRetStrA(13) = oRdr("qStr13").ToString.TrimEnd()
            qRetStrA(14) = oRdr("qStr14").ToString.TrimEnd()
            qRetStrA(15) = oRdr("qStr15").ToString.TrimEnd()
            qRetStrA(16) = oRdr("qStr16").ToString.TrimEnd()
            qRetStrA(17) = oRdr("qStr17").ToString.TrimEnd()
            qRetStrA(18) = oRdr("qStr18").ToString.TrimEnd()
            qRetStrA(19) = oRdr("qStr19").ToString.TrimEnd()
            qRetStrA(20) = oRdr("qStr20").ToString.TrimEnd()
            qRetStrA(21) = oRdr("qStr21").ToString.TrimEnd()
            qRetStrA(22) = oRdr("qStr22").ToString.TrimEnd()
            qRetStrA(23) = oRdr("qStr23").ToString.TrimEnd()
            qRetStrA(24) = oRdr("qStr24").ToString.TrimEnd()
            qRetStrA(25) = oRdr("qStr25").ToString.TrimEnd()
            qRetStrA(26) = oRdr("qStr26").ToString.TrimEnd()
            qRetStrA(27) = oRdr("qStr27").ToString.TrimEnd()
            qRetStrA(28) = oRdr("qStr28").ToString.TrimEnd()
            qRetStrA(29) = oRdr("qStr29").ToString.TrimEnd()
            qRetStrA(30) = oRdr("qStr30").ToString.TrimEnd()
            qRetStrA(31) = oRdr("qStr31").ToString.TrimEnd()
            qRetStrA(32) = oRdr("qStr32").ToString.TrimEnd()
            qRetStrA(33) = oRdr("qStr33").ToString.TrimEnd()
            qRetStrA(34) = oRdr("qStr34").ToString.TrimEnd()
            qRetStrA(35) = oRdr("qStr35").ToString.TrimEnd()
            qRetStrA(36) = oRdr("qStr36").ToString.TrimEnd()
            ' Slot 37 holds the combined text column qClpStr; slot 38 exists in the array but is
            ' not filled.
            qRetStrA(37) = oRdr("qClpStr").ToString.TrimEnd()

            ' 日付項目1ケース分の取得
            qRetDteA(1) = oRdr("nDte01")
            qRetDteA(2) = oRdr("nDte02")
            qRetDteA(3) = oRdr("nDte03")
            qRetDteA(4) = oRdr("nDte04")
            qRetDteA(5) = oRdr("nDte05")
            qRetDteA(6) = oRdr("nDte06")
            qRetDteA(7) = oRdr("nDte07")
            qRetDteA(8) = oRdr("nDte08")
            qRetDteA(9) = oRdr("nDte09")
            qRetDteA(10) = oRdr("nDte10")
            qRetDteA(11) = oRdr("nDte11")
            qRetDteA(12) = oRdr("nDte12")
            ' 日付項目1ケース分の編集
            For nCnt1 = 1 To 12
                ' Slots 13 to 24 hold q_Dte's text for the raw values in slots 1 to 12: slot 13
                ' comes from slot 1, slot 14 from slot 2, and so on.
                qRetDteA(12 + nCnt1) = _
                    FormUtil.q_Dte( _
                        FormUtil.n_Cchg(qRetDteA(nCnt1)), False, 11)
                ' Slot 25 collects those 12 texts, each followed by CRLF, and is written to
                ' qClpDte; it starts as Nothing after the ReDim, which string concatenation treats
                ' as empty.
                qRetDteA(25) &= _
                    qRetDteA(12 + nCnt1) & vbCrLf
            Next nCnt1
            qRetDteA(26) = ""

            ' 数値項目1ケース分の取得
            qRetNumA(1) = oRdr("dNum01")
            qRetNumA(2) = oRdr("dNum02")
            qRetNumA(3) = oRdr("dNum03")
            qRetNumA(4) = oRdr("dNum04")
            qRetNumA(5) = oRdr("dNum05")
            qRetNumA(6) = oRdr("dNum06")
            qRetNumA(7) = oRdr("dNum07")
            qRetNumA(8) = oRdr("dNum08")
            qRetNumA(9) = oRdr("dNum09")
            qRetNumA(10) = oRdr("dNum10")
            qRetNumA(11) = oRdr("dNum11")
            qRetNumA(12) = oRdr("dNum12")
            ' Slot 13 of the number and check arrays holds the combined column and is written as
            ' text, while slots 1 to 12 are converted back with CDbl or CBool at insert time.
            qRetNumA(13) = oRdr("qClpNum")

            ' チェック項目1ケース分の取得
            qRetChkA(1) = oRdr("bChk01")
            qRetChkA(2) = oRdr("bChk02")
            qRetChkA(3) = oRdr("bChk03")
            qRetChkA(4) = oRdr("bChk04")
            qRetChkA(5) = oRdr("bChk05")
            qRetChkA(6) = oRdr("bChk06")
            qRetChkA(7) = oRdr("bChk07")
            qRetChkA(8) = oRdr("bChk08")
            qRetChkA(9) = oRdr("bChk09")
            qRetChkA(10) = oRdr("bChk10")
            qRetChkA(11) = oRdr("bChk11")
            qRetChkA(12) = oRdr("bChk12")
            qRetChkA(13) = oRdr("qClpChk")

            ' レコードXPD項目
            qRetXpdA(1) = oRdr("nXpdRowS")
            ' XPD slot 1 is the row count, later converted with CDbl; slots 2 to 5 are text
            ' columns written unchanged.
            qRetXpdA(2) = oRdr("qClpXpdStr").ToString.TrimEnd()
            qRetXpdA(3) = oRdr("qClpXpdDte").ToString.TrimEnd()
            qRetXpdA(4) = oRdr("qClpXpdNum").ToString.TrimEnd()
            qRetXpdA(5) = oRdr("qClpXpdChk").ToString.TrimEnd()

            ' レコードAAH項目
            qRetAahA(1) = oRdr("nAahRowS")
            qRetAahA(2) = oRdr("nAahChkS")
            qRetAahA(3) = oRdr("nAahDteLast")
            ' The version 5 column dAahNum2 fills slot 4, which is written to dAahSum in the
            ' target table.
            qRetAahA(4) = oRdr("dAahNum2")
            ' Slots 5 to 10 are left empty; slots 11 to 18 are the eight text columns written to
            ' qClpAahChk through qClpAahSum in that order.
            qRetAahA(11) = oRdr("qClpAahChk").ToString.TrimEnd()
            qRetAahA(12) = oRdr("qClpAahDte").ToString.TrimEnd()
            qRetAahA(13) = oRdr("qClpAahStr1").ToString.TrimEnd()
            qRetAahA(14) = oRdr("qClpAahStr2").ToString.TrimEnd()
            qRetAahA(15) = oRdr("qClpAahStr3").ToString.TrimEnd()
            qRetAahA(16) = oRdr("qClpAahStr4").ToString.TrimEnd()
            qRetAahA(17) = oRdr("qClpAahNum1").ToString.TrimEnd()
            qRetAahA(18) = oRdr("qClpAahNum2").ToString.TrimEnd()
            qRetAahA(19) = oRdr("qAahX").ToString.TrimEnd()

            ' レコードOBO項目
            qRetOboA(1) = oRdr("qClpOboNor").ToString.TrimEnd()
            ' The two version 5 OBO columns, qClpOboNor and qClpOboCld, land in the slots that are
            ' written to qClpObo1 and qClpObo2.
            qRetOboA(2) = oRdr("qClpOboCld").ToString.TrimEnd()

            ' レコード最終更新日時
            qRetDtxA(1) = oRdr("nUpdDte")
            qRetDtxA(2) = oRdr("nUpdTme")
            ' Slot 3 is the formatted text of the update date and goes to qUpdDte; slots 1 and 2
            ' stay as numeric text for nUpdDte and nUpdTme.
            qRetDtxA(3) = FormUtil.q_Dte(FormUtil.n_Cchg(qRetDtxA(1)), False, 11)

        Catch oExc As Exception
            ' 一部エラーカウンタインクリメント
            nRetCntV += 1
            ' 一部エラー時は、読み飛ばし
            GoTo ErrorHandler
        End Try

        '   正常終了
        '   *******
        bResult = True

        '   異常終了
        '   *******
ErrorHandler:
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン5 グループコンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion5Groups(ByRef oStaStr As ToolStrip, _
                                           ByRef oStaLbl As ToolStripStatusLabel, _
                                           ByVal qOldFil As String, _
                                           ByRef qRetGrpA() As String) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim nCnt As Integer = 0
        ' Fills qRetGrpA(1..GroupLimit) with the current group names, then overlays them with the
        ' names stored in the version 5 base file. The current names are filled even when the old
        ' file cannot be read; the function then returns False.
        Dim nGrp As Integer = 0

        ' SQL文
        Dim qSql As String = ""
        ' Reads a single value, qClpGrpNme, from the TblIni row whose qIdz equals the fixed key in
        ' the query; if no row matches, qGrpNme stays empty and only the current names are
        ' returned.
        Dim qTbl As String = "TblIni"

        ' MDB項目
        Dim qGrpNme As String = ""

        Dim oCon As System.Data.OleDb.OleDbConnection
        Dim oCmd As System.Data.OleDb.OleDbCommand
        Dim oRdr As System.Data.OleDb.OleDbDataReader = Nothing

        ' a_ClpAryRow resizes and fills this array; entries 1 to nCnt are read afterward.
        Dim qClpA(0) As String

        '   処理開始
        '   *******
        ' 支援者メッセージ
        oStaLbl.Text = "　グループのコンバージョン実行中です・・・"
        oStaStr.Refresh()

        Try
            ' SQL文の編集
            qSql = _
                "SELECT " & "[qClpGrpNme] " & _
                "FROM " & qTbl & " " & _
                "WHERE " & "[qIdz]='1000000000000000'" & _
                ";"

            ' 必要なデータを取得
            oCon = New System.Data.OleDb.OleDbConnection
            ' The status label has already changed before the Try, so it shows this step even when
            ' the base file cannot be opened.
            oCmd = New System.Data.OleDb.OleDbCommand
            ' MDB接続
            If AccessDatabase.bMdb_Open(oCon, _
                                        qOldFil, _
                                        Mdb5Password, _
                                        0, "") = False Then GoTo ErrorHandler

            With oCmd
                ' コマンド設定
                .Connection = oCon
                ' SQL実行
                .CommandText = qSql
                .CommandType = CommandType.Text

                ' レコードセット オープン
                oRdr = .ExecuteReader()

                ' Only the first matching row is read; any further rows with the same key are
                ' ignored.
                With oRdr
                    ' レコード抽出
                    If .Read() = True Then
                        ' グループ名取り出し
                        qGrpNme = .Item("qClpGrpNme").ToString
                    End If
                    ' レコードセット クローズ
                    .Close()
                End With

                ' コマンドクリア
                .Dispose()

            End With

            ' MDB切断
            If AccessDatabase.bMdb_Close(oCon, 0, "") = False Then GoTo ErrorHandler

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        ' 関数の戻り値
        bResult = True

ErrorHandler:

        ' 既存の台帳グループのリストアップ
        For nGrp = 1 To ActionHelpers.o1Max.GroupLimit
            ' This runs on every path, success or failure, so the caller's slots 1 to GroupLimit
            ' are refreshed whatever happened above.
            With FormUtil.o0GrpA(nGrp)
                qRetGrpA(nGrp) = .qGrp
            End With
        Next nGrp

        ' グループ情報の取り出し
        If qGrpNme <> "" Then

            ' 該当グループの項目編集
            FormUtil.a_ClpAryRow(qGrpNme, nCnt, qClpA)
            ' a_ClpAryRow signals an unusable list with -1, and the current names then stay.
            ' Example: two old names with GroupLimit 10 replace slots 1 and 2 and leave slots 3 to
            ' 10 as they were.
            If nCnt <> -1 Then
                For nGrp = 1 To nCnt
                    ' Old names beyond GroupLimit are dropped.
                    If nGrp > ActionHelpers.o1Max.GroupLimit Then
                        Exit For
                    Else
                        qRetGrpA(nGrp) = qClpA(nGrp)
                    End If
                Next nGrp
            End If
        End If

        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン5 項目コンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion5Header(ByRef oStaStr As ToolStrip, _
                                           ByRef oStaLbl As ToolStripStatusLabel, _
                                           ByVal qOldFil As String) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim nCnt1 As Integer = 0 ' ループカウンタ
        ' Builds the current header settings from the version 5 TblHed row with the fixed qIdz and
        ' nCla 1. Version 5 packs most settings as a list in one column; each list is split with
        ' a_ClpAryRow and spread by position into separate fields, starting from the current
        ' AaxRecordLoader.Header. The result replaces Header only after SaveFile succeeds.
        Dim nCnt As Integer = 0

        ' SQL文
        Dim qStr As String = ""
        Dim qTbh As String = "TblHed"

        Dim qClpA(0) As String

        ' If no TblHed row matches, oHed keeps this new instance, and that instance is what
        ' SaveFile writes.
        Dim oHed As New AaxRecordLoader.HedStr ' 新規生成

        Dim oCon As System.Data.OleDb.OleDbConnection
        Dim oCmd As System.Data.OleDb.OleDbCommand
        Dim oRdr As System.Data.OleDb.OleDbDataReader

        '   処理開始
        '   *******
        ' 支援者メッセージ
        oStaLbl.Text = "　項目のコンバージョン実行中です・・・"
        oStaStr.Refresh()

        Try
            ' 必要なデータを取得
            oCon = New System.Data.OleDb.OleDbConnection()
            oCmd = New System.Data.OleDb.OleDbCommand()
            oRdr = Nothing

            ' MDB接続
            If AccessDatabase.bMdb_Open(oCon, _
                                        qOldFil, _
                                        Mdb5Password, _
                                        0, "") = False Then GoTo ErrorHandler

            ' The reader and command are closed inside the Try; an exception before that jumps
            ' past the save, so a partly filled header is not written.
            With oCmd
                ' コマンド設定
                .Connection = oCon
                .CommandType = CommandType.Text
                ' 必要なデータのみ抽出
                qStr = "SELECT * FROM " & qTbh & _
                       " WHERE " & "[qIdz]='1000000000000000' AND " & "[nCla]=1" & _
                       ";"
                ' SQL実行
                .CommandText = qStr

                ' レコードセット オープン
                oRdr = .ExecuteReader()

                With oRdr
                    ' レコード抽出
                    If .Read() = True Then

                        ' 現在の項目情報を基にする
                        oHed = AaxRecordLoader.Header

                        ' 文字列項目
                        oHed.qClpStrUse = .Item("qClpAas1")
                        ' Version 5 column names differ from the fields: qClpAas1 feeds the string
                        ' use list, qClpHed1 the string names and qClpIme the string IME settings.
                        oHed.qClpStrNme = .Item("qClpHed1")
                        oHed.qClpStrIme = .Item("qClpIme")

                        ' 日付・数値・チェック 利用項目
                        FormUtil.a_ClpAryRow(.Item("qClpAas2"), nCnt, qClpA)
                        ' The three lists are emptied before appending, so positions 1 to 12
                        ' become date lines, 13 to 24 number lines and 25 to 36 check lines, each
                        ' ending in CRLF; positions beyond 36 are ignored. Example: entry 14
                        ' becomes the second line of qClpNumUse.
                        oHed.qClpDteUse = ""
                        oHed.qClpNumUse = ""
                        oHed.qClpChkUse = ""
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 1 To 12 ' 日付項目
                                    oHed.qClpDteUse &= qClpA(nCnt1) & vbCrLf
                                Case 13 To 24  ' 数値項目
                                    oHed.qClpNumUse &= qClpA(nCnt1) & vbCrLf
                                Case 25 To 36  ' チェック項目
                                    oHed.qClpChkUse &= qClpA(nCnt1) & vbCrLf
                                Case Else
                            End Select
                        Next nCnt1

                        ' 日付・数値・チェック 項目名
                        FormUtil.a_ClpAryRow(.Item("qClpHed2"), nCnt, qClpA)
                        ' The names use the same 12, 12, 12 split as the use lists above, so
                        ' position 25 becomes the first check name.
                        oHed.ClipboardDateName = ""
                        oHed.ClipboardAmountName = ""
                        oHed.ClipboardFlagName = ""
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 1 To 12 ' 日付項目
                                    oHed.ClipboardDateName &= qClpA(nCnt1) & vbCrLf
                                Case 13 To 24  ' 数値項目
                                    oHed.ClipboardAmountName &= qClpA(nCnt1) & vbCrLf
                                Case 25 To 36  ' チェック項目
                                    oHed.ClipboardFlagName &= qClpA(nCnt1) & vbCrLf
                                Case Else
                            End Select
                        Next nCnt1

                        ' 数値半角整数
                        FormUtil.a_ClpAryRow(.Item("qClpNumKta"), nCnt, qClpA)
                        ' Each kind entry is reduced by q_StrRit with length 1 and then passed to
                        ' StrConv with vbNarrow, which turns full-width characters into half-width
                        ' ones, so a full-width digit is stored as the ordinary digit.
                        oHed.ClipboardAmountKind = ""
                        For nCnt1 = 1 To nCnt
                            oHed.ClipboardAmountKind &= _
                                StrConv(FormUtil.q_StrRit(qClpA(nCnt1), 1, 0), vbNarrow) & vbCrLf
                        Next nCnt1

                        ' 数値カンマ
                        oHed.ClipboardAmountComma = .Item("qClpNumCma")

                        ' 補足 表示
                        FormUtil.a_ClpAryRow(.Item("qClpAahDsp"), nCnt, qClpA)
                        ' Positions 1 to 8 map to the eight summary display flags through b_Cchg;
                        ' extra positions are ignored and missing ones leave the values taken from
                        ' the current header.
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 1
                                    oHed.bUseAahChk = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 2
                                    oHed.bUseAahDte = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 3
                                    oHed.bUseAahStr1 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 4
                                    oHed.bUseAahStr2 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 5
                                    oHed.bUseAahStr3 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 6
                                    oHed.bUseAahStr4 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 7
                                    oHed.bUseAahNum = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 8
                                    oHed.bUseAahSum = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case Else
                            End Select
                        Next nCnt1

                        ' 補足 項目名
                        FormUtil.a_ClpAryRow(.Item("qClpAahHed"), nCnt, qClpA)
                        ' The summary captions follow the same 1 to 8 position order as the
                        ' display flags.
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 1
                                    oHed.SummaryFlag = qClpA(nCnt1)
                                Case 2
                                    oHed.SummaryDate = qClpA(nCnt1)
                                Case 3
                                    oHed.SummaryText1 = qClpA(nCnt1)
                                Case 4
                                    oHed.SummaryText2 = qClpA(nCnt1)
                                Case 5
                                    oHed.SummaryText3 = qClpA(nCnt1)
                                Case 6
                                    oHed.SummaryText4 = qClpA(nCnt1)
                                Case 7
                                    oHed.SummaryAmount = qClpA(nCnt1)
                                Case 8
                                    oHed.SummaryTotalText = qClpA(nCnt1)
                                Case Else
                            End Select
                        Next nCnt1

                        ' 補足 IME
                        FormUtil.a_ClpAryRow(.Item("qClpAahIme"), nCnt, qClpA)
                        ' Only positions 3 to 6, the four text summaries, carry an IME setting;
                        ' other positions in the list are ignored.
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 3
                                    oHed.bImeAahStr1 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 4
                                    oHed.bImeAahStr2 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 5
                                    oHed.bImeAahStr3 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 6
                                    oHed.bImeAahStr4 = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case Else
                            End Select
                        Next nCnt1

                        ' 補足 半角整数
                        FormUtil.a_ClpAryRow(.Item("qClpAahKta"), nCnt, qClpA)
                        ' Only positions 7 and 8, amount and total, carry kind settings; each
                        ' value gets the same one-character narrowing as the number kinds above
                        ' before n_Cchg.
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 7
                                    oHed.SummaryAmountKind = FormUtil.n_Cchg(StrConv(FormUtil.q_StrRit(qClpA(nCnt1), 1, 0), vbNarrow))
                                Case 8
                                    oHed.SummaryTotalKind = FormUtil.n_Cchg(StrConv(FormUtil.q_StrRit(qClpA(nCnt1), 1, 0), vbNarrow))
                                Case Else
                            End Select
                        Next nCnt1

                        ' 補足 カンマ
                        FormUtil.a_ClpAryRow(.Item("qClpAahCma"), nCnt, qClpA)
                        ' Positions 7 and 8 again, this time for the comma flags of amount and
                        ' total.
                        For nCnt1 = 1 To nCnt
                            Select Case (nCnt1)
                                Case 7
                                    oHed.SummaryAmountComma = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case 8
                                    oHed.SummaryTotalComma = FormUtil.b_Cchg(qClpA(nCnt1))
                                Case Else
                            End Select
                        Next nCnt1

                    End If
                    ' レコードセット クローズ
                    .Close()

                End With
                ' コマンドクリア
                .Dispose()
                oCmd = Nothing

            End With

            ' MDB切断
            If AccessDatabase.bMdb_Close(oCon, 0, "") = False Then GoTo ErrorHandler

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        ' ファイル編集
        If AaxRecordLoader.SaveFile("hed", oHed, True, Nothing) = True Then
            ' Header is replaced only after the file is saved, so a save failure leaves the loaded
            ' header as it was and the step returns False.
            AaxRecordLoader.Header = oHed
            ' 関数の戻り値
            bResult = True
        End If

        '   異常終了
        '   *******
ErrorHandler:
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン5 マスターデータコンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion5Masters(ByVal oStaStr As ToolStrip, _
                                            ByRef oStaLbl As ToolStripStatusLabel, _
                                            ByVal qFol As String, _
                                            ByRef nRetCntV As Integer) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim nCnt1 As Integer = 0 ' ループカウンタ
        Dim nCnt2 As Integer = 0 ' ループカウンタ

        ' Collects every master file in the source folder, groups their contents by kind (1001 to
        ' 1036 into qMasT, 2001 to 2004 into qMasK), then saves each of the 40 kinds once through
        ' AaxRecordLoader.MasterData. Files of one kind from several old classes are joined in
        ' sorted file order with a marker line naming the old class. Unparseable files and failed
        ' saves add to nRetCntV; a failed folder search or any exception returns False.
        Dim nFil As Integer = 0
        Dim nCla As Integer = 0
        Dim nKnd As Integer = 0
        Dim nMas As Integer = 0
        Dim nRow As Integer = 0
        Dim nCol As Integer = 0

        Dim qClp As String = "" ' クリップボード形式データ
        Dim qExt As String = "" ' 個々の拡張子
        Dim qClpA(0) As String
        Dim qColA(0) As String
        ' Indexes 1 to 36 are used, one per kind 1001 to 1036; index 0 stays empty.
        Dim qMasT(37) As String
        ' Indexes 1 to 4 are used, one per kind 2001 to 2004.
        Dim qMasK(5) As String

        '   処理開始
        '   *******
        ' 支援者メッセージ
        oStaLbl.Text = "　マスターのコンバージョン実行中です・・・"
        oStaStr.Refresh()

        ' 同一ディレクトリ内のマスターファイルを「*.msx」で検索
        If FormUtil.b_Dir3(FormUtil.q_AddYen(qFol) & "*" & MasterFileExtension, _
                           nFil, _
                           qClpA, _
                           0, "") = False Then GoTo ErrorHandler

        ' ファイルのソート
        FormUtil.a_Srt(2, qClpA)
        Try

            ' 取得件数分ループ ※ソート順に内容が追加されていく
            For nCnt1 = 1 To nFil

                ' マスターファイルのデータ編集
                If FormUtil.b_FilDiv(qClpA(nCnt1), "", qExt, "", "", 0, "") = True Then
                    ' クリップボードデータ編集
                    qClp = ReadMasterFile(qClpA(nCnt1), 0, "")
                    ' One trailing CRLF, if present, is cut before the text is checked and
                    ' appended.
                    If FormUtil.q_StrRit(qClp, 2, 0) = vbCrLf Then
                        qClp = FormUtil.q_StrLft(qClp, _
                                                 qClp.Length - 2, 0)
                    End If
                    ' The split rows go to the scratch array q0DmyA; only the row count matters
                    ' here, with -1 meaning the file text could not be parsed.
                    FormUtil.a_ClpAryRow(qClp, nRow, FormUtil.q0DmyA)
                    ' An unparseable file counts as one partial error and its content is dropped;
                    ' the other files still go on.
                    If nRow = -1 Then
                        nRetCntV += 1
                    Else
                        ' 種類 ＆ クラス の取得
                        nKnd = FormUtil.n_Cchg(FormUtil.q_StrMid(qExt, 7, 4, 0))
                        ' Kind is read from characters 7 to 10 of the extension part and class
                        ' from characters 11 to 12. Example: kind 1005 with class 2 puts the text
                        ' into qMasT(5), and kind 2003 into qMasK(3).
                        nCla = FormUtil.n_Cchg(FormUtil.q_StrMid(qExt, 11, 2, 0))

                        ' 種類別マスターデータの編集
                        Select Case nKnd
                            ' A later file of the same kind is preceded by CRLF, a tab and the
                            ' old-class marker, so the pieces stay on separate lines. Kinds
                            ' outside both ranges are dropped without counting an error.
                            Case 1001 To 1036
                                nMas = nKnd - 1000
                                If qMasT(nMas) <> "" Then
                                    qMasT(nMas) &= vbCrLf & vbTab & "▼旧クラス" & nCla.ToString & vbCrLf
                                End If
                                qMasT(nMas) &= qClp
                            Case 2001 To 2004
                                nMas = nKnd - 2000
                                If qMasK(nMas) <> "" Then
                                    qMasK(nMas) &= vbCrLf & vbTab & "▼旧クラス" & nCla.ToString & vbCrLf
                                End If
                                qMasK(nMas) &= qClp
                        End Select
                    End If
                End If
            Next nCnt1

            ' マスターの初期化
            ActionHelpers.ResetMasterState()
            ' ResetMasterState runs once, before the first kind. The jump below makes the loop
            ' cover 1001 to 1036 and then 2001 to 2004, 40 kinds in all, skipping 1037 to 2000.
            For nKnd = 1001 To 2004

                ' 種別1036の次は2001から処理する
                If nKnd = 1036 + 1 Then nKnd = 2001

                ' クリップボードデータ編集
                Select Case nKnd
                    Case 1001 To 1036
                        qClp = qMasT(nKnd - 1000)
                    Case 2001 To 2004
                        qClp = qMasK(nKnd - 2000)
                    Case Else
                End Select
                ' Each row is split into columns and rebuilt from column 2 onward, each column
                ' followed by a tab and each row by CRLF, so the first column is dropped. When the
                ' row count is 0 or -1 the loop body does not run and the kind is saved with an
                ' empty clipboard.
                FormUtil.a_ClpAryRow(qClp, nRow, qColA)
                qClp = ""
                For nCnt1 = 1 To nRow
                    FormUtil.a_ClpAryCol(qColA(nCnt1), nCol, qClpA)
                    For nCnt2 = 2 To nCol
                        qClp &= qClpA(nCnt2) & vbTab
                    Next nCnt2
                    qClp &= vbCrLf
                Next nCnt1

                ' マスター情報の設定
                With AaxRecordLoader.MasterData
                    ' MasterData carries the kind, row count and rebuilt text to SaveFile, which
                    ' is called with Nothing as its data argument.
                    .Kind = nKnd
                    .nRowS = nRow
                    .Clipboard = qClp
                End With

                ' マスター保存
                If AaxRecordLoader.SaveFile("mas", Nothing, True, Nothing) = False Then
                    ' A failed save for one kind counts as a partial error and the loop continues
                    ' with the next kind.
                    nRetCntV += 1
                End If

            Next nKnd

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        ' 関数の戻り値
        bResult = True

        '   異常終了
        '   *******
ErrorHandler:
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン6 台帳データ ＴｂｌＡａｘ コンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion6Records(ByVal nGrp As Integer, _
                                            ByVal qOldFil As String, _
                                            ByRef nRetCntV As Integer) As Boolean

        ' 戻り値
        Dim bResult As Boolean = False

        ' Same copy loop, ID numbering, row limit and cleanup as ConvertVersion5Records, but rows
        ' are read with ReadVersion6Record and the version 6 password, and no per-group insert
        ' count is kept; InsertRecord failures appear only in nRetCntV.
        Dim nCntRow As Integer = 0
        Dim nNewAax As Decimal = 0
        Dim qOldAax As String = ""

        Dim qNewFil As String = "" ' コンバーション先ファイル
        Dim qTblAax As String = "TblAax"

        ' SQL文
        Dim qSqlOld As String = ""

        Dim qOldStrA() As String ' 文字列項目配列
        Dim qOldDteA() As String ' 日付項目配列
        Dim qOldNumA() As String ' 数値項目配列
        Dim qOldChkA() As String ' チェック項目配列
        Dim qOldAahA() As String ' AAH 項目配列
        Dim qOldXpdA() As String ' XPD 項目配列
        Dim qOldOboA() As String ' OBO 項目配列
        Dim qOldDtxA() As String ' 最終更新日時配列

        '   処理開始
        '   *******
        qNewFil = _
            FormUtil.o0App.qFolTmp & ActionHelpers.GetFileName("bas", nGrp, 0)

        Dim oOldCon As New System.Data.OleDb.OleDbConnection
        Dim oNewCon As New System.Data.OleDb.OleDbConnection
        Try
            ' SQL文の編集
            qSqlOld = "SELECT * FROM " & qTblAax & _
                      " " & "ORDER BY [qIdz];"

            Dim oOldCmd As New System.Data.OleDb.OleDbCommand
            Dim oNewCmd As New System.Data.OleDb.OleDbCommand
            Dim oRdr As System.Data.OleDb.OleDbDataReader = Nothing

            ' MDB接続
            If AccessDatabase.bMdb_Open(oOldCon, _
                                        qOldFil, _
                                        Mdb6Password, _
                                        0, "") = False Then GoTo ErrorHandler
            If AccessDatabase.bMdb_Open(oNewCon, _
                                        qNewFil, _
                                        Mdb7Password, _
                                        0, "") = False Then GoTo ErrorHandler

            ' 最後のID 取得
            If AccessDatabase.bMdb_Idz(oNewCon, _
                                       "TblAax", _
                                       "[qIdz]", _
                                       qOldAax, _
                                       0, "") = False Then GoTo ErrorHandler
            ' Numbering continues from the last target ID exactly as in the version 5 copy.
            nNewAax = FormUtil.j_Cchg(qOldAax)

            ' レコード数 取得
            With oNewCmd
                .Connection = oNewCon
                .CommandType = CommandType.Text
                .CommandText = _
                    "SELECT COUNT([qIdz]) FROM " & "TblAax"
                ' Existing target rows count toward o1Max.nAasRowS the same way as in the version
                ' 5 copy.
                nCntRow = FormUtil.n_Cchg(.ExecuteScalar.ToString)
            End With

            ' レコードコピー
            With oOldCmd
                ' コマンド設定
                .Connection = oOldCon
                .CommandType = CommandType.Text
                .CommandText = qSqlOld

                ' レコードセット オープン
                oRdr = .ExecuteReader

                With oRdr

                    Do While .Read()

                        ' データ件数インクリメント
                        nCntRow = nCntRow + 1

                        ' データ件数チェック
                        If nCntRow > ActionHelpers.o1Max.nAasRowS Then
                            Exit Do
                        Else

                            ' 1件分の配列確保
                            ReDim qOldStrA(38), _
                                  qOldDteA(27), _
                                  qOldNumA(14), _
                                  qOldChkA(14), _
                                  qOldAahA(20), _
                                  qOldXpdA(6), _
                                  qOldOboA(3), _
                                  qOldDtxA(4)
                            ' 旧台帳データ取得
                            If ReadVersion6Record(oRdr, _
                                                  qOldStrA, _
                                                  qOldDteA, _
                                                  qOldNumA, _
                                                  qOldChkA, _
                                                  qOldAahA, _
                                                  qOldXpdA, _
                                                  qOldOboA, _
                                                  qOldDtxA, _
                                                  nRetCntV) = False Then
                                ' A failed read was already counted by ReadVersion6Record; the ID
                                ' counter is not advanced.
                                Continue Do
                            Else
                                nNewAax += 1
                                ' データインサート
                                FormUtil.b0Dmy = InsertRecord(oNewCon, _
                                                              oNewCmd, _
                                                              nNewAax.ToString, _
                                                              qOldStrA, _
                                                              qOldDteA, _
                                                              qOldNumA, _
                                                              qOldChkA, _
                                                              qOldAahA, _
                                                              qOldXpdA, _
                                                              qOldOboA, _
                                                              qOldDtxA, _
                                                              nRetCntV)
                            End If
                        End If
                    Loop

                    ' レコードセット クローズ
                    .Close()

                End With

                ' コマンドクリア
                .Dispose()
                oNewCon.Dispose()

            End With

            ' MDB切断
            FormUtil.b0Dmy = AccessDatabase.bMdb_Close(oOldCon, 0, "")
            FormUtil.b0Dmy = AccessDatabase.bMdb_Close(oNewCon, 0, "")

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        '   正常終了
        '   *******
        bResult = True

        '   異常終了
        '   *******
ErrorHandler:
        ' Closes both connections on every exit path; bResult is True only if the Try ran to its
        ' end.
        oOldCon.Close() : oNewCon.Close()
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン6 台帳データ 1件分の取得
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ReadVersion6Record( _
        ByVal oRdr As System.Data.OleDb.OleDbDataReader, _
        ByRef qRetStrA() As String, _
        ByRef qRetDteA() As String, _
        ByRef qRetNumA() As String, _
        ByRef qRetChkA() As String, _
        ByRef qRetAahA() As String, _
        ByRef qRetXpdA() As String, _
        ByRef qRetOboA() As String, _
        ByRef qRetDtxA() As String, _
        ByRef nRetCntV As Integer) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim nCnt1 As Integer = 0 ' ループカウンタ

        '   処理開始
        '   *******
        Try

            ' 文字列項目1ケース分の取得
            qRetStrA(1) = oRdr("qStr01").ToString.TrimEnd()
            ' Same slot layout and null handling as ReadVersion5Record; only some source column
            ' names differ, so the insert side needs no change between versions.
            qRetStrA(2) = oRdr("qStr02").ToString.TrimEnd()
            qRetStrA(3) = oRdr("qStr03").ToString.TrimEnd()
            qRetStrA(4) = oRdr("qStr04").ToString.TrimEnd()
            qRetStrA(5) = oRdr("qStr05").ToString.TrimEnd()
            qRetStrA(6) = oRdr("qStr06").ToString.TrimEnd()
            qRetStrA(7) = oRdr("qStr07").ToString.TrimEnd()
            qRetStrA(8) = oRdr("qStr08").ToString.TrimEnd()
            qRetStrA(9) = oRdr("qStr09").ToString.TrimEnd()
            qRetStrA(10) = oRdr("qStr10").ToString.TrimEnd()
            qRetStrA(11) = oRdr("qStr11").ToString.TrimEnd()
            qRetStrA(12) = oRdr("qStr12").ToString.TrimEnd()
            qRetStrA(13) = oRdr("qStr13").ToString.TrimEnd()
            qRetStrA(14) = oRdr("qStr14").ToString.TrimEnd()
            qRetStrA(15) = oRdr("qStr15").ToString.TrimEnd()
            qRetStrA(16) = oRdr("qStr16").ToString.TrimEnd()
            qRetStrA(17) = oRdr("qStr17").ToString.TrimEnd()
            qRetStrA(18) = oRdr("qStr18").ToString.TrimEnd()
            qRetStrA(19) = oRdr("qStr19").ToString.TrimEnd()
            qRetStrA(20) = oRdr("qStr20").ToString.TrimEnd()
            qRetStrA(21) = oRdr("qStr21").ToString.TrimEnd()
            qRetStrA(22) = oRdr("qStr22").ToString.TrimEnd()
            qRetStrA(23) = oRdr("qStr23").ToString.TrimEnd()
            qRetStrA(24) = oRdr("qStr24").ToString.TrimEnd()
            qRetStrA(25) = oRdr("qStr25").ToString.TrimEnd()
            qRetStrA(26) = oRdr("qStr26").ToString.TrimEnd()
            qRetStrA(27) = oRdr("qStr27").ToString.TrimEnd()
            qRetStrA(28) = oRdr("qStr28").ToString.TrimEnd()
            qRetStrA(29) = oRdr("qStr29").ToString.TrimEnd()
            qRetStrA(30) = oRdr("qStr30").ToString.TrimEnd()
            qRetStrA(31) = oRdr("qStr31").ToString.TrimEnd()
            qRetStrA(32) = oRdr("qStr32").ToString.TrimEnd()
            qRetStrA(33) = oRdr("qStr33").ToString.TrimEnd()
            qRetStrA(34) = oRdr("qStr34").ToString.TrimEnd()
            qRetStrA(35) = oRdr("qStr35").ToString.TrimEnd()
            qRetStrA(36) = oRdr("qStr36").ToString.TrimEnd()
            qRetStrA(37) = oRdr("qClpStr").ToString.TrimEnd()

            ' 日付項目1ケース分の取得
            qRetDteA(1) = oRdr("nDte01")
            qRetDteA(2) = oRdr("nDte02")
            qRetDteA(3) = oRdr("nDte03")
            qRetDteA(4) = oRdr("nDte04")
            qRetDteA(5) = oRdr("nDte05")
            qRetDteA(6) = oRdr("nDte06")
            qRetDteA(7) = oRdr("nDte07")
            qRetDteA(8) = oRdr("nDte08")
            qRetDteA(9) = oRdr("nDte09")
            qRetDteA(10) = oRdr("nDte10")
            qRetDteA(11) = oRdr("nDte11")
            qRetDteA(12) = oRdr("nDte12")
            ' 日付項目1ケース分の編集
            For nCnt1 = 1 To 12
                qRetDteA(12 + nCnt1) = _
                    FormUtil.q_Dte( _
                        FormUtil.n_Cchg(qRetDteA(nCnt1)), False, 11)
                qRetDteA(25) &= _
                    qRetDteA(12 + nCnt1) & vbCrLf
            Next nCnt1
            qRetDteA(26) = ""

            ' 数値項目1ケース分の取得
            qRetNumA(1) = oRdr("dNum01")
            qRetNumA(2) = oRdr("dNum02")
            qRetNumA(3) = oRdr("dNum03")
            qRetNumA(4) = oRdr("dNum04")
            qRetNumA(5) = oRdr("dNum05")
            qRetNumA(6) = oRdr("dNum06")
            qRetNumA(7) = oRdr("dNum07")
            qRetNumA(8) = oRdr("dNum08")
            qRetNumA(9) = oRdr("dNum09")
            qRetNumA(10) = oRdr("dNum10")
            qRetNumA(11) = oRdr("dNum11")
            qRetNumA(12) = oRdr("dNum12")
            qRetNumA(13) = oRdr("qClpNum")

            ' チェック項目1ケース分の取得
            qRetChkA(1) = oRdr("bChk01")
            qRetChkA(2) = oRdr("bChk02")
            qRetChkA(3) = oRdr("bChk03")
            qRetChkA(4) = oRdr("bChk04")
            qRetChkA(5) = oRdr("bChk05")
            qRetChkA(6) = oRdr("bChk06")
            qRetChkA(7) = oRdr("bChk07")
            qRetChkA(8) = oRdr("bChk08")
            qRetChkA(9) = oRdr("bChk09")
            qRetChkA(10) = oRdr("bChk10")
            qRetChkA(11) = oRdr("bChk11")
            qRetChkA(12) = oRdr("bChk12")
            qRetChkA(13) = oRdr("qClpChk")

            ' レコードOBO項目
            qRetOboA(1) = oRdr("qClpObo1").ToString.TrimEnd()
            ' Version 6 already uses qClpObo1 and qClpObo2, the same names as the target columns.
            qRetOboA(2) = oRdr("qClpObo2").ToString.TrimEnd()

            ' レコードXPD項目
            qRetXpdA(1) = oRdr("nXpdRowS")
            qRetXpdA(2) = oRdr("qClpXpdStr").ToString.TrimEnd()
            qRetXpdA(3) = oRdr("qClpXpdDte").ToString.TrimEnd()
            qRetXpdA(4) = oRdr("qClpXpdNum").ToString.TrimEnd()
            qRetXpdA(5) = oRdr("qClpXpdChk").ToString.TrimEnd()

            ' レコードAAH項目
            qRetAahA(1) = oRdr("nAahRowS")
            qRetAahA(2) = oRdr("nAahChkS")
            qRetAahA(3) = oRdr("nAahDteLast")
            ' dAahSum fills slot 4 here, the slot filled from dAahNum2 in version 5.
            qRetAahA(4) = oRdr("dAahSum")
            qRetAahA(11) = oRdr("qClpAahChk").ToString.TrimEnd()
            qRetAahA(12) = oRdr("qClpAahDte").ToString.TrimEnd()
            qRetAahA(13) = oRdr("qClpAahStr1").ToString.TrimEnd()
            qRetAahA(14) = oRdr("qClpAahStr2").ToString.TrimEnd()
            qRetAahA(15) = oRdr("qClpAahStr3").ToString.TrimEnd()
            qRetAahA(16) = oRdr("qClpAahStr4").ToString.TrimEnd()
            ' qClpAahNum and qClpAahSum fill slots 17 and 18, the slots filled from qClpAahNum1
            ' and qClpAahNum2 in version 5.
            qRetAahA(17) = oRdr("qClpAahNum").ToString.TrimEnd()
            qRetAahA(18) = oRdr("qClpAahSum").ToString.TrimEnd()
            qRetAahA(19) = oRdr("qAahX").ToString.TrimEnd()

            ' レコード最終更新日時
            qRetDtxA(1) = oRdr("nUpdDte")
            qRetDtxA(2) = oRdr("nUpdTme")
            qRetDtxA(3) = FormUtil.q_Dte(FormUtil.n_Cchg(qRetDtxA(1)), False, 11)

        Catch oExc As Exception
            ' 一部エラーカウンタインクリメント
            nRetCntV += 1
            ' 一部エラー時は、読み飛ばし
            GoTo ErrorHandler
        End Try

        '   正常終了
        '   *******
        bResult = True

        '   異常終了
        '   *******
ErrorHandler:
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン6 グループコンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion6Groups(ByRef oStaStr As ToolStrip, _
                                           ByRef oStaLbl As ToolStripStatusLabel, _
                                           ByVal qOldFil As String) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim qNewGrp As String = ""

        '   処理開始
        '   *******
        ' 支援者メッセージ
        oStaLbl.Text = "　グループのコンバージョン実行中です・・・"
        oStaStr.Refresh()

        ' The version 6 group file is copied unchanged to the name in the qFolTmp folder that the
        ' version 5 path writes its rebuilt group table to; b_FilCpy's result becomes the step's
        ' result.
        qNewGrp = FormUtil.o0App.qFolTmp & _
                  ActionHelpers.GetFileName("bas", -2, 0)

        ' グループファイルのコピー
        If FormUtil.b_FilCpy(True, _
                             qOldFil, _
                             qNewGrp, _
                             0, "") = True Then

            ' 関数の戻り値
            bResult = True

        End If

        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン6 項目コンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion6Header(ByRef oStaStr As ToolStrip, _
                                           ByRef oStaLbl As ToolStripStatusLabel, _
                                           ByVal qOldFil As String) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        ' SQL文
        Dim qSql As String = ""
        ' Version 6 keeps one column per setting in TblHed, so each column is copied into the
        ' matching field of a HedStr started from the current AaxRecordLoader.Header. Values are
        ' assigned from the reader directly; a null or unconvertible value raises an error, which
        ' skips saving and returns False.
        Dim qTbh As String = "TblHed"

        ' If no matching row exists, this new instance is saved unchanged, as in the version 5
        ' header step.
        Dim oHed As New AaxRecordLoader.HedStr ' 新規生成

        Dim oCon As System.Data.OleDb.OleDbConnection
        Dim oCmd As System.Data.OleDb.OleDbCommand
        Dim oRdr As System.Data.OleDb.OleDbDataReader

        '   処理開始
        '   *******
        ' 支援者メッセージ
        oStaLbl.Text = "　項目のコンバージョン実行中です・・・"
        oStaStr.Refresh()

        Try
            ' 必要なデータを取得
            oCon = New System.Data.OleDb.OleDbConnection()
            oCmd = New System.Data.OleDb.OleDbCommand()
            oRdr = Nothing

            ' MDB接続
            If AccessDatabase.bMdb_Open(oCon, _
                                        qOldFil, _
                                        Mdb6Password, _
                                        0, "") = False Then GoTo ErrorHandler

            With oCmd
                ' コマンド設定
                .Connection = oCon
                .CommandType = CommandType.Text
                ' 必要なデータのみ抽出
                qSql = "SELECT * FROM " & qTbh & _
                       " WHERE " & "[qIdz]='1000000000000000' AND " & "[nCla]=1" & _
                       ";"
                ' SQL実行
                .CommandText = qSql

                ' レコードセット オープン
                oRdr = .ExecuteReader()

                With oRdr
                    ' レコード抽出
                    If .Read() = True Then

                        ' 現在の項目情報を基にする
                        oHed = AaxRecordLoader.Header

                        ' クラスに情報設定
                        With oHed
                            ' Target field names and source column names often differ, for example
                            ' qClpDteNme goes to ClipboardDateName and nHedBcd to HeaderBarcode;
                            ' keep each pair together when renaming either side.
                            .qClpStrUse = oRdr.Item("qClpStrUse")
                            .qClpStrNme = oRdr.Item("qClpStrNme")
                            .qClpStrIme = oRdr.Item("qClpStrIme")
                            .qClpDteUse = oRdr.Item("qClpDteUse")
                            .ClipboardDateName = oRdr.Item("qClpDteNme")
                            .qClpNumUse = oRdr.Item("qClpNumUse")
                            .ClipboardAmountName = oRdr.Item("qClpNumNme")
                            .ClipboardAmountKind = oRdr.Item("qClpNumKta")
                            .ClipboardAmountComma = oRdr.Item("qClpNumCma")
                            .qClpChkUse = oRdr.Item("qClpChkUse")
                            .ClipboardFlagName = oRdr.Item("qClpChkNme")
                            ' The version 5 header step does not set the history, update, expand
                            ' or heading fields, so there they keep the current header's values;
                            ' here they are all copied from the old row.
                            .bUseHstRowS = oRdr.Item("bUseHstRowS")
                            .bUseHstChkS = oRdr.Item("bUseHstChkS")
                            .bUseHstDteLast = oRdr.Item("bUseHstDteLast")
                            .bUseHstSum = oRdr.Item("bUseHstSum")
                            .qHstRowS = oRdr.Item("qHstRowS")
                            .HistoryFlagCount = oRdr.Item("qHstChkS")
                            .qHstDteLast = oRdr.Item("qHstDteLast")
                            .qHstSum = oRdr.Item("qHstSum")
                            .bUseUpd = oRdr.Item("bUseUpd")
                            .Update = oRdr.Item("qUpd")
                            .bUseAahChk = oRdr.Item("bUseAahChk")
                            .bUseAahDte = oRdr.Item("bUseAahDte")
                            .bUseAahStr1 = oRdr.Item("bUseAahStr1")
                            .bUseAahStr2 = oRdr.Item("bUseAahStr2")
                            .bUseAahStr3 = oRdr.Item("bUseAahStr3")
                            .bUseAahStr4 = oRdr.Item("bUseAahStr4")
                            .bUseAahNum = oRdr.Item("bUseAahNum")
                            .bUseAahSum = oRdr.Item("bUseAahSum")
                            .SummaryFlag = oRdr.Item("qAahChk")
                            .SummaryDate = oRdr.Item("qAahDte")
                            .SummaryText1 = oRdr.Item("qAahStr1")
                            .SummaryText2 = oRdr.Item("qAahStr2")
                            .SummaryText3 = oRdr.Item("qAahStr3")
                            .SummaryText4 = oRdr.Item("qAahStr4")
                            .SummaryAmount = oRdr.Item("qAahNum")
                            .SummaryTotalText = oRdr.Item("qAahSum")
                            .bImeAahStr1 = oRdr.Item("bImeAahStr1")
                            .bImeAahStr2 = oRdr.Item("bImeAahStr2")
                            .bImeAahStr3 = oRdr.Item("bImeAahStr3")
                            .bImeAahStr4 = oRdr.Item("bImeAahStr4")
                            .SummaryAmountKind = oRdr.Item("nKtaAahNum")
                            .SummaryTotalKind = oRdr.Item("nKtaAahSum")
                            .SummaryAmountComma = oRdr.Item("bCmaAahNum")
                            .SummaryTotalComma = oRdr.Item("bCmaAahSum")
                            .bUseXpdRow = oRdr.Item("bUseXpdRow")
                            .bUseXpdStr = oRdr.Item("bUseXpdStr")
                            .bUseXpdDte = oRdr.Item("bUseXpdDte")
                            .bUseXpdNum = oRdr.Item("bUseXpdNum")
                            .bUseXpdChk = oRdr.Item("bUseXpdChk")
                            .qXpdStr = oRdr.Item("qXpdStr")
                            .ExpandDate = oRdr.Item("qXpdDte")
                            .ExpandAmount = oRdr.Item("qXpdNum")
                            .ExpandFlag = oRdr.Item("qXpdChk")
                            .bImeXpdStr = oRdr.Item("bImeXpdStr")
                            .nKtaXpdNum = oRdr.Item("nKtaXpdNum")
                            .bCmaXpdNum = oRdr.Item("bCmaXpdNum")
                            .nHedNot = oRdr.Item("nHedNot")
                            .HeaderBarcode = oRdr.Item("nHedBcd")
                            .HeaderZipCode1 = oRdr.Item("nHedZipZ1")
                            .HeaderAddressZip1 = oRdr.Item("nHedAdrZ1")
                            .HeaderAddress2 = oRdr.Item("nHedAdr2")
                            .HeaderAddress3 = oRdr.Item("nHedAdr3")
                            .HeaderZipCode2 = oRdr.Item("nHedZipZ2")
                            .HeaderAddressZip2 = oRdr.Item("nHedAdrZ2")
                            .HeaderName1 = oRdr.Item("nHedNme1")
                            .HeaderName2 = oRdr.Item("nHedNme2")
                            .HeaderName3 = oRdr.Item("nHedNme3")
                            .HeaderMail = oRdr.Item("nHedMal")
                            .nHedUrl = oRdr.Item("nHedUrl")
                            .HeaderPhone = oRdr.Item("nHedTel")
                            .HeaderSchedule = oRdr.Item("nHedSkd")
                            .nHedAge = oRdr.Item("nHedAge")
                            .nHedYearS = oRdr.Item("nHedYearS")
                            .UpdateDateNumber = oRdr.Item("nUpdDte")
                            .UpdateTimeNumber = oRdr.Item("nUpdTme")
                        End With
                    End If
                    ' レコードセット クローズ
                    .Close()

                End With
                ' コマンドクリア
                .Dispose()

            End With

            ' MDB切断
            If AccessDatabase.bMdb_Close(oCon, 0, "") = False Then GoTo ErrorHandler

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        ' ファイル編集
        If AaxRecordLoader.SaveFile("hed", oHed, True, Nothing) = True Then
            ' Header is replaced only after a successful save, matching the version 5 header step.
            AaxRecordLoader.Header = oHed
            ' 関数の戻り値
            bResult = True
        End If

        '   異常終了
        '   *******
ErrorHandler:
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： バージョン6 マスターデータコンバージョン
    '   備考    ： ["TRUE"：正常終了] ["FALSE"：エラー発生で異常終了]
    '---------------------------------------------------------------------------------------
    Private Function ConvertVersion6Masters(ByRef oStaStr As ToolStrip, _
                                            ByRef oStaLbl As ToolStripStatusLabel, _
                                            ByVal qOldFil As String) As Boolean

        '   戻り値
        '   *****
        Dim bResult As Boolean = False

        '   ローカル変数
        '   ***********
        Dim nCnt1 As Integer = 0 ' クラス ループカウンタ
        ' For each of the 40 master kinds, reads up to five TblMas rows, one per old class 1 to 5,
        ' and concatenates their text into AaxRecordLoader.MasterData before saving that kind.
        ' Unlike the version 5 masters step, a failed save ends the whole step with False.
        Dim nCnt2 As Integer = 0 ' 列 ループカウンタ
        Dim nCnt3 As Integer = 0 ' 行 ループカウンタ
        Dim nRow As Integer = 0
        Dim nCol As Integer = 0

        ' Walks the same kind ranges as the version 5 masters step.
        Dim nKnd As Integer = 0

        ' SQL文
        Dim qSql As String = ""
        Dim qTbl As String = "TblMas"

        Dim oCon As System.Data.OleDb.OleDbConnection
        Dim oCmd As System.Data.OleDb.OleDbCommand
        Dim oRdr As System.Data.OleDb.OleDbDataReader = Nothing

        Dim qClpA(0) As String
        Dim qColA(0) As String

        '   処理開始
        '   *******
        ' 支援者メッセージ
        oStaLbl.Text = "　マスターのコンバージョン実行中です・・・"
        oStaStr.Refresh()

        Try
            ' The connection is created as the first statement of the Try, so it exists before any
            ' jump to ErrorHandler, where it is closed.
            oCon = New System.Data.OleDb.OleDbConnection
            oCmd = New System.Data.OleDb.OleDbCommand
            ' MDB接続
            If AccessDatabase.bMdb_Open(oCon, _
                                        qOldFil, _
                                        Mdb6Password, _
                                        0, "") = False Then GoTo ErrorHandler

            With oCmd
                ' コマンド設定
                .Connection = oCon
                .CommandType = CommandType.Text

                ' The jump below gives the same 1001 to 1036, then 2001 to 2004 range as the
                ' version 5 step; here ResetMasterState runs at the start of each kind, so each
                ' kind's appending begins after a reset.
                For nKnd = 1001 To 2004

                    ' 種別1036の次は2001から処理する
                    If nKnd = 1036 + 1 Then nKnd = 2001

                    ' マスターの初期化
                    ActionHelpers.ResetMasterState()

                    ' クラス別
                    For nCnt1 = 1 To 5

                        ' SQL文の編集
                        qSql = _
                            "SELECT * FROM " & qTbl & _
                            " WHERE " & "[nKnd]=" & nKnd.ToString & " AND " & _
                                        "[nCla]=" & nCnt1.ToString & _
                            ";"
                        ' SQL実行
                        .CommandText = qSql
                        ' レコードセット オープン
                        oRdr = .ExecuteReader()
                        ' Only the first row for each kind and class is read; further rows with
                        ' the same pair are ignored.
                        With oRdr
                            ' レコード抽出
                            If .Read = True Then

                                With AaxRecordLoader.MasterData
                                    .Kind = nKnd
                                    ' Both statements after Then belong to the single-line If:
                                    ' whenever the clipboard already has text, a marker line
                                    ' naming the old class is appended and counted as a row.
                                    ' Example, starting from an empty clipboard: class 1 with 3
                                    ' rows and class 3 with 2 rows give nRowS 3, then 4 after the
                                    ' marker, then 6.
                                    If .Clipboard <> "" Then .Clipboard &= "▼旧クラス" & nCnt1.ToString & vbCrLf : .nRowS += 1
                                End With
                                ' マスター情報の追加
                                With AaxRecordLoader.MasterData
                                    ' Rows are split and rebuilt without column 1, the same way as
                                    ' in the version 5 masters step.
                                    FormUtil.a_ClpAryRow(oRdr.Item("qClp"), nRow, qColA)
                                    For nCnt3 = 1 To nRow
                                        FormUtil.a_ClpAryCol(qColA(nCnt3), nCol, qClpA)
                                        For nCnt2 = 2 To nCol
                                            .Clipboard &= qClpA(nCnt2) & vbTab
                                        Next nCnt2
                                        .Clipboard &= vbCrLf
                                    Next nCnt3
                                    ' nRowS grows by this class's row count, on top of any marker
                                    ' rows counted above.
                                    .nRowS += nRow
                                End With

                            End If
                            ' レコードセット クローズ
                            .Close()

                        End With

                    Next nCnt1

                    ' マスター種別毎に保存する
                    If AaxRecordLoader.MasterData.Kind <> 0 Then
                        ' Kind is assigned only in the branch where a row was read, and the save
                        ' is skipped while Kind is 0.
                        If AaxRecordLoader.SaveFile("mas", Nothing, True, Nothing) = False Then
                            GoTo ErrorHandler
                        End If
                    End If
                Next nKnd
                ' コマンドクリア
                .Dispose()

                ' オブジェクトクリア
                oCmd = Nothing

            End With

            ' MDB切断
            If AccessDatabase.bMdb_Close(oCon, 0, "") = False Then GoTo ErrorHandler

        Catch oExc As Exception
            GoTo ErrorHandler
        End Try

        ' 関数の戻り値
        bResult = True

        '   異常終了
        '   *******
ErrorHandler:
        ' Runs on every exit path, including after a failed save inside the kind loop.
        oCon.Close()
        Return bResult

    End Function

    '---------------------------------------------------------------------------------------
    '   関数    ： マスターファイルの読み込み（クリップボード形式）
    '---------------------------------------------------------------------------------------
    Private Function ReadMasterFile(ByVal qFilMas As String, _
                                    Optional ByRef nRetErr As Integer = 0, _
                                    Optional ByRef qRetErr As String = "") _
                     As String

        ' 独自セキュリティエラーの有無
        Dim bRetPwd As Boolean = False

        ' 戻り値
        Dim qResult As String = ""

        ' Reads a whole master file as text and passes it through q_PwdDec with mode 1, returning
        ' the result. A reported decoding problem sets nRetErr to -1 with a message, but the text
        ' is still returned; an exception stores the Err number and description and returns what
        ' qResult held. Its only caller passes literals for the error arguments, so these outputs
        ' are not seen there, and problems show up only as text that a_ClpAryRow rejects.
        Dim oSteRea As StreamReader = Nothing

        '   処理開始
        '   *******
        Try
            ' StreamReader without an encoding argument detects a byte order mark and otherwise
            ' reads the file as UTF-8.
            oSteRea = New StreamReader(qFilMas)
            ' ファイル内容の取り出し
            qResult = FormUtil.q_PwdDec(1, _
                                        oSteRea.ReadToEnd(), _
                                        bRetPwd)
            ' クローズ・オブジェクトの破棄
            oSteRea.Close()
            oSteRea.Dispose()
            oSteRea = Nothing

            ' 独自セキュリティエラーの時
            If bRetPwd = True Then
                ' The decoded text is returned even in this case; only the error arguments show
                ' the problem.
                nRetErr = -1
                qRetErr = "独自セキュリティエラーが発生しました。"
            End If

        Catch oExc As Exception
            '   異常終了
            '   *******
            With Err()
                ' Err() reflects the caught exception, so its number and description describe the
                ' failure that stopped the read.
                nRetErr = .Number
                qRetErr = .Description
            End With
            If oSteRea IsNot Nothing Then oSteRea.Close()
        End Try

        ' When the read itself fails, qResult still holds its initial empty value.
        Return qResult

    End Function

    '---------------------------------------------------------------------------------------
    ' 台帳データ挿入用SQL文の項目設定
    '---------------------------------------------------------------------------------------
    Private Function BuildRecordInsertSql( _
        ByVal qIdz As String, _
        ByVal qStrA() As String, _
        ByVal qDteA() As String, _
        ByVal qNumA() As String, _
        ByVal qChkA() As String, _
        ByVal qAahA() As String, _
        ByVal qXpdA() As String, _
        ByVal qOboA() As String, _
        ByVal qDtxA() As String) As String

        ' Builds the column list and a matching list of "?" placeholders for an INSERT into
        ' TblAax; the values are supplied later by AddRecordInsertParameters. There are 126
        ' columns: 1 ID, 38 text, 26 date, 14 number, 14 check, 3 OBO, 6 XPD, 16 AAH, 5 TXT and 3
        ' update columns.
        Dim qFld As String = ""
        Dim qSql As String = ""

        ' ベース項目設定
        qFld = "[qIdz]"
        ' qFld and qSql grow in step, one column name and one "?" at a time, so both lists always
        ' hold the same count.
        qSql = "?"

        ' 文字列項目
        qFld &= ",[qStr01]"
        qSql &= ",?"
        qFld &= ",[qStr02]"
        qSql &= ",?"
        qFld &= ",[qStr03]"
        qSql &= ",?"
        qFld &= ",[qStr04]"
        qSql &= ",?"
        qFld &= ",[qStr05]"
        qSql &= ",?"
        qFld &= ",[qStr06]"
        qSql &= ",?"
        qFld &= ",[qStr07]"
        qSql &= ",?"
        qFld &= ",[qStr08]"
        qSql &= ",?"
        qFld &= ",[qStr09]"
        qSql &= ",?"
        qFld &= ",[qStr10]"
        qSql &= ",?"
        qFld &= ",[qStr11]"
        qSql &= ",?"
        qFld &= ",[qStr12]"
        qSql &= ",?"
        qFld &= ",[qStr13]"
        qSql &= ",?"
        qFld &= ",[qStr14]"
        qSql &= ",?"
        qFld &= ",[qStr15]"
        qSql &= ",?"
        qFld &= ",[qStr16]"
        qSql &= ",?"
        qFld &= ",[qStr17]"
        qSql &= ",?"
        qFld &= ",[qStr18]"
        qSql &= ",?"
        qFld &= ",[qStr19]"
        qSql &= ",?"
        qFld &= ",[qStr20]"
        qSql &= ",?"
        qFld &= ",[qStr21]"
        qSql &= ",?"
        qFld &= ",[qStr22]"
        qSql &= ",?"
        qFld &= ",[qStr23]"
        qSql &= ",?"
        qFld &= ",[qStr24]"
        qSql &= ",?"
        qFld &= ",[qStr25]"
        qSql &= ",?"
        qFld &= ",[qStr26]"
        qSql &= ",?"
        qFld &= ",[qStr27]"
        qSql &= ",?"
        qFld &= ",[qStr28]"
        qSql &= ",?"
        qFld &= ",[qStr29]"
        qSql &= ",?"
        qFld &= ",[qStr30]"
        qSql &= ",?"
        qFld &= ",[qStr31]"
        qSql &= ",?"
        qFld &= ",[qStr32]"
        qSql &= ",?"
        qFld &= ",[qStr33]"
        qSql &= ",?"
        qFld &= ",[qStr34]"
        qSql &= ",?"
        qFld &= ",[qStr35]"
        qSql &= ",?"
        qFld &= ",[qStr36]"
        qSql &= ",?"
        qFld &= ",[qClpStr]"
        qSql &= ",?"
        ' Every X column receives an empty string from AddRecordInsertParameters, here and in each
        ' later group.
        qFld &= ",[qStrX]"
        qSql &= ",?"

        ' 日付項目
        qFld &= ",[nDte01]"
        qSql &= ",?"
        qFld &= ",[nDte02]"
        qSql &= ",?"
        qFld &= ",[nDte03]"
        qSql &= ",?"
        qFld &= ",[nDte04]"
        qSql &= ",?"
        qFld &= ",[nDte05]"
        qSql &= ",?"
        qFld &= ",[nDte06]"
        qSql &= ",?"
        qFld &= ",[nDte07]"
        qSql &= ",?"
        qFld &= ",[nDte08]"
        qSql &= ",?"
        qFld &= ",[nDte09]"
        qSql &= ",?"
        qFld &= ",[nDte10]"
        qSql &= ",?"
        qFld &= ",[nDte11]"
        qSql &= ",?"
        qFld &= ",[nDte12]"
        qSql &= ",?"
        ' qDte01 to qDte12 receive the formatted texts from slots 13 to 24 of the date array.
        qFld &= ",[qDte01]"
        qSql &= ",?"
        qFld &= ",[qDte02]"
        qSql &= ",?"
        qFld &= ",[qDte03]"
        qSql &= ",?"
        qFld &= ",[qDte04]"
        qSql &= ",?"
        qFld &= ",[qDte05]"
        qSql &= ",?"
        qFld &= ",[qDte06]"
        qSql &= ",?"
        qFld &= ",[qDte07]"
        qSql &= ",?"
        qFld &= ",[qDte08]"
        qSql &= ",?"
        qFld &= ",[qDte09]"
        qSql &= ",?"
        qFld &= ",[qDte10]"
        qSql &= ",?"
        qFld &= ",[qDte11]"
        qSql &= ",?"
        qFld &= ",[qDte12]"
        qSql &= ",?"
        ' qClpDte receives slot 25, the CRLF-joined formatted dates.
        qFld &= ",[qClpDte]"
        qSql &= ",?"
        qFld &= ",[qDteX]"
        qSql &= ",?"

        ' 数値項目
        qFld &= ",[dNum01]"
        qSql &= ",?"
        qFld &= ",[dNum02]"
        qSql &= ",?"
        qFld &= ",[dNum03]"
        qSql &= ",?"
        qFld &= ",[dNum04]"
        qSql &= ",?"
        qFld &= ",[dNum05]"
        qSql &= ",?"
        qFld &= ",[dNum06]"
        qSql &= ",?"
        qFld &= ",[dNum07]"
        qSql &= ",?"
        qFld &= ",[dNum08]"
        qSql &= ",?"
        qFld &= ",[dNum09]"
        qSql &= ",?"
        qFld &= ",[dNum10]"
        qSql &= ",?"
        qFld &= ",[dNum11]"
        qSql &= ",?"
        qFld &= ",[dNum12]"
        qSql &= ",?"
        qFld &= ",[qClpNum]"
        qSql &= ",?"
        qFld &= ",[qNumX]"
        qSql &= ",?"

        ' チェック項目
        qFld &= ",[bChk01]"
        qSql &= ",?"
        qFld &= ",[bChk02]"
        qSql &= ",?"
        qFld &= ",[bChk03]"
        qSql &= ",?"
        qFld &= ",[bChk04]"
        qSql &= ",?"
        qFld &= ",[bChk05]"
        qSql &= ",?"
        qFld &= ",[bChk06]"
        qSql &= ",?"
        qFld &= ",[bChk07]"
        qSql &= ",?"
        qFld &= ",[bChk08]"
        qSql &= ",?"
        qFld &= ",[bChk09]"
        qSql &= ",?"
        qFld &= ",[bChk10]"
        qSql &= ",?"
        qFld &= ",[bChk11]"
        qSql &= ",?"
        qFld &= ",[bChk12]"
        qSql &= ",?"
        qFld &= ",[qClpChk]"
        qSql &= ",?"
        qFld &= ",[qChkX]"
        qSql &= ",?"

        ' OBO項目定義
        qFld &= ",[qClpObo1]"
        ' qClpObo1 and qClpObo2 take slots 1 and 2 of the OBO array, whichever old column names
        ' filled them.
        qSql &= ",?"
        qFld &= ",[qClpObo2]"
        qSql &= ",?"
        qFld &= ",[qOboX]"
        qSql &= ",?"

        ' XPD項目定義
        qFld &= ",[nXpdRowS]"
        qSql &= ",?"
        qFld &= ",[qClpXpdStr]"
        qSql &= ",?"
        qFld &= ",[qClpXpdDte]"
        qSql &= ",?"
        qFld &= ",[qClpXpdNum]"
        qSql &= ",?"
        qFld &= ",[qClpXpdChk]"
        qSql &= ",?"
        qFld &= ",[qXpdX]"
        qSql &= ",?"

        ' AAH項目定義
        qFld &= ",[qAabX]"
        ' qAabX opens the AAH group; its value is the empty string added first in that group.
        qSql &= ",?"
        qFld &= ",[nAahRowS]"
        qSql &= ",?"
        qFld &= ",[nAahChkS]"
        qSql &= ",?"
        qFld &= ",[nAahDteLast]"
        qSql &= ",?"
        qFld &= ",[qAahDteLast]"
        ' qAahDteLast gets the formatted text of the numeric last date held in slot 3.
        qSql &= ",?"
        qFld &= ",[dAahSum]"
        qSql &= ",?"
        qFld &= ",[qClpAahChk]"
        qSql &= ",?"
        qFld &= ",[qClpAahDte]"
        qSql &= ",?"
        qFld &= ",[qClpAahStr1]"
        qSql &= ",?"
        qFld &= ",[qClpAahStr2]"
        qSql &= ",?"
        qFld &= ",[qClpAahStr3]"
        qSql &= ",?"
        qFld &= ",[qClpAahStr4]"
        qSql &= ",?"
        qFld &= ",[qClpAahNum]"
        qSql &= ",?"
        qFld &= ",[qClpAahSum]"
        qSql &= ",?"
        qFld &= ",[qClpAahX]"
        qSql &= ",?"
        qFld &= ",[qAahX]"
        qSql &= ",?"

        ' TXT項目定義
        qFld &= ",[bExtX]"
        ' The TXT columns have no source in either old version and receive fixed values: False, 0,
        ' 0 and two empty strings.
        qSql &= ",?"
        qFld &= ",[nExtX]"
        qSql &= ",?"
        qFld &= ",[jExtX]"
        qSql &= ",?"
        qFld &= ",[qExt]"
        qSql &= ",?"
        qFld &= ",[qExtX]"
        qSql &= ",?"

        ' 更新情報項目定義
        qFld &= ",[nUpdDte]"
        ' Update date and time stay numeric; qUpdDte holds their formatted date text.
        qSql &= ",?"
        qFld &= ",[nUpdTme]"
        qSql &= ",?"
        qFld &= ",[qUpdDte]"
        qSql &= ",?"

        ' The result has the form " (columns) VALUES (?,?,…)" and is appended by InsertRecord
        ' directly after the table name.
        Return " (" & qFld & ")" & " VALUES " & "(" & qSql & ")"

    End Function

    '---------------------------------------------------------------------------------------
    ' 台帳データ挿入用パラメータ設定（BuildRecordInsertSql の項目順）
    '---------------------------------------------------------------------------------------
    Private Sub AddRecordInsertParameters( _
        ByVal oCmd As System.Data.OleDb.OleDbCommand, _
        ByVal qIdz As String, _
        ByVal qStrA() As String, _
        ByVal qDteA() As String, _
        ByVal qNumA() As String, _
        ByVal qChkA() As String, _
        ByVal qAahA() As String, _
        ByVal qXpdA() As String, _
        ByVal qOboA() As String, _
        ByVal qDtxA() As String)

        ' Adds one value per placeholder from BuildRecordInsertSql, in the same order; OleDb
        ' ignores the "?" names, so any change to one function must be mirrored in the other or
        ' values land in the wrong columns. Number, check and count slots hold text and are
        ' converted back here with CDbl and CBool; a value that does not convert throws, which
        ' InsertRecord catches as a partial error.
        Dim nCnt1 As Integer = 0

        With oCmd.Parameters
            ' Clearing is needed because the command is reused for every row; without it the
            ' previous row's 126 values would stay ahead of the new ones.
            .Clear()

            ' ベース項目
            .AddWithValue("?", qIdz)

            ' 文字列項目
            For nCnt1 = 1 To 37
                ' 37 string values: qStr01 to qStr36 plus qClpStr from slot 37.
                .AddWithValue("?", qStrA(nCnt1))
            Next nCnt1
            ' Empty value for qStrX.
            .AddWithValue("?", "")

            ' 日付項目
            For nCnt1 = 1 To 12
                ' The 12 raw date values go back to numbers for nDte01 to nDte12.
                .AddWithValue("?", CDbl(qDteA(nCnt1)))
            Next nCnt1
            For nCnt1 = 13 To 25
                ' Slots 13 to 25 supply the 12 formatted dates and then the joined text for
                ' qClpDte.
                .AddWithValue("?", qDteA(nCnt1))
            Next nCnt1
            .AddWithValue("?", "")

            ' 数値項目
            For nCnt1 = 1 To 12
                .AddWithValue("?", CDbl(qNumA(nCnt1)))
            Next nCnt1
            ' The combined number text from slot 13, followed by an empty qNumX.
            .AddWithValue("?", qNumA(13))
            .AddWithValue("?", "")

            ' チェック項目
            For nCnt1 = 1 To 12
                ' CBool accepts the True or False text produced when the reader's Boolean was
                ' stored in the string slot.
                .AddWithValue("?", CBool(qChkA(nCnt1)))
            Next nCnt1
            .AddWithValue("?", qChkA(13))
            .AddWithValue("?", "")

            ' OBO項目
            .AddWithValue("?", qOboA(1))
            .AddWithValue("?", qOboA(2))
            .AddWithValue("?", "")

            ' XPD項目
            .AddWithValue("?", CDbl(qXpdA(1)))
            ' The XPD row count goes in first as a number, then the four XPD text slots follow in
            ' column order.
            For nCnt1 = 2 To 5
                .AddWithValue("?", qXpdA(nCnt1))
            Next nCnt1
            .AddWithValue("?", "")

            ' AAH項目
            .AddWithValue("?", "")
            ' AAH order: empty qAabX, then row count, check count and last date as numbers, then
            ' that last date formatted by the same q_Dte call used for the date slots, then slot 4
            ' into dAahSum.
            .AddWithValue("?", CDbl(qAahA(1)))
            .AddWithValue("?", CDbl(qAahA(2)))
            .AddWithValue("?", CDbl(qAahA(3)))
            .AddWithValue("?", FormUtil.q_Dte(FormUtil.n_Cchg(qAahA(3)), False, 11))
            .AddWithValue("?", CDbl(qAahA(4)))
            ' Slots 11 to 18 map to qClpAahChk through qClpAahSum.
            For nCnt1 = 11 To 18
                .AddWithValue("?", qAahA(nCnt1))
            Next nCnt1
            ' Empty values for qClpAahX and qAahX close the AAH group.
            .AddWithValue("?", "")
            .AddWithValue("?", "")

            ' TXT項目
            .AddWithValue("?", False)
            .AddWithValue("?", 0)
            .AddWithValue("?", 0)
            .AddWithValue("?", "")
            .AddWithValue("?", "")

            ' 更新情報項目
            .AddWithValue("?", CDbl(qDtxA(1)))
            ' Update date and time go back to numbers; slot 3 is the text computed by the record
            ' readers.
            .AddWithValue("?", CDbl(qDtxA(2)))
            .AddWithValue("?", qDtxA(3))
        End With

    End Sub

End Module
