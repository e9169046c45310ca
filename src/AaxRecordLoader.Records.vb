' Loads, copies, moves and deletes rows of the TblAax table in a group's Access database file,
' whose path is built from the data folder and that group's "bas" file name. LoadAasSheet binds
' the whole filtered and sorted table to the list sheet on the Aas1 form. LoadAaxRecord then takes
' the id from that sheet's current row, reads that one record and spreads its clip strings over
' the Aab1 and Aah1 editing sheets. TransferRecords and DeleteRecords take ids and row numbers
' chosen on the list sheet, change the database inside transactions and only then remove the
' matching list rows. ReadBaseIndex reports the highest id in a group's table, and every function
' reports failure through its error number and message arguments rather than by throwing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Web
Imports GrapeCity.Win.PluginInputMan
Imports System.Data
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Math
Imports System.DBNull

Partial Module AaxRecordLoader

#Region "ファイル抽出"
    '---------------------------------------------------------------------------
    '   機能：　ファイル処理フォームの読込処理
    '   戻値：　TRUE=正常終了、False=エラー
    '---------------------------------------------------------------------------
    Private Function LoadAasSheet(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean

        ' Set to False first so that every GoTo PrcErr exit, which skips the final True
        ' assignment, returns False.
        LoadAasSheet = False
        '----- << ローカル変数の宣言 >> -----
        Dim nCol As Integer
        Dim nRow As Integer

        Dim qConStr As String
        Dim qSqlStr As String
        Dim qBasStr As String
        Dim qSrtStr As String

        ' Per-column format flags and number kinds for the amount columns; LoadHeaderArrays
        ' receives these and must supply entries 1 to 12 before the formatting loop below reads
        ' them.
        Dim sLc(0) As Boolean
        Dim nLc(0) As Integer

        ' Sheet column numbers for each field group, indexed from 1; entry 0 of each array is left
        ' unused.
        Dim nAahFldA(13) As Integer
        Dim nAadFldA(13) As Integer
        Dim nAanFldA(13) As Integer
        Dim nAabFldA(37) As Integer
        Dim nCot As Integer

        '----- << ファイルデータを読む >>
        '****データファイル定義とサーチ***************************
        nCot = 1
        ' Text fields 1 to 36 go to sheet columns 1 to 36.
        For nRow = 1 To 36
            nAabFldA(nRow) = nCot
            nCot = nCot + 1
        Next nRow
        ' Date fields take columns 37 to 48, amounts 49 to 60 and check flags 61 to 72, so the
        ' four groups fill columns 1 to 72 with no gap and the fixed bindings continue at 73.
        nCot = 37
        For nRow = 1 To 12
            nAahFldA(nRow) = nCot
            nCot = nCot + 1
        Next nRow

        nCot = 49
        For nRow = 1 To 12
            nAanFldA(nRow) = nCot
            nCot = nCot + 1
        Next nRow
        nCot = 61
        For nRow = 1 To 12
            nAadFldA(nRow) = nCot
            nCot = nCot + 1
        Next nRow


        ' Database file of the group currently selected in the application.
        qBasStr = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)
        qSrtStr = qZzf_SrtStr()
        ' Jet 4.0 OLE DB connection string for the password-protected Access file.
        qConStr = "Provider=Microsoft.JET.OLEDB.4.0;data source=" & qBasStr _
                  & ";Jet OLEDB:Database Password=" & "YOUR_DB_PASSWORD" & ";"

        ' SearchData.Sql and ScheduleData.Sql add the filter text and qZzf_SrtStr adds the
        ' ordering text, so each must be a complete SQL fragment that fits after the table name in
        ' this order.
        qSqlStr = "SELECT * FROM TblAax" & ActionHelpers.SearchData.Sql & ActionHelpers.ScheduleData.Sql & qSrtStr & ";"
        Try
            Dim cn As New OleDb.OleDbConnection(qConStr)
            Dim ds As New DataSet
            Dim ad As New OleDb.OleDbDataAdapter(qSqlStr, cn)
            ' Fill opens the closed connection, reads every matching row into a DataSet table
            ' named TblAax and closes the connection again.
            ad.Fill(ds, "TblAax")

            With AppForms.o1FrmAas1.XssAas1
                ' Layout stays suspended while more than 70 columns are bound and formatted, and
                ' is resumed once at the end.
                .SuspendLayout()


                With .ActiveSheet
                    ' Only the columns bound explicitly below are shown; without this the sheet
                    ' would generate a column for every field of the table.
                    .AutoGenerateColumns = False
                    .DataSource = ds
                    .BindDataColumn(nAabFldA(1), "qStr01")
                    .BindDataColumn(nAabFldA(2), "qStr02")
                    .BindDataColumn(nAabFldA(3), "qStr03")
                    .BindDataColumn(nAabFldA(4), "qStr04")
                    .BindDataColumn(nAabFldA(5), "qStr05")
                    .BindDataColumn(nAabFldA(6), "qStr06")
                    .BindDataColumn(nAabFldA(7), "qStr07")
                    .BindDataColumn(nAabFldA(8), "qStr08")
                    .BindDataColumn(nAabFldA(9), "qStr09")
                    .BindDataColumn(nAabFldA(10), "qStr10")
                    .BindDataColumn(nAabFldA(11), "qStr11")
                    .BindDataColumn(nAabFldA(12), "qStr12")
                    .BindDataColumn(nAabFldA(13), "qStr13")
                    .BindDataColumn(nAabFldA(14), "qStr14")
                    .BindDataColumn(nAabFldA(15), "qStr15")
                    .BindDataColumn(nAabFldA(16), "qStr16")
                    .BindDataColumn(nAabFldA(17), "qStr17")
                    .BindDataColumn(nAabFldA(18), "qStr18")
                    .BindDataColumn(nAabFldA(19), "qStr19")
                    .BindDataColumn(nAabFldA(20), "qStr20")
                    .BindDataColumn(nAabFldA(21), "qStr21")
                    .BindDataColumn(nAabFldA(22), "qStr22")
                    .BindDataColumn(nAabFldA(23), "qStr23")
                    .BindDataColumn(nAabFldA(24), "qStr24")
                    .BindDataColumn(nAabFldA(25), "qStr25")
                    .BindDataColumn(nAabFldA(26), "qStr26")
                    .BindDataColumn(nAabFldA(27), "qStr27")
                    .BindDataColumn(nAabFldA(28), "qStr28")
                    .BindDataColumn(nAabFldA(29), "qStr29")
                    .BindDataColumn(nAabFldA(30), "qStr30")
                    .BindDataColumn(nAabFldA(31), "qStr31")
                    .BindDataColumn(nAabFldA(32), "qStr32")
                    .BindDataColumn(nAabFldA(33), "qStr33")
                    .BindDataColumn(nAabFldA(34), "qStr34")
                    .BindDataColumn(nAabFldA(35), "qStr35")
                    .BindDataColumn(nAabFldA(36), "qStr36")

                    .BindDataColumn(nAahFldA(1), "qDte01")
                    .BindDataColumn(nAahFldA(2), "qDte02")
                    .BindDataColumn(nAahFldA(3), "qDte03")
                    .BindDataColumn(nAahFldA(4), "qDte04")
                    .BindDataColumn(nAahFldA(5), "qDte05")
                    .BindDataColumn(nAahFldA(6), "qDte06")
                    .BindDataColumn(nAahFldA(7), "qDte07")
                    .BindDataColumn(nAahFldA(8), "qDte08")
                    .BindDataColumn(nAahFldA(9), "qDte09")
                    .BindDataColumn(nAahFldA(10), "qDte10")
                    .BindDataColumn(nAahFldA(11), "qDte11")
                    .BindDataColumn(nAahFldA(12), "qDte12")

                    .BindDataColumn(nAanFldA(1), "dNum01")
                    .BindDataColumn(nAanFldA(2), "dNum02")
                    .BindDataColumn(nAanFldA(3), "dNum03")
                    .BindDataColumn(nAanFldA(4), "dNum04")
                    .BindDataColumn(nAanFldA(5), "dNum05")
                    .BindDataColumn(nAanFldA(6), "dNum06")
                    .BindDataColumn(nAanFldA(7), "dNum07")
                    .BindDataColumn(nAanFldA(8), "dNum08")
                    .BindDataColumn(nAanFldA(9), "dNum09")
                    .BindDataColumn(nAanFldA(10), "dNum10")
                    .BindDataColumn(nAanFldA(11), "dNum11")
                    .BindDataColumn(nAanFldA(12), "dNum12")

                    .BindDataColumn(nAadFldA(1), "bChk01")
                    .BindDataColumn(nAadFldA(2), "bChk02")
                    .BindDataColumn(nAadFldA(3), "bChk03")
                    .BindDataColumn(nAadFldA(4), "bChk04")
                    .BindDataColumn(nAadFldA(5), "bChk05")
                    .BindDataColumn(nAadFldA(6), "bChk06")
                    .BindDataColumn(nAadFldA(7), "bChk07")
                    .BindDataColumn(nAadFldA(8), "bChk08")
                    .BindDataColumn(nAadFldA(9), "bChk09")
                    .BindDataColumn(nAadFldA(10), "bChk10")
                    .BindDataColumn(nAadFldA(11), "bChk11")
                    .BindDataColumn(nAadFldA(12), "bChk12")

                    ' Summary fields sit in fixed columns 73 to 76, directly after the check
                    ' flags; update date and id go one column to the left of the z1ColAasUpd and
                    ' z1ColAasIdz constants.
                    .BindDataColumn(73, "nAahRowS")
                    .BindDataColumn(74, "nAahChkS")
                    .BindDataColumn(75, "qAahDteLast")
                    .BindDataColumn(76, "dAahSum")
                    .BindDataColumn(z1ColAasUpd - 1, "qUpdDte")
                    .BindDataColumn(z1ColAasIdz - 1, "qIdz")
                End With

                ' Fills the format arrays used just below; the other arguments are shared dummy
                ' arrays whose contents are not used here.
                Call ActionHelpers.LoadHeaderArrays(3, 45, FormUtil.b0DmyA, FormUtil.q0DmyA, FormUtil.b0DmyA, nLc, sLc)
                With AppForms.o1FrmAas1
                    ' Column nCol takes format entry nCol - 49, e.g. column 50 uses entry 1 and
                    ' column 61 uses entry 12.
                    For nCol = 50 To 61
                        nRow = nCol - 50 + 1
                        SpreadReader.aXss_FmtNum(.XssAas1, nCol, -1, sLc(nRow), True, True, True, nLc(nRow), False, 0, 0, False)
                    Next nCol
                    ' Columns 74, 75 and 77 get fixed number formats; column 77 follows the comma
                    ' and kind settings of the summary header.
                    SpreadReader.aXss_FmtNum(.XssAas1, 74, -1, True, True, True, True, 0, False, 0, 0, False)
                    SpreadReader.aXss_FmtNum(.XssAas1, 75, -1, True, True, True, True, 0, False, 0, 0, False)
                    SpreadReader.aXss_FmtNum(.XssAas1, 77, -1,
                            Header.SummaryTotalComma, True, True, True,
                            Header.SummaryTotalKind, False, 0, 0, False)
                End With

                .ResumeLayout()
            End With
            ' Fill returns the connection closed as it found it, so this Close has nothing left
            ' open to release.
            cn.Close()

        Catch ex As Exception
            ' Inside a Catch, VB sets the Err object from the exception, so its number and
            ' description are passed back through the ByRef arguments.
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo PrcErr
        End Try
        '-正常終了-True----------------------------------------------------
        LoadAasSheet = True
        '  ***エラー処理-1*** ******************************************
