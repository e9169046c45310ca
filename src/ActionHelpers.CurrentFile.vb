' Action routines behind the main screens: computing age and elapsed years from two date cells,
' finding a list row by barcode, opening a browser on a record's URL, repainting backgrounds,
' running import/export, and copying, moving, deleting customer files or clearing the list filter.
' The routines pass user messages through the shared FormUtil.q0Msg and FormUtil.q0Ttl buffers.
' They read column and row positions from AaxRecordLoader.Header. Dialog-driven routines first
' reset a shared state object (CurrentTransfer or CurrentSelection), open the dialog, then read
' IsEntered and the chosen values back from that object. Copy and move choose a target group,
' download its file when nKndEdi is 2, check capacity, confirm, call ProcessFile, and upload with
' retry. They then always fall through to LblEnd, which releases the in-use mark and hides the
' wait message.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Command
Imports FarPoint.Win.Spread
Partial Module ActionHelpers

	''' <summary>
	''' Each date is read from the XssAab1 row given by its header index, where 0 means no row is
	''' linked and the date stays empty. The completed-year counts are written to two fixed rows of
	''' XssAab2, with "－" standing in for any blank or unparseable date.
	''' </summary>
	Sub aZzc_AgeYearS()
		'年齢と年数を求めて表示する
		
		Dim nDff As Long = 0
		Dim qAge As String = ""
		Dim qAgeCut As String = ""
		Dim qDteBrt As String = ""
		Dim qDteEnt As String = ""
		Dim qYearSCut As String = ""
		
		
		'年齢と年数を求めない場合
		If Features.bAgeYearS = False Then Exit Sub
		
		With AppForms.o1FrmAab1
			
			'日付　取得
			If AaxRecordLoader.Header.nHedAge > 0 Then
				' The header index is used directly as the sheet row, and the date is read from
				' column z1ColAabDat2.
				qDteBrt = SpreadReader.qXss_GetDte(.XssAab1, AppConfig.z1ColAabDat2, AaxRecordLoader.Header.nHedAge)
			End If
			If AaxRecordLoader.Header.nHedYearS > 0 Then
				qDteEnt = SpreadReader.qXss_GetDte(.XssAab1, AppConfig.z1ColAabDat2, AaxRecordLoader.Header.nHedYearS)
			End If
			
		End With
		
		'年齢算出
		qAgeCut = "－"
		' A blank string or SpreadReader.z0DteNon is treated as no input, so qAgeCut keeps its "－"
		' placeholder.
		Select Case FormUtil.q_Trim(3, qDteBrt)
			
			Case "", SpreadReader.z0DteNon
				
				'未入力
				
			Case Else
				
				' If CDate cannot parse the text, the exception is swallowed and qAgeCut stays
				' "－", so a bad date never stops the display.
				Try
					
					' DateDiff by year counts only calendar-year boundaries. The five characters
					' from position 6 of each date (MM/dd when both strings are zero-padded
					' year/month/day) are then compared as strings. For birth 2000/12/31 checked
					' on 2024/06/01, DateDiff gives 24, "12/31" > "06/01" holds, and the result
					' becomes 23.
					nDff = DateDiff(DateInterval.Year, CDate(qDteBrt), Now)
					If FormUtil.q_StrMid(qDteBrt, 6, 5, 0) > FormUtil.q_StrMid(FormUtil.q_Dte(-1, False, 11), 6, 5, 0) Then
						
						'未だ誕生日がきていない場合
						
						nDff -= 1
						
					End If
					
					' This line is reached only when parsing succeeded, so the placeholder is
					' replaced only by a real count.
					qAgeCut = nDff.ToString
					
				Catch ex As Exception
					
				End Try
				
		End Select
		
		'年数算出
		qYearSCut = "－"
		Select Case FormUtil.q_Trim(3, qDteEnt)
			
			Case "", SpreadReader.z0DteNon
				
				'未入力
				
			Case Else
				
				Try
					
					' The same completed-year rule is applied to the start date. A start of
					' 2020/09/15 checked on 2024/03/01 gives 4 - 1 = 3.
					nDff = DateDiff(DateInterval.Year, CDate(qDteEnt), Now)
					If FormUtil.q_StrMid(qDteEnt, 6, 5, 0) > FormUtil.q_StrMid(FormUtil.q_Dte(-1, False, 11), 6, 5, 0) Then
						
						'まだ記念日（利用開始日)が来ていない場合
						
						nDff -= 1
						
					End If
					
					qYearSCut = nDff.ToString
					
				Catch ex As Exception
					
				End Try
				
		End Select
		
		' qAge is reused for both labels, and each label goes to column 1 of its own fixed row.
		qAge = "年齢： " & qAgeCut & "歳"
		With AppForms.o1FrmAab1
			SpreadReader.aXss_SetTxt(.XssAab2, 1, AppConfig.z1RowAabAge, qAge)
		End With
		
		qAge = "年数： " & qYearSCut & "年"
		With AppForms.o1FrmAab1
			SpreadReader.aXss_SetTxt(.XssAab2, 1, AppConfig.z1RowAabYearS, qAge)
		End With
		
	End Sub

	''' <summary>
	''' The barcode text is trimmed as configured and written back to the box. The list is then
	''' searched cyclically from the row after the active one, so repeated searches step through
	''' duplicate matches.
	''' </summary>
	Sub FindBarcodeRow()
		'バーコードから、該当者を探し、カーソル移動する
		
		Dim bFnd As Boolean = False	'該当者あり
		Dim nBcd As Integer = 0
		Dim nBcdMax As Integer = 0
		Dim nRowFoc As Integer = 0
		Dim nRowStt As Integer = 0
		Dim nRowMax As Integer = 0
		Dim qBcd As String
		
		
		qBcd = AppForms.o1FrmAas1.TxtBcd1.Text.TrimEnd
		
		' HeaderBarcode is the barcode field number. 0 means no field is configured, and only a
		' warning is shown.
		nBcdMax = AaxRecordLoader.Header.HeaderBarcode
		Select Case nBcdMax
				
			Case = 0
				
				'バーコード未設定
				
				FormUtil.q0Msg = "バーコード項目が設定されていません。" & vbNewLine _
					 & vbNewLine _
					 & "「項目設定」で、バーコード項目を設定してください。"
				
				FormUtil.q0Ttl = "■ バーコード項目 ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
				
			Case Else
				
				'バーコード設定済み
				
				Select Case qBcd
						
					Case = ""
						
						'バーコード未入力
						
						FormUtil.q0Msg = "バーコード照合データがありません。"
						FormUtil.q0Ttl = "■ バーコード照合 ■"
						FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
						
					Case Else
						
						'バーコード入力済み
						
						Select Case AaxRecordLoader.IniData.ComboBarcodeEdit
								
							' Taking positions as 1-based, as this case's start of 1 implies, each
							' mode cuts wrapper characters from a value like "A1234B". Mode 1
							' drops the last character ("A1234"), mode 2 drops the first and last
							' ("1234"), and mode 3 drops the first and last two ("123"). The
							' length guards keep at least one character.
							Case = 1
								
								If qBcd.Length > 1 Then
									
									qBcd = FormUtil.q_StrMid(qBcd, 1, qBcd.Length - 1, 0)
									
								End If
								
							Case = 2
								
								If qBcd.Length > 2 Then
									
									qBcd = FormUtil.q_StrMid(qBcd, 2, qBcd.Length - 2, 0)
									
								End If
								
							Case = 3
								
								If qBcd.Length > 3 Then
									
									qBcd = FormUtil.q_StrMid(qBcd, 2, qBcd.Length - 3, 0)
									
								End If
								
							Case Else
								
								'切除しない
								
						End Select
						
						With AppForms.o1FrmAas1
							
							.TxtBcd1.Text = qBcd
							
							' The zero-based sheet column is the first field column plus the field
							' number minus 1. aXss_SelFoc below is given nBcd + 1 and 1-based
							' rows.
							nBcd = SpreadReader.zz4_FpSpdTrn_CLM.qStr01 + nBcdMax - 1
							
							With .XssAas1.ActiveSheet
								
								nRowMax = .RowCount
								' Rows in this loop are 1-based, so GetValue subtracts 1 from
								' nRowFoc.
								nRowStt = .ActiveRowIndex + 1
								nRowFoc = nRowStt
								
								' The row is advanced before it is tested, and the test runs
								' before the stop check, so the active row is examined last. With
								' 5 rows and row 3 active, the order is 4, 5, 1, 2, 3.
								Do
									
									nRowFoc += 1
									If nRowFoc > nRowMax Then
										
										nRowFoc = 1
										
									End If
									
									If .GetValue(nRowFoc - 1, nBcd) = qBcd Then
										
										SpreadReader.aXss_SelFoc(AppForms.o1FrmAas1.XssAas1, nBcd + 1, nRowFoc)
										bFnd = True
										Exit Do
										
									End If
									
									If nRowFoc = nRowStt Then
										
										Exit Do
										
									End If
									
								Loop
								
							End With
							
						End With
						
						' On a match, the customer entry screen is opened only when
						' CheckBarcodeAab is set. Otherwise the cursor simply rests on the row.
						If bFnd Then
							
							'該当者あり
							
							If AaxRecordLoader.IniData.CheckBarcodeAab Then
								
								'自動で顧客入力に移る設定の場合
								
								AppForms.o1FrmAaa1.aAaa_Aaa("aab")
								
							End If
							
						Else
							
							'該当者なし
							
							FormUtil.q0Msg = "合致するバーコードが見つかりません。"
							FormUtil.q0Ttl = "■ バーコード照合不合致 ■"
							FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
							
						End If
						
				End Select
				
		End Select
		
	End Sub

	''' <summary>
	''' The URL is taken from column z1ColAabDat1 at the row given by nHedUrl. An unlinked field or
	''' an empty value stops with a message before any confirmation.
	''' </summary>
	Sub LaunchBrowser()
		'URLで、ブラウザを起動する
		
		Dim nNum As Integer = 0	'エラー番号
		Dim qMsg As String = ""
		Dim qUrl As String = ""
		Dim qLft As String
		
		'URLリンクの設定が完了しているか
		If AaxRecordLoader.Header.nHedUrl = 0 Then
			
			'URL未連携
			
			FormUtil.q0Msg = "URL項目が設定されていません。" & vbNewLine _
				 & vbNewLine _
				 & "先に、「基本入力」画面の（文字部）項目紐付けで、URLと紐付けしてください。"
			
			FormUtil.q0Ttl = "■ ブラウザ起動 ■"
			FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
			Exit Sub
			
		End If
		
		'URLの入力があるか
		qUrl = SpreadReader.qXss_GetTxt(AppForms.o1FrmAab1.XssAab1, AppConfig.z1ColAabDat1, AaxRecordLoader.Header.nHedUrl)
		Select Case qUrl
				
			Case = ""
				
				'URL未入力
				
				FormUtil.q0Msg = "URL（Webサイトアドレス）が入力されていません。"
				FormUtil.q0Ttl = "■ ブラウザ起動 ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
				Exit Sub
				
			Case Else
				
				'URL入力済み
				
		End Select
		
		'メッセージ表示
		
		FormUtil.q0Msg = "URL： " & qUrl & vbNewLine _
			 & "　を表示するため、ブラウザを起動します。" & vbNewLine _
			 & vbNewLine _
			 & "よろしいですか？"
		
		FormUtil.q0Ttl = "■ ブラウザ起動 ■"
		' Only a return of 1 from the dialog counts as approval. Any other result, including a
		' timeout, ends the routine silently.
		If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) = 1 Then
			
			'はい
			
			qLft = FormUtil.q_StrLft(qUrl, 4, 0).ToLower
			If qLft <> "http" Then
				
				'「http」がない場合
				
				qUrl = "http://" & qUrl
				
			End If
			
			' The error number and message that b_UrlExe leaves in nNum and qMsg are shown only in
			' the failure branch.
			If MessageForm.b_UrlExe(qUrl, "", nNum, qMsg) Then
				
				
			Else
				
				'エラーあり
				
				FormUtil.q0Msg = "ブラウザ起動中にエラーがありました。" & vbNewLine _
					 & vbNewLine _
					 & "エラー内容(" & nNum.ToString & ")： " & qMsg & vbNewLine _
					 & vbNewLine _
					 & "URL入力内容をご確認ください。"
				
				FormUtil.q0Ttl = "■ ブラウザ起動エラー ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
				
			End If
			
		Else
			
			'いいえ
			
		End If
		
	End Sub

	''' <summary>
	''' The one configured colour is applied to four forms. For the three sheet forms, it also
	''' covers the gray area outside the sheet cells.
	''' </summary>
	Sub aZzc_ClrBakPaint()
		'背景色を再設定する
		
		
		With AppForms.o1FrmAaa1
			
			.BackColor = AppConfig.BackgroundColor
			.PnlMid1.BackColor = AppConfig.BackgroundColor
			.PnlLft1.BackColor = AppConfig.BackgroundColor
			
		End With
		
		With AppForms.o1FrmAas1
			
			.BackColor = AppConfig.BackgroundColor
			.XssAas1.ActiveSheet.GrayAreaBackColor = AppConfig.BackgroundColor
			
		End With
		
		With AppForms.o1FrmAab1
			
			.BackColor = AppConfig.BackgroundColor
			.XssAab1.ActiveSheet.GrayAreaBackColor = AppConfig.BackgroundColor
			
		End With
		
		With AppForms.o1FrmAah1
			
			.BackColor = AppConfig.BackgroundColor
			.XssAah1.ActiveSheet.GrayAreaBackColor = AppConfig.BackgroundColor
			
		End With
		
	End Sub

	''' <summary>
	''' nKnd selects the operation: 11 and 21 import, 12 and 22 export, and the tens digit picks the
	''' list or history sheet. nRowEnd is only computed for the exports and stays 0 for imports.
	''' </summary>
	Sub RunImportExport(nKnd As Integer)
		'データ入出力処理
		
		Dim nRowEnd As Integer = 0
		Dim qDtlBas As String = ""
		Dim qFldBas As String = ""
		Dim qFldMrkU As String = ""
		
		
		'１件以上あるか
		
		Select Case nKnd
				
			Case 12
				
				'一覧選択エクスポート
				
				nRowEnd = AppForms.o1FrmAas1.XssAas1.ActiveSheet.RowCount
				
			Case 22
				
				'履歴入力エクスポート
				
				nRowEnd = nZzc_AahExiRowS()
				
				' A history export with no rows stops here, and the cursor and status label are
				' still reset at LblEnd.
				If nRowEnd = 0 Then
					
					'１件もない
					
					FormUtil.q0Msg = "エクスポートする「履歴入力」データがありません。"
					FormUtil.q0Ttl = "■ 「履歴入力」エクスポート ■"
					FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
					GoTo LblEnd
					
				End If
				
		End Select
		
		' The transfer state is reset before Kind and nRowEnd are set, so the dialog sees only
		' this call's values. IsEntered is read after the dialog returns.
		ResetDioState()
		With CurrentTransfer
			
			.Kind = nKnd
			.nRowEnd = nRowEnd
			
		End With
		
		AppForms.aZzb_Aaa("dio1")
		If CurrentTransfer.IsEntered Then
			
			'入出力処理実行
			
			With AppForms.o1FrmAaa1
				
				Select Case nKnd
						
					Case 11, 21
						
						.StaLbl1.Text = "　インポート処理中です・・・"
						
					Case Else
						
						.StaLbl1.Text = "　エクスポート処理中です・・・"
						
				End Select
				
				' The status text and wait cursor are painted with Refresh before the long work
				' starts. Every path, including failures, restores them at LblEnd.
				.Cursor = Cursors.WaitCursor
				.Refresh()
				
			End With
			
			With AaxRecordLoader.LocalData
				
				' qFldMrkU and qFldBas are filled once from the mark field and date settings and
				' passed unchanged to whichever importer or exporter runs.
				aZzc_GetMrk(.ComboMarkField, .ComboMarkDate, qFldMrkU, qFldBas)
				
			End With
			
			Select Case nKnd
					
				Case 11
					
					'一覧選択インポート
					qDtlBas = "「一覧選択」インポート"
					
					' A failed operation jumps past the completion message. Each of the four
					' handlers follows the same pattern.
					If ImportAas(qFldMrkU, qFldBas) = False Then GoTo LblEnd
					
				Case 12
					
					'一覧選択エクスポート
					qDtlBas = "「一覧選択」エクスポート"
					
					If bZzc_DioAasExp(qFldMrkU, qFldBas) = False Then GoTo LblEnd
					
				Case 21
					
					'履歴入力インポート
					qDtlBas = "「履歴入力」インポート"
					
					If ImportAah(qFldMrkU, qFldBas) = False Then GoTo LblEnd
					
				Case 22
					
					'履歴入力エクスポート
					qDtlBas = "「履歴入力」エクスポート"
					
					If bZzc_DioAahExp(qFldMrkU, qFldBas) = False Then GoTo LblEnd
					
				Case Else
					
			End Select
			
			'終了メッセージあり
			If AaxRecordLoader.IniData.CheckDialogFinish Then
				
				FormUtil.q0Msg = qDtlBas & "しました。"
				FormUtil.q0Ttl = "■ " & qDtlBas & " ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(1, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
				
			End If
			
		End If
		
