' Turns up to three user-chosen sort slots into an SQL ORDER BY clause, and declares the
' structures that hold record values, column captions and options, startup and local settings,
' master entries and twenty clipboard buffers. qZzf_SrtStr reads SortField1–3 and SortOrder1–3
' from LocalData and maps each field code to a bracketed column name. It then joins the terms in
' slot order. The column names it emits, such as qStr01, dNum01 and dAahSum, share names with
' members of AaxStr. The structures hold data only and have no methods.
Option Strict Off
Option Explicit On

Partial Module AaxRecordLoader
    ''' <summary>
    ''' Returns either text that starts with " ORDER BY " (leading space included) or an empty
    ''' string. Worked case: slot 1 = field 2 with order 2, slot 2 = field 79, slot 3 = field 40
    ''' with order 1. Slot 1 gives "[qStr01]DESC", slot 2 maps to no column, and slot 3 gives
    ''' "[qDte03]ASC". The result is " ORDER BY [qStr01]DESC,[qDte03]ASC".
    ''' </summary>
    Private Function qZzf_SrtStr() As String
        Dim nFld As Integer = 0
        Dim nOdr As Integer = 0
        Dim nSlt As Integer = 0
        Dim qCol As String = ""
        Dim qOrd As String = ""
        Dim qTrm As String = ""
        ' Code 78 is matched by name in the map below and gives [qUpdDte]. Code 79 maps to no
        ' column and only has a special effect when all three slots hold it.
        Const cSrtUpd As Integer = 78
        Const cSrtNon As Integer = 79
        With LocalData
            ' The default id order applies only when every slot equals 79. If the slots hold other
            ' unmapped codes, such as 0, the loop emits no terms and the function returns "", so
            ' no ORDER BY is produced at all.
            If .SortField1 = cSrtNon AndAlso .SortField2 = cSrtNon AndAlso .SortField3 = cSrtNon Then
                ' The direction word follows the bracket with no space, the same as in the loop
                ' terms; "[qIdz]ASC" still parses because the closing bracket ends the identifier.
                qZzf_SrtStr = " ORDER BY [qIdz]ASC"
                Exit Function
            End If
            ' Slots are visited in the order 1, 2, 3, so slot 1 becomes the primary sort key and
            ' later slots only break ties. A skipped slot leaves no gap or stray comma, because a
            ' term is joined only when a column was found.
            For nSlt = 1 To 3
                Select Case nSlt
                    Case 1
                        nFld = .SortField1 : nOdr = .SortOrder1
                    Case 2
                        nFld = .SortField2 : nOdr = .SortOrder2
                    Case 3
                        nFld = .SortField3 : nOdr = .SortOrder3
                End Select
                ' This reset is needed on every pass because Case Else assigns nothing. Without
                ' it, an unmapped slot would repeat the previous slot's column.
                qCol = ""
                ' Code map: 1 gives the id column. Codes 2–37 give qStr01–qStr36 (code minus 1),
                ' 38–49 give qDte01–qDte12 (code minus 37), 50–61 give dNum01–dNum12 (minus 49)
                ' and 62–73 give bChk01–bChk12 (minus 61). Codes 74–77 give the four summary
                ' columns. For example, 55 gives [dNum06]. The same code in two slots is not
                ' filtered out and puts that column in the clause twice.
                Select Case nFld
                    Case 1 : qCol = "[qIdz]"
                    Case 2 : qCol = "[qStr01]"
                    Case 3 : qCol = "[qStr02]"
                    Case 4 : qCol = "[qStr03]"
                    Case 5 : qCol = "[qStr04]"
                    Case 6 : qCol = "[qStr05]"
                    Case 7 : qCol = "[qStr06]"
                    Case 8 : qCol = "[qStr07]"
                    Case 9 : qCol = "[qStr08]"
                    Case 10 : qCol = "[qStr09]"
                    Case 11 : qCol = "[qStr10]"
                    Case 12 : qCol = "[qStr11]"
                    Case 13 : qCol = "[qStr12]"
                    Case 14 : qCol = "[qStr13]"
                    Case 15 : qCol = "[qStr14]"
                    Case 16 : qCol = "[qStr15]"
                    Case 17 : qCol = "[qStr16]"
                    Case 18 : qCol = "[qStr17]"
                    Case 19 : qCol = "[qStr18]"
                    Case 20 : qCol = "[qStr19]"
                    Case 21 : qCol = "[qStr20]"
                    Case 22 : qCol = "[qStr21]"
                    Case 23 : qCol = "[qStr22]"
                    Case 24 : qCol = "[qStr23]"
                    Case 25 : qCol = "[qStr24]"
                    Case 26 : qCol = "[qStr25]"
                    Case 27 : qCol = "[qStr26]"
                    Case 28 : qCol = "[qStr27]"
                    Case 29 : qCol = "[qStr28]"
                    Case 30 : qCol = "[qStr29]"
                    Case 31 : qCol = "[qStr30]"
                    Case 32 : qCol = "[qStr31]"
                    Case 33 : qCol = "[qStr32]"
                    Case 34 : qCol = "[qStr33]"
                    Case 35 : qCol = "[qStr34]"
                    Case 36 : qCol = "[qStr35]"
                    Case 37 : qCol = "[qStr36]"
                    Case 38 : qCol = "[qDte01]"
                    Case 39 : qCol = "[qDte02]"
                    Case 40 : qCol = "[qDte03]"
                    Case 41 : qCol = "[qDte04]"
                    Case 42 : qCol = "[qDte05]"
                    Case 43 : qCol = "[qDte06]"
                    Case 44 : qCol = "[qDte07]"
                    Case 45 : qCol = "[qDte08]"
                    Case 46 : qCol = "[qDte09]"
                    Case 47 : qCol = "[qDte10]"
                    Case 48 : qCol = "[qDte11]"
                    Case 49 : qCol = "[qDte12]"
                    Case 50 : qCol = "[dNum01]"
                    Case 51 : qCol = "[dNum02]"
                    Case 52 : qCol = "[dNum03]"
                    Case 53 : qCol = "[dNum04]"
                    Case 54 : qCol = "[dNum05]"
                    Case 55 : qCol = "[dNum06]"
                    Case 56 : qCol = "[dNum07]"
                    Case 57 : qCol = "[dNum08]"
                    Case 58 : qCol = "[dNum09]"
                    Case 59 : qCol = "[dNum10]"
                    Case 60 : qCol = "[dNum11]"
                    Case 61 : qCol = "[dNum12]"
                    Case 62 : qCol = "[bChk01]"
                    Case 63 : qCol = "[bChk02]"
                    Case 64 : qCol = "[bChk03]"
                    Case 65 : qCol = "[bChk04]"
                    Case 66 : qCol = "[bChk05]"
                    Case 67 : qCol = "[bChk06]"
                    Case 68 : qCol = "[bChk07]"
                    Case 69 : qCol = "[bChk08]"
                    Case 70 : qCol = "[bChk09]"
                    Case 71 : qCol = "[bChk10]"
                    Case 72 : qCol = "[bChk11]"
                    Case 73 : qCol = "[bChk12]"
                    Case 74 : qCol = "[nAahRowS]"
                    Case 75 : qCol = "[nAahChkS]"
                    Case 76 : qCol = "[qAahDteLast]"
                    Case 77 : qCol = "[dAahSum]"
                    Case cSrtUpd : qCol = "[qUpdDte]"
                    ' Zero, negative values, 79 and anything above it leave qCol empty, so the
                    ' slot adds nothing.
                    Case Else
                End Select

                qTrm = ""
                If qCol <> "" Then
                    qTrm = qCol
                    ' Only order code 2 means descending; 1, 0 and every other value give
                    ' ascending.
                    If nOdr = 2 Then
                        qTrm = qTrm & "DESC"
                    Else
                        qTrm = qTrm & "ASC"
                    End If
                    ' The first term gets no leading comma; each later term is appended after a
                    ' comma.
                    If qOrd = "" Then
                        qOrd = qTrm
                    Else
                        qOrd = qOrd & "," & qTrm
                    End If
                End If
            Next
            ' The prefix is added only when at least one slot mapped to a column; otherwise the
            ' function returns "".
            If qOrd <> "" Then qOrd = " ORDER BY " & qOrd
        End With
        qZzf_SrtStr = qOrd
    End Function

    ''' <summary>
    ''' Mixes String, Boolean, Integer and Decimal members. As in every Structure here, members
    ''' declared with Dim are public, String members start as Nothing and numeric ones as zero.
    ''' Assigning a structure copies every member, so changing a copy leaves the source unchanged.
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
        ''' <summary>
        ''' ClipboardAmountKind is a String, while SummaryAmountKind further down is an Integer.
        ''' Under Option Strict Off, assigning one to the other compiles with implicit conversion,
        ''' which fails at run time for non-numeric text.
        ''' </summary>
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
        ''' <summary>
        ''' nHedNot through nHedYearS are Integers, unlike the String caption members above them.
        ''' </summary>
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
        ''' <summary>
        ''' ExtraAmount is Decimal here and in AaxStr, while the numbered amount members of AaxStr
        ''' are Double. Copying between those types converts implicitly and can round.
        ''' </summary>
        Dim ExtraAmount As Decimal
        Dim ExtraText As String
        Dim SpareExtraText As String
        ''' <summary>
        ''' UpdateDateNumber and UpdateTimeNumber also appear with the same names and types in
        ''' AaxStr.
        ''' </summary>
        Dim UpdateDateNumber As Integer
        Dim UpdateTimeNumber As Integer
    End Structure
    'zzzIni_______________________________________________________
    Structure IniStr
        ''' <summary>
        ''' Startup settings made up of combo indexes, Boolean check states and mail texts. No
        ''' member is read by the code in this module.
        ''' </summary>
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
        ''' <summary>
        ''' The three InvoiceCopy and three InvoicePeriod members are separate Strings, not an
        ''' array, so code that loops over them has to name each one.
        ''' </summary>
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
        ''' <summary>
        ''' Local settings. The sort members further down are the ones read by qZzf_SrtStr through
        ''' LocalData.
        ''' </summary>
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
        ''' SortField values follow the code map in qZzf_SrtStr: 1–78 pick a column and 79 picks
        ''' none. SortOrder 2 means descending and any other value means ascending. That function
        ''' reads only slots 1–3.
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
        ''' <summary>
        ''' dPrvZoom starts at 0 in a fresh structure, because numeric members default to zero.
        ''' </summary>
        Dim dPrvZoom As Double
        Dim PreviewSmooth As Boolean
        Dim bPrvMono As Boolean
    End Structure
    ''' <summary>
    ''' Master entry settings. The Integer, String and Boolean members start as 0, Nothing and False
    ''' until code assigns them.
    ''' </summary>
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
    ''' One record's values. qStr01–qStr36 and dNum01–dNum12 carry the same names as the columns
    ''' that sort codes 2–37 and 50–61 select. Dates appear twice, as Integer DateNumber members and
    ''' as String DateText members, and the two kinds are not tied together inside the structure.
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
        ''' <summary>
        ''' dNum01–dNum12 are Double. Sort codes 50–61 order by the columns with these names.
        ''' </summary>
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
        ''' <summary>
        ''' Flag01–Flag12 are Boolean. Sort codes 62–73 order by columns named bChk01–bChk12, not by
        ''' these names.
        ''' </summary>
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
        ''' <summary>
        ''' nAahRowS, qAahDteLast and dAahSum share names with the columns for sort codes 74, 76 and
        ''' 77. The column for code 75 is nAahChkS, which has no member of that name here.
        ''' </summary>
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
    ''' <summary>
    ''' Twenty numbered String buffers, not an array, so code that addresses them by number must
    ''' name each member. Each one starts as Nothing.
    ''' </summary>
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