PrcErr:
    End Function
    ''' <summary>
    ''' Reads the record whose id is on the current row of the list sheet and loads it into the
    ''' editing forms: clip strings go to the Aab1 input sheet, the text boxes and the Aah1 detail
    ''' sheet, and the stored image goes to the second Aab1 sheet.
    ''' </summary>
    Private Function LoadAaxRecord(Optional ByRef nRetErr As Integer = 0, Optional ByRef qRetErr As String = "") As Boolean
        LoadAaxRecord = False
        '----- << ローカル変数の宣言 >> -----
        Dim qSqlStr As String
        Dim qBasStr As String
        Dim qIdz As String
        Dim qInpImg As String       'データ入力プログラムの読込イメージファイル

        Dim nClm As Integer
        Dim nRow As Integer
        Dim nRow1 As Integer
        Dim nRow2 As Integer

        Dim ImgNmeEdt As String
        Dim bOK As Boolean


        ' Temporary image name built from the current date and time, so each load copies the
        ' stored image to a new file in the temp folder and the sheet shows that copy, not the
        ' stored file.
        qInpImg = FormUtil.o0App.qFolTmp & CStr(FormUtil.n_Dte("now")) & CStr(FormUtil.n_Tme("now")) & ".png"

        Dim aaxRec As AaxStr

        qBasStr = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", FormUtil.o0App.nGrpNow, 0)
        ' Id of the selected list row; it is also shown on the Aaa1 form's label.
        qIdz = SpreadReader.qXss_Idz(AppForms.o1FrmAas1.XssAas1, 0, 0)
        AppForms.o1FrmAaa1.LblIdz1.Text = qIdz

        ' The id goes in as a positional OLE DB parameter; this provider matches parameters by
        ' their order, not by the name given to AddWithValue.
        qSqlStr = "SELECT * FROM TblAax" _
                & " WHERE [qIdz]=?;"

        Dim cn As New OleDb.OleDbConnection
        Try
            Dim cm As New OleDb.OleDbCommand
            Dim dr As OleDb.OleDbDataReader = Nothing
            If AccessDatabase.bMdb_Open(cn, qBasStr, "YOUR_DB_PASSWORD", nRetErr, qRetErr) = False Then GoTo PrcErr
            With cm
                .Connection = cn
                .CommandText = qSqlStr
                .CommandType = CommandType.Text
                .Parameters.AddWithValue("@qIdz", qIdz)
                dr = .ExecuteReader()
                '----- << データを読む >> -----
                If dr.Read() Then
                    ' CStr, CInt and CDbl throw on a Null field, and the Catch below turns that
                    ' into a False return with the error text.
                    aaxRec.qClpStr = CStr(dr("qClpStr")).TrimEnd()
                    aaxRec.ClipboardDate = CStr(dr("qClpDte")).TrimEnd()
                    aaxRec.ClipboardAmount = CStr(dr("qClpNum")).TrimEnd()
                    aaxRec.ClipboardFlag = CStr(dr("qClpChk")).TrimEnd()
                    aaxRec.ClipboardOption1 = CStr(dr("qClpObo1")).TrimEnd()
                    aaxRec.ClipboardOption2 = CStr(dr("qClpObo2")).TrimEnd()

                    aaxRec.nXpdRowS = CInt(dr("nXpdRowS"))
                    aaxRec.qClpXpdStr = CStr(dr("qClpXpdStr")).TrimEnd()
                    aaxRec.ClipboardExpandDate = CStr(dr("qClpXpdDte")).TrimEnd()
                    aaxRec.ClipboardExpandAmount = CStr(dr("qClpXpdNum")).TrimEnd()
                    aaxRec.ClipboardExpandFlag = CStr(dr("qClpXpdChk")).TrimEnd()

                    aaxRec.nAahRowS = CInt(dr("nAahRowS"))
                    aaxRec.SummaryFlagCount = CInt(dr("nAahChkS"))
                    aaxRec.nAahDteLast = CInt(dr("nAahDteLast"))
                    aaxRec.qAahDteLast = CStr(dr("qAahDteLast")).TrimEnd()

                    aaxRec.dAahSum = CDbl(dr("dAahSum"))

                    aaxRec.ClipboardSummaryFlag = CStr(dr("qClpAahChk")).TrimEnd()
                    aaxRec.ClipboardSummaryDate = CStr(dr("qClpAahDte")).TrimEnd()
                    aaxRec.qClpAahStr1 = CStr(dr("qClpAahStr1")).TrimEnd()
                    aaxRec.qClpAahStr2 = CStr(dr("qClpAahStr2")).TrimEnd()
                    aaxRec.qClpAahStr3 = CStr(dr("qClpAahStr3")).TrimEnd()
                    aaxRec.qClpAahStr4 = CStr(dr("qClpAahStr4")).TrimEnd()
                    aaxRec.ClipboardSummaryAmount = CStr(dr("qClpAahNum")).TrimEnd()
                    aaxRec.ClipboardSummaryTotal = CStr(dr("qClpAahSum")).TrimEnd()
                    aaxRec.UpdateDate = CStr(dr("qUpdDte")).TrimEnd()
                End If
                dr.Close()
                .Dispose()
            End With
            ' The database is closed before any form is touched; the remaining steps work only on
            ' the record held in memory.
            If AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) = False Then GoTo PrcErr

            With AppForms.o1FrmAab1
                .XssAab1.SuspendLayout()
                ' Arguments run column, row, column, row: text clips fill column 2, rows 1 to 36,
                ' and date, amount and flag clips fill column 10 in row blocks 1 to 12, 13 to 24
                ' and 25 to 36.
                Call SpreadReader.aXss_SetClpFst(.XssAab1, 2, 1, 2, 36, aaxRec.qClpStr, False, True)
                Call SpreadReader.aXss_SetClp(.XssAab1, 10, 1, 10, 12, aaxRec.ClipboardDate, False, True)
                Call SpreadReader.aXss_SetClp(.XssAab1, 10, 13, 10, 24, aaxRec.ClipboardAmount, False, True)
                Call SpreadReader.aXss_SetClp(.XssAab1, 10, 25, 10, 36, aaxRec.ClipboardFlag, False, True)
                .XssAab1.ResumeLayout()
                'イメージの読込
                ImgNmeEdt = AppConfig.q1FolImg & qIdz & "_00.png"
                ' bOK ends True only when the stored image exists and its copy succeeded; in every
                ' other case the image cell is cleared below, so no picture from an earlier record
                ' stays on screen.
                If FormUtil.b_Dir1(ImgNmeEdt, bOK, 0, "") Then
                    If bOK Then
                        If FormUtil.b_FilCpy(True, ImgNmeEdt, qInpImg, 0, "") Then
                            Call SpreadReader.aXss_SetImgFil(.XssAab2, 1, 1, qInpImg, 2)
                        Else
                            bOK = False
                        End If
                    End If
                End If
                If bOK = False Then
                    .XssAab2.ActiveSheet.SetValue(0, 0, Nothing)
                End If

                '---編集エリアからAbh,Aahにかけるエリアを入れる
                .TxtObo1.Text = aaxRec.ClipboardOption1
                .TxtObo2.Text = aaxRec.ClipboardOption2
                .XpdRowS.Text = aaxRec.nXpdRowS.ToString()
                .XpdClpS.Text = aaxRec.qClpXpdStr
                .XpdClpD.Text = aaxRec.ClipboardExpandDate
                .XpdClpN.Text = aaxRec.ClipboardExpandAmount
                .XpdClpC.Text = aaxRec.ClipboardExpandFlag
                Call ActionHelpers.aZzc_AgeYearS()
                Call SpreadReader.aXss_SetTxt(.XssAab2, 1, 14, "更新日： " & aaxRec.UpdateDate)
                '---
                Call ActionHelpers.CheckAabRows(0)
            End With

            '-----Aahムービング
            With AppForms.o1FrmAah1
                Call .XssAah1.SuspendLayout()
                ' The current cell position is saved here and restored after the rows are rebuilt.
                Call SpreadReader.aXss_CelNow(.XssAah1, nClm, nRow1)
                With .XssAah1.ActiveSheet
                    ' Setting the count to 0 first drops every old row and its contents; the sheet
                    ' is then rebuilt with the maximum row count from o1Max.
                    .RowCount = 0
                    .RowCount = ActionHelpers.o1Max.nAahRowS
                End With

                Call SpreadReader.aXss_CelMve(.XssAah1, nClm, nRow1, True, False, False)

                'クリップスの入力
                nRow2 = aaxRec.nAahRowS
                Call SpreadReader.aXss_SetClp(.XssAah1, 1, 1, 1, nRow2, aaxRec.ClipboardSummaryFlag, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 2, 1, 2, nRow2, aaxRec.ClipboardSummaryDate, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 3, 1, 3, nRow2, aaxRec.qClpAahStr1, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 4, 1, 4, nRow2, aaxRec.qClpAahStr2, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 5, 1, 5, nRow2, aaxRec.qClpAahStr3, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 6, 1, 6, nRow2, aaxRec.qClpAahStr4, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 7, 1, 7, nRow2, aaxRec.ClipboardSummaryAmount, False, True)
                Call SpreadReader.aXss_SetClp(.XssAah1, 8, 1, 8, nRow2, aaxRec.ClipboardSummaryTotal, False, True)

                ' Column 8, filled from the summary-total clip, is locked once loaded.
                Call SpreadReader.aXss_CelLok(.XssAah1, 8, -1, Nothing)


                Call ActionHelpers.UpdateHeaderCheckCount(0)
                ' The date column's text as just loaded, over all rows up to the maximum, is kept
                ' in AppConfig.
                AppConfig.ClipboardAahDateChanged = SpreadReader.qXss_GetClp(.XssAah1, 2, 1, 2, ActionHelpers.o1Max.nAahRowS, False)


                ' The cursor goes to the row after the last filled one but never past the sheet:
                ' with 5 filled rows of 20 it lands on row 6, with 20 of 20 it stays on row 20.
                nRow = ActionHelpers.nZzc_AahExiRowS()
                If nRow < ActionHelpers.o1Max.nAahRowS Then
                    nRow = nRow + 1
                End If
                Call SpreadReader.aXss_CelMve(.XssAah1, 1, nRow, False, False, False)
                Call ActionHelpers.aZzc_AahSum(False)
                Call .XssAah1.ResumeLayout()
            End With
        Catch ex As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo PrcErr
        End Try

        '-正常終了-True----------------------------------------------------
        LoadAaxRecord = True
        '  ***エラー処理-1*** ******************************************
PrcErr:
        ' Reached on both the success and the error path, so the connection is closed whenever the
        ' function returns.
        cn.Close()
    End Function
    '--------------------------------------------------------------------------------------------------
    '   機能：　ファイルコピー・移動処理
    '   戻値：　TRUE=正常終了、False=エラー
    '   備考：ファイル処理フォーム（Aas1）からのコピー処理
    '--------------------------------------------------------------------------------------------------
    Private Function TransferRecords(ByVal bMve As Boolean, ByVal nGrpNow As Integer, ByVal nGrpPrc As Integer, ByVal nIdzS As Integer, ByVal qIdzA() As String, ByVal nRowA() As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        ' Copies the records listed in qIdzA(1 to nIdzS) from the nGrpNow database to the nGrpPrc
        ' database under new ids; with bMve set it also deletes each original and then removes the
        ' list rows nRowA(1 to nIdzS) from the Aas1 sheet.
        TransferRecords = False
        '----- << ローカル変数の宣言 >> -----
        Dim bFnd As Boolean = False
        Dim nCot As Integer = 0
        Dim jIdz As Decimal
        Dim qIdzNew As String = ""
        Dim qIdzMax As String = ""
        Dim qBasNow As String = ""
        Dim qBasPrc As String = ""
        Dim qFldStr As String = ""
        Dim qValStr As String = ""
        Dim tr As OleDb.OleDbTransaction
        Dim trNow As OleDb.OleDbTransaction = Nothing

        qBasNow = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrpNow, 0)
        qBasPrc = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrpPrc, 0)
        tr = Nothing
        Dim cnNow As New OleDb.OleDbConnection
        Dim cnPrc As New OleDb.OleDbConnection
        Dim cmNow As New OleDb.OleDbCommand
        Dim cmPrc As New OleDb.OleDbCommand
        Try
            Dim dr As OleDb.OleDbDataReader = Nothing
            If AccessDatabase.bMdb_Open(cnNow, qBasNow, "YOUR_DB_PASSWORD", nRetErr, qRetErr) = False Then GoTo PrcErr
            If AccessDatabase.bMdb_Open(cnPrc, qBasPrc, "YOUR_DB_PASSWORD", nRetErr, qRetErr) = False Then GoTo PrcErr
            ' Highest id currently in the target table; the new ids are numbered on from it.
            If AccessDatabase.bMdb_Idz(cnPrc, "TblAax", "[qIdz]", qIdzMax, nRetErr, qRetErr) = False Then GoTo PrcErr
            jIdz = FormUtil.j_Cchg(qIdzMax)
            cmNow.Connection = cnNow
            cmPrc.Connection = cnPrc
            cmNow.CommandType = CommandType.Text
            cmPrc.CommandType = CommandType.Text
            ' Each connection has its own transaction, so a move's deletes are undone with its
            ' inserts.
            tr = cnPrc.BeginTransaction()
            cmPrc.Transaction = tr
            trNow = cnNow.BeginTransaction() : cmNow.Transaction = trNow
            For nCot = 1 To nIdzS
                ' New ids count up from the target maximum: with a maximum of 120 and three
                ' records, the copies become 121, 122 and 123.
                qIdzNew = (jIdz + nCot).ToString()
                cmNow.CommandText = "SELECT * FROM TblAax WHERE [qIdz]=?;"
                cmNow.Parameters.Clear()
                cmNow.Parameters.AddWithValue("@qIdz", qIdzA(nCot))
                dr = cmNow.ExecuteReader()
                bFnd = False
                If dr.Read() Then
                    bFnd = True
                    ' Builds the column list, the placeholder list and the target command's
                    ' parameters from the source row, giving the copy the new id and a date string
                    ' from q_Dte.
                    BuildCopyFieldList(dr, qIdzNew, FormUtil.q_Dte(-1, False, 11), qFldStr, qValStr, cmPrc.Parameters)
                End If
                ' The reader is closed before the source connection runs the DELETE or the next
                ' SELECT, since OLE DB allows one open reader per connection.
                dr.Close()
                If bFnd Then
                    ' Each record is inserted into the target before its original is deleted;
                    ' neither change is committed until every listed record has been handled.
                    cmPrc.CommandText = "INSERT INTO TblAax(" & qFldStr & ") VALUES (" & qValStr & ");"
                    cmPrc.ExecuteNonQuery()
                    If bMve Then
                        cmNow.CommandText = "DELETE FROM TblAax WHERE [qIdz]=?;"
                        cmNow.Parameters.Clear()
                        cmNow.Parameters.AddWithValue("@qIdz", qIdzA(nCot))
                        cmNow.ExecuteNonQuery()
                    End If
                Else
                    ' A listed id missing from the source stops the whole batch: the GoTo skips
                    ' both commits and PrcErr rolls back every insert and delete made so far.
                    nRetErr = -1
                    qRetErr = "ファイル処理の読込エラーです。"
                    GoTo PrcErr
                End If
            Next nCot
            ' The target transaction is committed first, then the source one.
            tr.Commit()
            trNow.Commit()
            cmPrc.Dispose()
            cmNow.Dispose()
            If AccessDatabase.bMdb_Close(cnPrc, nRetErr, qRetErr) = False Then GoTo PrcErr
            If AccessDatabase.bMdb_Close(cnNow, nRetErr, qRetErr) = False Then GoTo PrcErr
        Catch ex As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo PrcErr
        End Try
        If bMve Then
            With AppForms.o1FrmAas1
                .XssAas1.SuspendLayout()
                ' Runs only after both commits; rows are removed from the last list entry back to
                ' the first, so with nRowA in ascending order each removal leaves the rows still
                ' to go where they were, e.g. rows 3 and 7 are removed as 7, then 3.
                For nCot = nIdzS To 1 Step -1
                    SpreadReader.aXss_RowEdt(.XssAas1, "del", nRowA(nCot), 1, Nothing)
                Next nCot
                .XssAas1.ResumeLayout()
            End With
        End If
        '-正常終了-True----------------------------------------------------
        TransferRecords = True
        '  ***エラー処理-1*** ******************************************
PrcErr:
        ' Rolls back only when the function is failing and disposes the transaction either way; if
        ' tr is still Nothing because an open failed, the resulting exception is absorbed by the
        ' empty Catch.
        Try
            With tr
                If TransferRecords = False Then
                    .Rollback()
                End If
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        Try
            With trNow
                If TransferRecords = False Then .Rollback()
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        ' Both connections are closed on every exit, success or error.
        cnPrc.Close() : cnNow.Close()
    End Function
    ''' <summary>
    ''' Deletes the records with ids qIdzA(1 to nIdzS) from the nGrpNow database in one transaction
    ''' and, once committed, removes the list rows nRowA(1 to nIdzS) from the Aas1 sheet; an id that
    ''' matches no row deletes nothing and does not stop the batch.
    ''' </summary>
    Private Function DeleteRecords(ByVal nGrpNow As Integer, ByVal nIdzS As Integer, ByVal qIdzA() As String, ByVal nRowA() As Integer, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        DeleteRecords = False
        '----- << ローカル変数の宣言 >> -----
        Dim qBasStr As String = ""
        Dim tr As OleDb.OleDbTransaction
        Dim cn As OleDb.OleDbConnection
        Dim cm As OleDb.OleDbCommand
        Dim nRow As Integer

        qBasStr = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrpNow, 0)
        tr = Nothing
        Try
            cn = New OleDb.OleDbConnection
            cm = New OleDb.OleDbCommand
            If AccessDatabase.bMdb_Open(cn, qBasStr, "YOUR_DB_PASSWORD", nRetErr, qRetErr) = False Then GoTo PrcErr
            With cm
                .Connection = cn
                tr = cn.BeginTransaction()
                .Transaction = tr
                .CommandType = CommandType.Text
                For nRow = 1 To nIdzS
                    .CommandText = "DELETE FROM TblAax WHERE [qIdz]=?;"
                    ' The same command is reused for each id, so its parameters are cleared each
                    ' pass to send exactly one value.
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@qIdz", qIdzA(nRow))
                    .ExecuteNonQuery()
                Next nRow
                ' All deletes become permanent together here; an exception before this point
                ' leaves the transaction uncommitted and PrcErr rolls it back.
                tr.Commit()
                .Dispose()
            End With
            If AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) = False Then GoTo PrcErr
        Catch ex As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo PrcErr
        End Try
        With AppForms.o1FrmAas1
            .XssAas1.SuspendLayout()
            ' List rows go from the last entry back to the first, for the same reason as in
            ' TransferRecords, and only after the database commit succeeded.
            For nDel As Integer = nIdzS To 1 Step -1
                SpreadReader.aXss_RowEdt(.XssAas1, "del", nRowA(nDel), 1, Nothing)
            Next nDel
            .XssAas1.ResumeLayout()
        End With
        '-正常終了-True----------------------------------------------------
        DeleteRecords = True
        '  ***エラー処理-1*** ******************************************