LblEnd:
		'表示を元に戻す
		With AppForms.o1FrmAaa1
			
			.StaLbl1.Text = ""
			.Cursor = Cursors.Default
			
		End With
		
	End Sub

	''' <summary>
	''' Only slot 1 of the key arrays is used, holding the ID and 1-based row of the active list
	''' row, and a count of 1 is passed to ProcessFile.
	''' </summary>
	Sub CopyCustomerFile()
		'顧客ファイルのコピー
		
		Dim bAas As Boolean = False
		Dim nRtnGet As Integer = 0
		Dim nGrp As Integer = 0
		Dim nRowFoc As Integer = 0
		Dim qSky As String = ""
		Dim qStt As String = ""
		Dim qMsgGet As String = ""
		Dim qDir As String = ""
		Dim nKeyRow(2) As Integer
		Dim qKeyVal(2) As String
		
		'対象の顧客ファイルIDを取得
		With AppForms.o1FrmAas1
			
			nRowFoc = .XssAas1.ActiveSheet.ActiveRowIndex + 1
			
			qKeyVal(1) = SpreadReader.qXss_Idz(.XssAas1, 0, nRowFoc)
			nKeyRow(1) = nRowFoc
			
		End With
		
		' With a group limit of 1, the copy stays in the current group, so only capacity and
		' confirmation are checked. With a higher limit, the user first picks a target group.
		Select Case o1Max.GroupLimit
				
			Case Is = 1
				
				'最大グループ数が１の場合
				
				'グループ１件まで（更新ありの場合、新規１件まで）登録可能
				
				If bZzc_AasRowPls(FormUtil.o0App.nGrpNow, 1, bAas) = False Then GoTo LblEnd
				
				If bAas = False Then
					
					'登録最大数以上の場合
					
					FormUtil.q0Msg = "顧客ファイルをコピーすると、最大1グループ保存数（" _
						 & Format(o1Max.nAasRowS, "###,###,##0") & "）をこえるため、顧客ファイルをコピーできません。"
					
					FormUtil.q0Ttl = "■ 最大1グループ保存数オーバー ■"
					FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
					
					GoTo LblEnd
					
				End If
				
				'現在の顧客ファイルをコピーしてよいか
				
				FormUtil.q0Msg = "現在の顧客ファイル（" & nRowFoc.ToString & "行目）をコピーします。" & vbNewLine _
					 & vbNewLine _
					 & "顧客ファイルをコピーしてよろしいですか？"
				
				FormUtil.q0Ttl = "■ 顧客ファイルコピー ■"
				If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
					GoTo LblEnd
				End If
				
				nGrp = FormUtil.o0App.nGrpNow
				
			Case Else
				
				'最大グループ数が２以上の場合
				
				'先にコピー先のグループを選択
				
				ResetSelectState()
				' Selection is preset to the current group so the picker opens on it. When
				' IsEntered comes back False, the user cancelled.
				With CurrentSelection
					
					.Selection = FormUtil.o0App.nGrpNow
					
					'選択画面を開く
					AppForms.aZzb_Aaa("selg")
					
				End With
				
				With CurrentSelection
					
					If .IsEntered Then
						
						nGrp = .Selection
						
					Else
						
						GoTo LblEnd	'中止
						
					End If
					
				End With
				
				aZzc_Msg(True, "　しばらくお待ちください・・・")
				
				If TryAcquireGroup(nGrp) = False Then
					
					'エラーの場合
					GoTo LblEnd
					
				End If
				
				'サーバーとの比較
				
				If nGrp <> FormUtil.o0App.nGrpNow Then
					
					With FormUtil.o0App
						' Mode 1 marks the group pair as in use. The mode 2 call at LblEnd
						' releases it on every exit path.
						FormUtil.b0Dmy = CloudSync.bSky_UseSttEnd(1 _
							, .qNbx, .nGrpNow, nGrp, "", 0, "")
					End With
					
					With FormUtil.o0App
						
						Select Case .nKndEdi
								
							Case = 2
								
								'サーバーに接続し、顧客ファイルをダウンロード
								qDir = CloudSync.o0SksA(.nSvrNbr).qFtpSkyDat & .qNbx & "/"
								
						End Select
						
					End With
					
					Select Case FormUtil.o0App.nKndEdi
							
						Case = 2
							
							' The target group's "bas" file is downloaded into the local data
							' folder before the capacity check, so the check and the copy work on
							' the server's current content.
							If CloudSync.bSky_DwlFilEch(FormUtil.o0App.nSvrNbr _
									, qDir, GetDataFolder() _
									, GetFileName("bas", nGrp, 0), nRtnGet, qMsgGet) = False Then
								
								'エラーの場合
								
								GoTo LblEnd
								
							End If
							
					End Select
					
				End If
				
				' Capacity is checked against the target group after any download.
				If bZzc_AasRowPls(nGrp, 1, bAas) = False Then GoTo LblEnd
				
				aZzc_Msg(False, "　しばらくお待ちください・・・")
				
				' qSky names the target in the confirmation text, and qStt prefixes the over-limit
				' message only when the target is another group.
				If nGrp = FormUtil.o0App.nGrpNow Then
					
					qSky = "同一グループ"
					qStt = ""
					
				Else
					
					qSky = "「" & FormUtil.o0GrpA(nGrp).qGrp & "」グループ"
					qStt = qSky & "に"
					
				End If
				
				If bAas = False Then
					
					'登録最大数以上の場合
					
					FormUtil.q0Msg = qStt & "顧客ファイルをコピーすると、最大1グループ保存数（" _
						 & Format(o1Max.nAasRowS, "###,###,##0") & "）をこえるため、顧客ファイルをコピーできません。"
					
					FormUtil.q0Ttl = "■ 最大1グループ保存数オーバー ■"
					FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
					
					GoTo LblEnd
					
				End If
				
				'現在の顧客ファイルをコピーしてよいか
				
				FormUtil.q0Msg = "現在の顧客ファイル（" & nRowFoc.ToString & "行目）を、" & qSky & "にコピーします。" & vbNewLine _
					 & vbNewLine _
					 & "顧客ファイルをコピーしてよろしいですか？"
				
				FormUtil.q0Ttl = "■ 顧客ファイルコピー ■"
				If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
					GoTo LblEnd
				End If
				
				
		End Select
		
		aZzc_Msg(True, "　しばらくお待ちください・・・")
		
		' The "cpy" operation runs from the current group to nGrp. The upload and the completion
		' message happen only if it succeeds.
		If AaxRecordLoader.ProcessFile("cpy", FormUtil.o0App.nGrpNow, nGrp _
				, 1, qKeyVal, nKeyRow) Then
			
			If nGrp <> FormUtil.o0App.nGrpNow Then
				
				Select Case FormUtil.o0App.nKndEdi
						
					Case = 2
						
						'サーバーに接続し、顧客ファイルをアップロード
