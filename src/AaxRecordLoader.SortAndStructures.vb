Option Strict Off
Option Explicit On

Partial Module AaxRecordLoader
    ''' <summary>
    ''' Builds the ORDER BY clause from the three sort slots in LocalData. Slot 1 is the primary
    ''' key, and slots 2 and 3 break ties. The result starts with a space so it can be appended
    ''' straight to a query, or is empty when no slot maps to a column. Example: SortField1 = 2,
    ''' SortOrder1 = 2, SortField2 = 38, SortOrder2 = 1, SortField3 = 0 gives " ORDER BY
    ''' [qStr01]DESC,[qDte01]ASC".
    ''' </summary>
    Private Function qZzf_SrtStr() As String
        Dim nFld As Integer = 0
        Dim nOdr As Integer = 0
        Dim iCnt As Integer = 0
        Dim wAry As String = ""
        Dim wOrd As String = ""
        Dim w_Sql As String = ""
        ' Code 78 is the highest code that has a column; it maps to [qUpdDte].
        Const cZZZ As Integer = 78
        ' Code 79 has no column in the table below, so a single slot set to 79 is skipped like any
        ' unknown code.
        Const c___ As Integer = 79
        With LocalData
            ' The [qIdz] fallback is used only when all three slots are 79. Slots that are all 0,
            ' as in a fresh LclStr, or all unknown in another way, give an empty string and no
            ' ORDER BY.
            If .SortField1 = c___ AndAlso .SortField2 = c___ AndAlso .SortField3 = c___ Then
                ' The closing bracket ends the identifier, so ASC or DESC can follow without a
                ' space. The loop below builds its terms the same way.
                qZzf_SrtStr = " ORDER BY [qIdz]ASC"
                Exit Function
            End If
            For iCnt = 1 To 3
                Select Case iCnt
                    Case 1
                        nFld = .SortField1 : nOdr = .SortOrder1
                    Case 2
                        nFld = .SortField2 : nOdr = .SortOrder2
                    Case 3
                        nFld = .SortField3 : nOdr = .SortOrder3
                End Select
                ' Reset on each pass so an unknown code does not reuse the previous slot's column.
                wAry = ""
                Select Case nFld
                    ' Code 1 sorts by [qIdz], the same column as the all-79 fallback.
                    Case 1 : wAry = "[qIdz]"
                    ' Codes 2 to 37 map to [qStr01] to [qStr36], with column number = code - 1;
                    ' code 10 gives [qStr09].
                    Case 2 : wAry = "[qStr01]"
                    Case 3 : wAry = "[qStr02]"
                    Case 4 : wAry = "[qStr03]"
                    Case 5 : wAry = "[qStr04]"
                    Case 6 : wAry = "[qStr05]"
                    Case 7 : wAry = "[qStr06]"
                    Case 8 : wAry = "[qStr07]"
                    Case 9 : wAry = "[qStr08]"
                    Case 10 : wAry = "[qStr09]"
                    Case 11 : wAry = "[qStr10]"
                    Case 12 : wAry = "[qStr11]"
                    Case 13 : wAry = "[qStr12]"
                    Case 14 : wAry = "[qStr13]"
                    Case 15 : wAry = "[qStr14]"
                    Case 16 : wAry = "[qStr15]"
                    Case 17 : wAry = "[qStr16]"
                    Case 18 : wAry = "[qStr17]"
                    Case 19 : wAry = "[qStr18]"
                    Case 20 : wAry = "[qStr19]"
                    Case 21 : wAry = "[qStr20]"
                    Case 22 : wAry = "[qStr21]"
                    Case 23 : wAry = "[qStr22]"
                    Case 24 : wAry = "[qStr23]"
                    Case 25 : wAry = "[qStr24]"
                    Case 26 : wAry = "[qStr25]"
                    Case 27 : wAry = "[qStr26]"
                    Case 28 : wAry = "[qStr27]"
                    Case 29 : wAry = "[qStr28]"
                    Case 30 : wAry = "[qStr29]"
                    Case 31 : wAry = "[qStr30]"
                    Case 32 : wAry = "[qStr31]"
                    Case 33 : wAry = "[qStr32]"
                    Case 34 : wAry = "[qStr33]"
                    Case 35 : wAry = "[qStr34]"
                    Case 36 : wAry = "[qStr35]"
                    Case 37 : wAry = "[qStr36]"
                    ' Codes 38 to 49 map to [qDte01] to [qDte12], with number = code - 37; code 45
                    ' gives [qDte08].
                    Case 38 : wAry = "[qDte01]"
                    Case 39 : wAry = "[qDte02]"
                    Case 40 : wAry = "[qDte03]"
                    Case 41 : wAry = "[qDte04]"
                    Case 42 : wAry = "[qDte05]"
                    Case 43 : wAry = "[qDte06]"
                    Case 44 : wAry = "[qDte07]"
                    Case 45 : wAry = "[qDte08]"
                    Case 46 : wAry = "[qDte09]"
                    Case 47 : wAry = "[qDte10]"
                    Case 48 : wAry = "[qDte11]"
                    Case 49 : wAry = "[qDte12]"
                    ' Codes 50 to 61 map to [dNum01] to [dNum12], with number = code - 49; code 55
                    ' gives [dNum06].
                    Case 50 : wAry = "[dNum01]"
                    Case 51 : wAry = "[dNum02]"
                    Case 52 : wAry = "[dNum03]"
                    Case 53 : wAry = "[dNum04]"
                    Case 54 : wAry = "[dNum05]"
                    Case 55 : wAry = "[dNum06]"
                    Case 56 : wAry = "[dNum07]"
                    Case 57 : wAry = "[dNum08]"
                    Case 58 : wAry = "[dNum09]"
                    Case 59 : wAry = "[dNum10]"
                    Case 60 : wAry = "[dNum11]"
                    Case 61 : wAry = "[dNum12]"
                    ' Codes 62 to 73 map to [bChk01] to [bChk12], with number = code - 61; code 70
                    ' gives [bChk09].
                    Case 62 : wAry = "[bChk01]"
                    Case 63 : wAry = "[bChk02]"
                    Case 64 : wAry = "[bChk03]"
                    Case 65 : wAry = "[bChk04]"
                    Case 66 : wAry = "[bChk05]"
                    Case 67 : wAry = "[bChk06]"
                    Case 68 : wAry = "[bChk07]"
                    Case 69 : wAry = "[bChk08]"
                    Case 70 : wAry = "[bChk09]"
                    Case 71 : wAry = "[bChk10]"
                    Case 72 : wAry = "[bChk11]"
                    Case 73 : wAry = "[bChk12]"
                    ' Codes 74 to 77 map to single columns outside the numbered series.
                    Case 74 : wAry = "[nAahRowS]"
                    Case 75 : wAry = "[nAahChkS]"
                    Case 76 : wAry = "[qAahDteLast]"
                    Case 77 : wAry = "[dAahSum]"
                    Case cZZZ : wAry = "[qUpdDte]"
                    ' Zero, negative values, 79 and anything above it leave wAry empty, so the
                    ' slot adds nothing.
                    Case Else
                End Select

                w_Sql = ""
                If wAry <> "" Then
                    w_Sql = wAry
                    ' Only 2 means descending; 0, 1 and any other value sort ascending.
                    If nOdr = 2 Then
                        w_Sql = w_Sql & "DESC"
                    Else
                        w_Sql = w_Sql & "ASC"
                    End If
                    ' Commas go only between terms, so skipped slots leave no empty entries. A
                    ' code chosen in more than one slot is appended each time.
                    If wOrd = "" Then
                        wOrd = w_Sql
                    Else
                        wOrd = wOrd & "," & w_Sql
                    End If
                End If
            Next
            ' The keyword is added only once at least one term exists, so callers get either a
            ' full clause or an empty string.
            If wOrd <> "" Then wOrd = " ORDER BY " & wOrd
        End With
        qZzf_SrtStr = wOrd
    End Function

    ''' <summary>
    ''' In this and the other structures, String members start as Nothing, and numeric and Boolean
    ''' members as 0 and False, until assigned.
    ''' </summary>
    Structure HedStr
        Dim Id As String
        Dim qClpStrUse As String
        Dim qClpStrNme As String
        Dim qClpStrIme As String
        Dim qClpDteUse As String
        Dim ClipboardDateName As String
        Dim qClpNumUse As String
        Dim ClipboardAmountName As String
        Dim ClipboardAmountKind As String
        Dim ClipboardAmountComma As String
        Dim qClpChkUse As String
        Dim ClipboardFlagName As String
        Dim bUseHstRowS As Boolean
        Dim bUseHstChkS As Boolean
        Dim bUseHstDteLast As Boolean
        Dim bUseHstSum As Boolean
        Dim qHstRowS As String
        Dim HistoryFlagCount As String
        Dim qHstDteLast As String
        Dim qHstSum As String
        Dim Extra1 As String
        Dim Extra2 As String
        Dim Extra3 As String
        Dim bUseUpd As Boolean
        Dim Update As String
        Dim Extra4 As String
        Dim Extra5 As String
        Dim Extra6 As String
        Dim bUseAahChk As Boolean
        Dim bUseAahDte As Boolean
        Dim bUseAahStr1 As Boolean
        Dim bUseAahStr2 As Boolean
        Dim bUseAahStr3 As Boolean
        Dim bUseAahStr4 As Boolean
        Dim bUseAahNum As Boolean
        Dim bUseAahSum As Boolean
        Dim SummaryFlag As String
        Dim SummaryDate As String
        Dim SummaryText1 As String
        Dim SummaryText2 As String
        Dim SummaryText3 As String
        Dim SummaryText4 As String
        Dim SummaryAmount As String
        Dim SummaryTotalText As String
        Dim bImeAahStr1 As Boolean
        Dim bImeAahStr2 As Boolean
        Dim bImeAahStr3 As Boolean
        Dim bImeAahStr4 As Boolean
        Dim SummaryAmountKind As Integer
        Dim SummaryTotalKind As Integer
        Dim SummaryAmountComma As Boolean
        Dim SummaryTotalComma As Boolean
        Dim bUseXpdRow As Boolean
        Dim bUseXpdStr As Boolean
        Dim bUseXpdDte As Boolean
        Dim bUseXpdNum As Boolean
        Dim bUseXpdChk As Boolean
        Dim qXpdStr As String
        Dim ExpandDate As String
        Dim ExpandAmount As String
        Dim ExpandFlag As String
        Dim bImeXpdStr As Boolean
        Dim nKtaXpdNum As Integer
        Dim bCmaXpdNum As Boolean
        Dim ClipboardExpand As String
        Dim nHedNot As Integer
        Dim HeaderBarcode As Integer
        Dim HeaderZipCode1 As Integer
        Dim HeaderAddressZip1 As Integer
        Dim HeaderAddress2 As Integer
        Dim HeaderAddress3 As Integer
        Dim HeaderZipCode2 As Integer
        Dim HeaderAddressZip2 As Integer
        Dim HeaderName1 As Integer
        Dim HeaderName2 As Integer
        Dim HeaderName3 As Integer
        Dim HeaderMail As Integer
        Dim nHedUrl As Integer
        Dim HeaderPhone As Integer
        Dim HeaderSchedule As Integer
        Dim nHedAge As Integer
        Dim nHedYearS As Integer
        Dim ExtraFlag As Boolean
        Dim ExtraCount As Integer
        Dim ExtraAmount As Decimal
        Dim ExtraText As String
        Dim SpareExtraText As String
        Dim UpdateDateNumber As Integer
        Dim UpdateTimeNumber As Integer
    End Structure
    'zzzIni_______________________________________________________
    Structure IniStr
        Dim ComboStartAax As Integer
        Dim nJumpAas As Integer
        Dim nJumpPrv As Integer
        Dim nAasFixColS As Integer
        Dim CheckFindImmediate As Boolean
        Dim CheckFindFuzzy As Boolean
        Dim CheckImportFuzzy As Boolean
        Dim CheckImportAab As Boolean
        Dim ComboBarcode As Integer
        Dim nBcfLen As Integer
        Dim CheckBarcodeCd As Boolean
        Dim ComboBarcodeEdit As Integer
        Dim CheckBarcodeAab As Boolean
        Dim CheckAasHistory As Boolean
        Dim CheckAasUpdate As Boolean
        Dim bChkZipPrf As Boolean
        Dim bChkZipWid As Boolean
        Dim bChkMovTab As Boolean
        Dim CheckMoveEnter As Boolean
        Dim nSkdDayS As Integer
        Dim nCboImgMod As Integer
        Dim InvoiceCopy1 As String
        Dim InvoiceCopy2 As String
        Dim InvoiceCopy3 As String
        Dim InvoicePeriod1 As String
        Dim InvoicePeriod2 As String
        Dim InvoicePeriod3 As String
        Dim CheckDialogFinish As Boolean
        Dim CheckConfirmDelete As Boolean
        Dim MailAddress As String
        Dim MailName As String
        Dim MailTitle As String
        Dim CheckMailName As Boolean
        Dim MailSmtpServer As String
        Dim qMlxPort As String
        Dim MailUser As String
        Dim MailPassword As String
        Dim CheckMailBcc As Boolean
        Dim MailBody As String
    End Structure
    'zzzLcl_______________________________________________________
    Structure LclStr
        Dim FolderPath As String
        Dim FilePath As String
        Dim CheckInvoiceCopy As Boolean
        Dim bChkPaper As Boolean
        Dim bChkPassive As Boolean
        Dim ComboBackup As Integer
        Dim CheckSkyMdb As Boolean
        Dim CheckSkyTemplate As Boolean
        Dim ClipboardAasWidth As String
        Dim ClipboardAabWidth As String
        Dim ClipboardAahWidth As String
        Dim ClipboardExpandWidth As String
        Dim ClipboardMasWidth As String
        Dim ImportHeader As Integer
        Dim PrefixKind As Integer
        Dim MasterFuzzy As Boolean
        Dim MasterLearn As Boolean
        Dim bMasDel As Boolean
        Dim ComboMarkField As Integer
        Dim ComboMarkDate As Integer
        Dim bAddHed As Boolean
        Dim bExpHst As Boolean
        Dim bExpUpd As Boolean
        ''' <summary>
        ''' SortField1 to SortField3 hold the codes decoded by qZzf_SrtStr, and SortOrder1 to
        ''' SortOrder3 their directions, with 2 meaning descending. SortFieldHeader and
        ''' SortOrderHeader are not read there.
        ''' </summary>
        Dim SortField1 As Integer
        Dim SortOrder1 As Integer
        Dim SortField2 As Integer
        Dim SortOrder2 As Integer
        Dim SortField3 As Integer
        Dim SortOrder3 As Integer
        Dim SortFieldHeader As Integer
        Dim SortOrderHeader As Integer
        Dim PrintChanged As Boolean
        Dim bPrnMono As Boolean
        Dim bPrvCustom As Boolean
        Dim dPrvZoom As Double
        Dim PreviewSmooth As Boolean
        Dim bPrvMono As Boolean
    End Structure
    Structure MasStr
        Dim Price As Integer
        Dim Kind As Integer
        Dim nRowS As Integer
        Dim Clipboard As String
        Dim KindText As String
        Dim Immediate As Boolean
        Dim nLen As Integer
        Dim Enter As Boolean
        Dim Selection As String
    End Structure
    ''' <summary>
    ''' Several members share names with columns in the sort table, such as qStr01 to qStr36, dNum01
    ''' to dNum12, nAahRowS, qAahDteLast and dAahSum.
    ''' </summary>
    Structure AaxStr
        Dim Id As String
        Dim qStr01 As String
        Dim qStr02 As String
        Dim qStr03 As String
        Dim qStr04 As String
        Dim qStr05 As String
        Dim qStr06 As String
        Dim qStr07 As String
        Dim qStr08 As String
        Dim qStr09 As String
        Dim qStr10 As String
        Dim qStr11 As String
        Dim qStr12 As String
        Dim qStr13 As String
        Dim qStr14 As String
        Dim qStr15 As String
        Dim qStr16 As String
        Dim qStr17 As String
        Dim qStr18 As String
        Dim qStr19 As String
        Dim qStr20 As String
        Dim qStr21 As String
        Dim qStr22 As String
        Dim qStr23 As String
        Dim qStr24 As String
        Dim qStr25 As String
        Dim qStr26 As String
        Dim qStr27 As String
        Dim qStr28 As String
        Dim qStr29 As String
        Dim qStr30 As String
        Dim qStr31 As String
        Dim qStr32 As String
        Dim qStr33 As String
        Dim qStr34 As String
        Dim qStr35 As String
        Dim qStr36 As String
        Dim qClpStr As String
        Dim qStrX As String
        Dim DateNumber01 As Integer
        Dim DateNumber02 As Integer
        Dim DateNumber03 As Integer
        Dim DateNumber04 As Integer
        Dim DateNumber05 As Integer
        Dim DateNumber06 As Integer
        Dim DateNumber07 As Integer
        Dim DateNumber08 As Integer
        Dim DateNumber09 As Integer
        Dim DateNumber10 As Integer
        Dim DateNumber11 As Integer
        Dim DateNumber12 As Integer
        Dim DateText01 As String
        Dim DateText02 As String
        Dim DateText03 As String
        Dim DateText04 As String
        Dim DateText05 As String
        Dim DateText06 As String
        Dim DateText07 As String
        Dim DateText08 As String
        Dim DateText09 As String
        Dim DateText10 As String
        Dim DateText11 As String
        Dim DateText12 As String
        Dim ClipboardDate As String
        Dim SpareDate As String
        Dim dNum01 As Double
        Dim dNum02 As Double
        Dim dNum03 As Double
        Dim dNum04 As Double
        Dim dNum05 As Double
        Dim dNum06 As Double
        Dim dNum07 As Double
        Dim dNum08 As Double
        Dim dNum09 As Double
        Dim dNum10 As Double
        Dim dNum11 As Double
        Dim dNum12 As Double
        Dim ClipboardAmount As String
        Dim SpareAmount As String
        Dim Flag01 As Boolean
        Dim Flag02 As Boolean
        Dim Flag03 As Boolean
        Dim Flag04 As Boolean
        Dim Flag05 As Boolean
        Dim Flag06 As Boolean
        Dim Flag07 As Boolean
        Dim Flag08 As Boolean
        Dim Flag09 As Boolean
        Dim Flag10 As Boolean
        Dim Flag11 As Boolean
        Dim Flag12 As Boolean
        Dim ClipboardFlag As String
        Dim SpareFlag As String
        Dim ClipboardOption1 As String
        Dim ClipboardOption2 As String
        Dim SpareOption As String
        Dim nXpdRowS As Integer
        Dim qClpXpdStr As String
        Dim ClipboardExpandDate As String
        Dim ClipboardExpandAmount As String
        Dim ClipboardExpandFlag As String
        Dim SpareExpand As String
        Dim SpareAab As String
        Dim nAahRowS As Integer
        Dim SummaryFlagCount As Integer
        Dim nAahDteLast As Integer
        Dim qAahDteLast As String
        Dim dAahSum As Double
        Dim ClipboardSummaryFlag As String
        Dim ClipboardSummaryDate As String
        Dim qClpAahStr1 As String
        Dim qClpAahStr2 As String
        Dim qClpAahStr3 As String
        Dim qClpAahStr4 As String
        Dim ClipboardSummaryAmount As String
        Dim ClipboardSummaryTotal As String
        Dim SpareClipboardSummary As String
        Dim SpareSummary As String
        Dim ExtraFlag As Boolean
        Dim ExtraCount As Integer
        Dim ExtraAmount As Decimal
        Dim ExtraText As String
        Dim SpareExtraText As String
        Dim UpdateDateNumber As Integer
        Dim UpdateTimeNumber As Integer
        Dim UpdateDate As String
    End Structure
    Structure PrsStr
        Dim Clipboard01 As String
        Dim Clipboard02 As String
        Dim Clipboard03 As String
        Dim Clipboard04 As String
        Dim Clipboard05 As String
        Dim Clipboard06 As String
        Dim Clipboard07 As String
        Dim Clipboard08 As String
        Dim Clipboard09 As String
        Dim Clipboard10 As String
        Dim Clipboard11 As String
        Dim Clipboard12 As String
        Dim Clipboard13 As String
        Dim Clipboard14 As String
        Dim Clipboard15 As String
        Dim Clipboard16 As String
        Dim Clipboard17 As String
        Dim Clipboard18 As String
        Dim Clipboard19 As String
        Dim Clipboard20 As String
    End Structure

End Module