PrcErr:
        ' Rolls back only on failure; an exception from a Nothing transaction is absorbed by the
        ' empty Catch.
        Try
            With tr
                If DeleteRecords = False Then
                    .Rollback()
                End If
                .Dispose()
            End With
        Catch ex As Exception
        End Try
        ' Closes the connection on both the success and the error path.
        cn.Close()
    End Function
    ''' <summary>
    ''' Returns through jRetIdz the highest id stored in the group's TblAax, converted to Decimal by
    ''' j_Cchg; TransferRecords reads the same maximum on its own open target connection.
    ''' </summary>
    Private Function ReadBaseIndex(ByVal nGrpNow As Integer, ByRef jRetIdz As Decimal, ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean
        ReadBaseIndex = False
        '----- << ローカル変数の宣言 >> -----
        Dim qIdzMax As String = ""
        Dim qBasStr As String = ""

        qBasStr = ActionHelpers.GetDataFolder() & ActionHelpers.GetFileName("bas", nGrpNow, 0)
        Dim cn As New OleDb.OleDbConnection
        Try
            If AccessDatabase.bMdb_Open(cn, qBasStr, "YOUR_DB_PASSWORD", nRetErr, qRetErr) = False Then GoTo PrcErr
            If AccessDatabase.bMdb_Idz(cn, "TblAax", "[qIdz]", qIdzMax, nRetErr, qRetErr) = False Then GoTo PrcErr
            ' jRetIdz is set only on this path; after a failure it keeps the caller's value.
            jRetIdz = FormUtil.j_Cchg(qIdzMax)
            If AccessDatabase.bMdb_Close(cn, nRetErr, qRetErr) = False Then GoTo PrcErr
        Catch ex As Exception
            With Err()
                nRetErr = .Number
                qRetErr = .Description
            End With
            GoTo PrcErr
        End Try
        '-正常終了-True----------------------------------------------------
        ReadBaseIndex = True
        '  ***エラー処理-1*** ******************************************
PrcErr:
        ' Closes the connection on both the success and the error path.
        cn.Close()
    End Function
#End Region

End Module