RtyUpl:
						qDir = CloudSync.o0SksA(FormUtil.o0App.nSvrNbr).qFtpSkyDat & FormUtil.o0App.qNbx & "/"
						If CloudSync.bSky_UplFilEch(FormUtil.o0App.nSvrNbr _
								, qDir, GetDataFolder() _
								, GetFileName("bas", nGrp, 0), nRtnGet, qMsgGet) = False Then
							
							'エラーの場合
							If MessageForm.b_ErrRetry(nRtnGet, "クラウドエラー", qMsgGet) Then GoTo RtyUpl
							GoTo LblEnd
							
						End If
						
				End Select
				
			End If
			
			aZzc_NavDsp()
			
			If AaxRecordLoader.IniData.CheckDialogFinish Then
				
				FormUtil.q0Msg = "顧客ファイルを コピーしました。"
				FormUtil.q0Ttl = "■ 顧客ファイルコピー ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(1, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
				
			End If
			
		End If	'ファイルコピーの場合
		
' Every path reaches LblEnd, including cancellation and the single-group path, so release mode 2
' and hiding the wait message run even when no in-use mark was set.
LblEnd:
		'使用中解除
		FormUtil.b0Dmy = CloudSync.bSky_UseSttEnd(2, FormUtil.o0App.qNbx, FormUtil.o0App.nGrpNow, 0, "", 0, "")
		
		aZzc_Msg(False, "　しばらくお待ちください・・・")
		
	End Sub

	''' <summary>
	''' Deletion has no group or cloud step. Confirmation is asked only when CheckConfirmDelete is
	''' set.
	''' </summary>
	Sub aZzc_FilDel()
		'顧客ファイルの削除
		
		Dim nRowFoc As Integer = 0
		Dim nKeyRow(2) As Integer
		Dim qKeyVal(2) As String
		
		'対象の顧客ファイルIDを取得
		With AppForms.o1FrmAas1
			
			nRowFoc = .XssAas1.ActiveSheet.ActiveRowIndex + 1
			
			qKeyVal(1) = SpreadReader.qXss_Idz(.XssAas1, 0, nRowFoc)
			nKeyRow(1) = nRowFoc
			
		End With
		
		If AaxRecordLoader.IniData.CheckConfirmDelete Then
			
			'削除前に確認する場合
			
			FormUtil.q0Msg = "現在の顧客ファイル（" & nRowFoc.ToString & "行目）を削除します。" & vbNewLine _
				 & vbNewLine _
				 & "顧客ファイルを削除してよろしいですか？"
			
			FormUtil.q0Ttl = "■ 顧客ファイル削除 ■"
			If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
				GoTo LblEnd
			End If
			
		End If
		
		aZzc_Msg(True, "　しばらくお待ちください・・・")
		
		If AaxRecordLoader.ProcessFile("del", FormUtil.o0App.nGrpNow, 0 _
				, 1, qKeyVal, nKeyRow) Then
			
			If AaxRecordLoader.IniData.CheckDialogFinish Then
				
				FormUtil.q0Msg = "顧客ファイルを 削除しました。"
				FormUtil.q0Ttl = "■ 顧客ファイル削除 ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(1, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
				
			End If
			
			' The list is reloaded with the deleted row's number. If the reload fails, FlowState
			' is set to "abt" and the main form is closed, ending the session.
			If LoadAasSheet(nRowFoc, 0, 0, True) = False Then
				
				'エラーの場合
				
				AppConfig.FlowState = "abt"	'強制終了
				AppForms.o1FrmAaa1.Close()
				
			End If
			
		End If
		
LblEnd:
		aZzc_Msg(False, "　しばらくお待ちください・・・")
		
	End Sub

	''' <summary>
	''' Same flow as CopyCustomerFile with the "mve" operation. The single-group path skips the
	''' capacity check, because moving within one group adds no row.
	''' </summary>
	Sub MoveCustomerFile()
		'顧客ファイルの移動
		
		Dim bAas As Boolean = False
		Dim nRtnGet As Integer = 0
		Dim nGrp As Integer = 0
		Dim nRowFoc As Integer = 0
		Dim qSky As String = ""
		Dim qStt As String = ""
		Dim qMsgGet As String = ""
		Dim qDir As String = ""
		Dim nKeyRow(2) As Integer
		Dim qKeyVal(2) As String
		
		'対象の顧客ファイルIDを取得
		With AppForms.o1FrmAas1
			
			nRowFoc = .XssAas1.ActiveSheet.ActiveRowIndex + 1
			
			qKeyVal(1) = SpreadReader.qXss_Idz(.XssAas1, 0, nRowFoc)
			nKeyRow(1) = nRowFoc
			
		End With
		
		Select Case o1Max.GroupLimit
				
			Case Is = 1
				
				'最大グループ数が１の場合
				
				'現在の顧客ファイルを移動してよいか
				
				FormUtil.q0Msg = "現在の顧客ファイル（" & nRowFoc.ToString & "行目）を移動します。" & vbNewLine _
					 & vbNewLine _
					 & "顧客ファイルを移動してよろしいですか？"
				
				FormUtil.q0Ttl = "■ 顧客ファイル移動 ■"
				If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
					GoTo LblEnd
				End If
				
				nGrp = FormUtil.o0App.nGrpNow
				
			Case Else
				
				'最大グループ数が２以上の場合
				
				'先に移動先のグループを選択
				
				ResetSelectState()
				With CurrentSelection
					
					.Selection = FormUtil.o0App.nGrpNow
					
					'選択画面を開く
					AppForms.aZzb_Aaa("selg")
					
				End With
				
				With CurrentSelection
					
					If .IsEntered Then
						
						nGrp = .Selection
						
					Else
						
						GoTo LblEnd	'中止
						
					End If
					
				End With
				
				
				aZzc_Msg(True, "　しばらくお待ちください・・・")
				
				If TryAcquireGroup(nGrp) = False Then
					
					'エラーの場合
					GoTo LblEnd
					
				End If
				
				'サーバーとの比較
				
				If nGrp <> FormUtil.o0App.nGrpNow Then
					
					With FormUtil.o0App
						FormUtil.b0Dmy = CloudSync.bSky_UseSttEnd(1 _
							, .qNbx, .nGrpNow, nGrp, "", 0, "")
					End With
					
					With FormUtil.o0App
						
						Select Case .nKndEdi
								
							Case = 2
								
								'サーバーに接続し、顧客ファイルをダウンロード
								qDir = CloudSync.o0SksA(.nSvrNbr).qFtpSkyDat & .qNbx & "/"
								
						End Select
						
					End With
					
					
					Select Case FormUtil.o0App.nKndEdi
							
						Case = 2
							
							If CloudSync.bSky_DwlFilEch(FormUtil.o0App.nSvrNbr _
									, qDir, GetDataFolder() _
									, GetFileName("bas", nGrp, 0), nRtnGet, qMsgGet) = False Then
								
								'エラーの場合
								
								GoTo LblEnd
								
							End If
							
					End Select
					
				End If
				
				If bZzc_AasRowPls(nGrp, 1, bAas) = False Then GoTo LblEnd
				
				aZzc_Msg(False, "　しばらくお待ちください・・・")
				
				If nGrp = FormUtil.o0App.nGrpNow Then
					
					qSky = "同一グループ"
					qStt = ""
					
				Else
					
					qSky = "「" & FormUtil.o0GrpA(nGrp).qGrp & "」グループ"
					qStt = qSky & "に"
					
					' Capacity is checked only when the target differs from the current group.
					If bAas = False Then
						
						'登録最大数以上の場合
						
						FormUtil.q0Msg = qStt & "顧客ファイルを移動すると、最大1グループ保存数（" _
							 & Format(o1Max.nAasRowS, "###,###,##0") & "）をこえるため、顧客ファイルを移動できません。"
						
						FormUtil.q0Ttl = "■ 最大1グループ保存数オーバー ■"
						FormUtil.n0Dmy = MessageForm.n_MsgBox(3, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True)
						
						GoTo LblEnd
						
					End If
					
				End If
				
				'現在の顧客ファイルを移動してよいか
				
				FormUtil.q0Msg = "現在の顧客ファイル（" & nRowFoc.ToString & "行目）を、" & qSky & "に移動します。" & vbNewLine _
					 & vbNewLine _
					 & "顧客ファイルを移動してよろしいですか？"
				
				FormUtil.q0Ttl = "■ 顧客ファイル移動 ■"
				If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
					GoTo LblEnd
				End If
				
				
		End Select
		
		aZzc_Msg(True, "　しばらくお待ちください・・・")
		
		' The "mve" operation runs from the current group to nGrp. A target in another group is
		' then uploaded with the same retry loop as the copy.
		If AaxRecordLoader.ProcessFile("mve", FormUtil.o0App.nGrpNow, nGrp _
				, 1, qKeyVal, nKeyRow) Then
			
			If nGrp <> FormUtil.o0App.nGrpNow Then
				
				Select Case FormUtil.o0App.nKndEdi
						
					Case = 2
						
						'サーバーに接続し、顧客ファイルをアップロード
RtyUpl:
						qDir = CloudSync.o0SksA(FormUtil.o0App.nSvrNbr).qFtpSkyDat & FormUtil.o0App.qNbx & "/"
						If CloudSync.bSky_UplFilEch(FormUtil.o0App.nSvrNbr _
								, qDir, GetDataFolder() _
								, GetFileName("bas", nGrp, 0), nRtnGet, qMsgGet) = False Then
							
							'エラーの場合
							If MessageForm.b_ErrRetry(nRtnGet, "クラウドエラー", qMsgGet) Then GoTo RtyUpl
							GoTo LblEnd
							
						End If
						
				End Select
				
			End If
			
			
			aZzc_NavDsp()
			
			If AaxRecordLoader.IniData.CheckDialogFinish Then
				
				FormUtil.q0Msg = "顧客ファイルを 移動しました。"
				FormUtil.q0Ttl = "■ 顧客ファイル移動 ■"
				FormUtil.n0Dmy = MessageForm.n_MsgBox(1, FormUtil.q0Msg, FormUtil.q0Ttl, 10, True)
				
			End If
			
		End If	'ファイル移動の場合
		
LblEnd:
		'使用中解除
		FormUtil.b0Dmy = CloudSync.bSky_UseSttEnd(2, FormUtil.o0App.qNbx, FormUtil.o0App.nGrpNow, 0, "", 0, "")
		
		aZzc_Msg(False, "　しばらくお待ちください・・・")
		
	End Sub

	''' <summary>
	''' qMsg, supplied by the caller, heads the optional confirmation. Declining returns before any
	''' state is touched.
	''' </summary>
	Sub ClearFilter(bCnf As Boolean, qMsg As String, bLod As Boolean)
		'絞込を解除する
		
		If bCnf Then
			
			'解除確認あり
			
			FormUtil.q0Msg = qMsg & vbNewLine _
				 & vbNewLine _
				 & "絞り込みを解除してよろしいですか？"
			
			FormUtil.q0Ttl = "■ 絞り込み解除 ■"
			If MessageForm.n_MsgBox(2, FormUtil.q0Msg, FormUtil.q0Ttl, 30, True) <> 1 Then
				Exit Sub
			End If
			
		End If
		
		' Both the search and schedule conditions are reset, and the filter label and button then
		' show the unfiltered state.
		ResetSearchState()
		ResetScheduleState()
		
		With AppForms.o1FrmAas1
			
			With .LblFlt1
				
				.Text = "未実行"
				.BackColor = Color.Transparent
				
			End With
			
			.BtnFlt1.Enabled = False
			
		End With
		
		If bLod Then
			
			'読込する場合
			
			If LoadAasSheet(-1, 0, 0, True) = False Then
				
				'エラーの場合
				
				AppConfig.FlowState = "abt"	'強制終了
				AppForms.o1FrmAaa1.Close()
				
			End If
			
		End If
		
	End Sub

End Module
