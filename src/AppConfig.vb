' Holds the shared constants, public state and the whole start-up and shut-down sequence of a
' Windows Forms customer-records application. Many column and row numbers are chains in which each
' constant is the previous one plus one, so inserting or removing a member renumbers everything
' after it. Main drives the run: it fixes the working folder, fills defaults in aZza_Ini, overlays
' stored values in aZza_RegGet, derives feature switches and limits in aZza_Set, loads the data
' files, opens the start and main windows, and on exit syncs with the server and writes settings
' back through aZza_RegSet. The o0App, Features and o1Max globals carry state between these steps,
' and FlowState lets window code and the sync routines cut the run short.
Option Strict Off
Option Explicit On

''' <summary>
''' Because Option Strict is Off, the untyped Const declarations take their types from their values.
''' It also lets aZza_Set assign the strings "10.0" and "11.0" to the Decimal fields j1WinVerL and
''' j1WinVerH through implicit conversion.
''' </summary>
Module AppConfig

    'App Mjr/Mdl Info
    Public Const z1AppId = "kob7"      'Mjr AppID
    ''' <summary>
    ''' Main passes this name as the instance label to b_AppOne, b_HddSsd, bSrt_WinVer and
    ''' aSky_SetApp, and aZza_Ini copies it into o0Upx2.qNme.
    ''' </summary>
    Public Const z1AppNme = "『顧客番７』"
    Public Const z1AppTtl = "バックアップ強化で自由自在の、　顧客管理ソフト"
    ''' <summary>
    ''' aSky_SetApp receives the full string, while b_Upx2 receives only q_StrLft(z1AppVer, 8, 0),
    ''' so the version comparison depends on how the leading characters of this string are laid out.
    ''' </summary>
    Public Const z1AppVer = "7.0.0.13.a"
    Public Const z1AppCpy = "Copyright(C) 1998-2024 Sample Works."

    'Tbl Fld Size
    Public Const z1HedAllS = 72            'Hed ColS:All Str + Num + Chk + Upd + Key
    ''' <summary>
    ''' z1HedAllS above equals this 36 plus three groups of 12: 36 + 12 + 12 + 12 = 72. aZza_Ini
    ''' builds 36 string-column lines from this value and 12 lines each for dates, numbers and
    ''' checks.
    ''' </summary>
    Public Const z1HedStrS = 36            'Hed ColS:Str
    ''' <summary>
    ''' In this module it bounds only the date-column loop in aZza_Ini. The number and check loops
    ''' use the fixed ranges 13 to 24 and 25 to 36, which also span 12 columns each.
    ''' </summary>
    Public Const HeaderOtherSize = 12      'Hed ColS:Str/ Other

    'Table Col
    'TblAab
    'ﾒｲﾝﾃｰﾌﾞﾙ
    Public Const z1ColAabNme1 = 1                          'Key:顧客分類
    ''' <summary>
    ''' The chain gives Nme1 = 1, Dat1 = 2, Hed1 = 3, Lnk1 = 4 and Lnx1 = 5.
    ''' </summary>
    Public Const z1ColAabDat1 = z1ColAabNme1 + 1           'Data
    Public Const z1ColAabHed1 = z1ColAabDat1 + 1
    Public Const z1ColAabLnk1 = z1ColAabHed1 + 1
    Public Const z1ColAabLnx1 = z1ColAabLnk1 + 1

    ''' <summary>
    ''' The chain continues with MasCll = 6, MasReg = 7 and MasEdt = 8, so the second key block
    ''' below starts at 9.
    ''' </summary>
    Public Const z1ColAabMasCll = z1ColAabLnx1 + 1
    Public Const z1ColAabMasReg = z1ColAabMasCll + 1 'Pro:専用マスタ登録
    Public Const z1ColAabMasEdt = z1ColAabMasReg + 1 'Pro:専用マスタ編集

    ''' <summary>
    ''' The chain gives Nme2 = 9, Dat2 = 10, Hed2 = 11, Lnk2 = 12 and Lnx2 = 13.
    ''' </summary>
    Public Const z1ColAabNme2 = z1ColAabMasEdt + 1  'Key:郵便番号
    Public Const z1ColAabDat2 = z1ColAabNme2 + 1   'Data:郵便番号
    Public Const z1ColAabHed2 = z1ColAabDat2 + 1
    Public Const z1ColAabLnk2 = z1ColAabHed2 + 1
    Public Const z1ColAabLnx2 = z1ColAabLnk2 + 1

    ''' <summary>
    ''' The literal 13 equals z1ColAabLnx2, the last column of the chain. aZza_Ini's
    ''' ClipboardAabWidth also lists exactly 13 widths, so adding an Aab column means changing all
    ''' three together.
    ''' </summary>
    Public Const z1ColAabHedS = 13         'Hed ColS:All Str + Chk

    'TblAah
    Public Const z1ColAahChk = 1           'Key:Chk
    ''' <summary>
    ''' These are plain literals 1 to 8 rather than a chain. aZza_Ini gives columns 3 to 6 (Str1 to
    ''' Str4) a width of 140 in ClipboardAahWidth, and every other column 100.
    ''' </summary>
    Public Const z1ColAahDte = 2           'Hst Key:Date
    Public Const z1ColAahStr1 = 3          'Hst Key:Str
    Public Const z1ColAahStr2 = 4          'Hst Key:Str
    Public Const z1ColAahStr3 = 5          'Hst Key:Str
    Public Const z1ColAahStr4 = 6          'Hst Key:Str
    Public Const z1ColAahNum = 7           'Hst Key:Num
    Public Const z1ColAahSum = 8           'Hst Key:Num

    'TblAas
    Public Const z1ColAasExt0 = 1
    ''' <summary>
    ''' Traced through the chain, Ext0 = 1 and Str01 to Str36 run from 2 to 37. z1ColAasStr21 (22)
    ''' also sizes ProfileNames in aZza_Ini.
    ''' </summary>
    Public Const z1ColAasStr01 = z1ColAasExt0 + 1
    Public Const z1ColAasStr02 = z1ColAasStr01 + 1
    Public Const z1ColAasStr03 = z1ColAasStr02 + 1
    Public Const z1ColAasStr04 = z1ColAasStr03 + 1
    Public Const z1ColAasStr05 = z1ColAasStr04 + 1
    Public Const z1ColAasStr06 = z1ColAasStr05 + 1
    Public Const z1ColAasStr07 = z1ColAasStr06 + 1
    Public Const z1ColAasStr08 = z1ColAasStr07 + 1
    Public Const z1ColAasStr09 = z1ColAasStr08 + 1
    Public Const z1ColAasStr10 = z1ColAasStr09 + 1
    Public Const z1ColAasStr11 = z1ColAasStr10 + 1
    Public Const z1ColAasStr12 = z1ColAasStr11 + 1
    Public Const z1ColAasStr13 = z1ColAasStr12 + 1
    Public Const z1ColAasStr14 = z1ColAasStr13 + 1
    Public Const z1ColAasStr15 = z1ColAasStr14 + 1
    Public Const z1ColAasStr16 = z1ColAasStr15 + 1
    Public Const z1ColAasStr17 = z1ColAasStr16 + 1
    Public Const z1ColAasStr18 = z1ColAasStr17 + 1
    Public Const z1ColAasStr19 = z1ColAasStr18 + 1
    Public Const z1ColAasStr20 = z1ColAasStr19 + 1
    Public Const z1ColAasStr21 = z1ColAasStr20 + 1
    Public Const z1ColAasStr22 = z1ColAasStr21 + 1
    Public Const z1ColAasStr23 = z1ColAasStr22 + 1
    Public Const z1ColAasStr24 = z1ColAasStr23 + 1
    Public Const z1ColAasStr25 = z1ColAasStr24 + 1
    Public Const z1ColAasStr26 = z1ColAasStr25 + 1
    Public Const z1ColAasStr27 = z1ColAasStr26 + 1
    Public Const z1ColAasStr28 = z1ColAasStr27 + 1
    Public Const z1ColAasStr29 = z1ColAasStr28 + 1
    Public Const z1ColAasStr30 = z1ColAasStr29 + 1
    Public Const z1ColAasStr31 = z1ColAasStr30 + 1
    Public Const z1ColAasStr32 = z1ColAasStr31 + 1
    Public Const z1ColAasStr33 = z1ColAasStr32 + 1
    Public Const z1ColAasStr34 = z1ColAasStr33 + 1
    Public Const z1ColAasStr35 = z1ColAasStr34 + 1
    Public Const z1ColAasStr36 = z1ColAasStr35 + 1
    ''' <summary>
    ''' The twelve date columns run from 38 (Dte01) to 49 (Dte12).
    ''' </summary>
    Public Const z1ColAasDte01 = z1ColAasStr36 + 1
    Public Const z1ColAasDte02 = z1ColAasDte01 + 1
    Public Const z1ColAasDte03 = z1ColAasDte02 + 1
    Public Const z1ColAasDte04 = z1ColAasDte03 + 1
    Public Const z1ColAasDte05 = z1ColAasDte04 + 1
    Public Const z1ColAasDte06 = z1ColAasDte05 + 1
    Public Const z1ColAasDte07 = z1ColAasDte06 + 1
    Public Const z1ColAasDte08 = z1ColAasDte07 + 1
    Public Const z1ColAasDte09 = z1ColAasDte08 + 1
    Public Const z1ColAasDte10 = z1ColAasDte09 + 1
    Public Const z1ColAasDte11 = z1ColAasDte10 + 1
    Public Const z1ColAasDte12 = z1ColAasDte11 + 1
    ''' <summary>
    ''' The twelve number columns run from 50 (Num01) to 61 (Num12).
    ''' </summary>
    Public Const z1ColAasNum01 = z1ColAasDte12 + 1
    Public Const z1ColAasNum02 = z1ColAasNum01 + 1
    Public Const z1ColAasNum03 = z1ColAasNum02 + 1
    Public Const z1ColAasNum04 = z1ColAasNum03 + 1
    Public Const z1ColAasNum05 = z1ColAasNum04 + 1
    Public Const z1ColAasNum06 = z1ColAasNum05 + 1
    Public Const z1ColAasNum07 = z1ColAasNum06 + 1
    Public Const z1ColAasNum08 = z1ColAasNum07 + 1
    Public Const z1ColAasNum09 = z1ColAasNum08 + 1
    Public Const z1ColAasNum10 = z1ColAasNum09 + 1
    Public Const z1ColAasNum11 = z1ColAasNum10 + 1
    Public Const z1ColAasNum12 = z1ColAasNum11 + 1
    ''' <summary>
    ''' The check columns start at 62. Chk03 therefore evaluates to 64, which aZza_Set uses as a
    ''' colour component.
    ''' </summary>
    Public Const z1ColAasChk01 = z1ColAasNum12 + 1
    Public Const z1ColAasChk02 = z1ColAasChk01 + 1
    Public Const z1ColAasChk03 = z1ColAasChk02 + 1
    Public Const z1ColAasChk04 = z1ColAasChk03 + 1
    Public Const z1ColAasChk05 = z1ColAasChk04 + 1
    Public Const z1ColAasChk06 = z1ColAasChk05 + 1
    Public Const z1ColAasChk07 = z1ColAasChk06 + 1
    Public Const z1ColAasChk08 = z1ColAasChk07 + 1
    Public Const z1ColAasChk09 = z1ColAasChk08 + 1
    Public Const z1ColAasChk10 = z1ColAasChk09 + 1
    Public Const z1ColAasChk11 = z1ColAasChk10 + 1

    ''' <summary>
    ''' Chk12 is 73, the last of the twelve check columns.
    ''' </summary>
    Public Const z1ColAasChk12 = z1ColAasChk11 + 1
    ''' <summary>
    ''' The history summary columns are HstRowS = 74, HstChkS = 75, HstDteLast = 76 and HstSum = 77.
    ''' </summary>
    Public Const z1ColAasHstRowS = z1ColAasChk12 + 1
    Public Const z1ColAasHstChkS = z1ColAasHstRowS + 1
    Public Const z1ColAasHstDteLast = z1ColAasHstChkS + 1
    Public Const z1ColAasHstSum = z1ColAasHstDteLast + 1

    ''' <summary>
    ''' Ext1 = 78, Ext2 = 79 and Ext3 = 80. Ext2 is the default for SortField2 and SortField3, and
    ''' Ext3 is a colour component in aZza_Set, so renumbering these columns changes both.
    ''' </summary>
    Public Const z1ColAasExt1 = z1ColAasHstSum + 1
    Public Const z1ColAasExt2 = z1ColAasExt1 + 1
    Public Const z1ColAasExt3 = z1ColAasExt2 + 1
    Public Const z1ColAasUpd = z1ColAasExt3 + 1
    Public Const z1ColAasExt4 = z1ColAasUpd + 1
    Public Const z1ColAasExt5 = z1ColAasExt4 + 1
    Public Const z1ColAasExt6 = z1ColAasExt5 + 1
    ''' <summary>
    ''' Idz evaluates to 85, the last Aas column. aZza_Ini writes one width entry per column up to
    ''' this value, for both ClipboardAasWidth and ClipboardAahWidth.
    ''' </summary>
    Public Const z1ColAasIdz = z1ColAasExt6 + 1

    'TblXpd
    Public Const z1ColXpdHed = 1
    ''' <summary>
    ''' Xpd numbering starts again at 1 and is independent of the Aas chain.
    ''' </summary>
    Public Const z1ColXpdStr = 2
    Public Const z1ColXpdMasCll = 3
    Public Const z1ColXpdMasReg = 4        'Pro:専用マスタ登録
    Public Const z1ColXpdMasEdt = 5        'Pro:専用マスタ編集
    Public Const z1ColXpdDte = 6
    Public Const z1ColXpdNum = 7
    Public Const z1ColXpdChk = 8

    'PrsSet
    Public Const z1RowAabStr1 = 1
    ''' <summary>
    ''' Row numbers restart per kind. Strings run 1 to 36 and dates 1 to 12. Numbers then continue
    ''' at 13 to 24 (12 + 1, then 13 + 11) and checks at 25 to 36. These are the same ranges as the
    ''' number and check loops in aZza_Ini.
    ''' </summary>
    Public Const z1RowAabStr2 = 36
    Public Const z1RowAabDte1 = 1
    Public Const z1RowAabDte2 = 12
    Public Const z1RowAabNum1 = z1RowAabDte2 + 1
    Public Const z1RowAabNum2 = z1RowAabNum1 + 11
    Public Const z1RowAabChk1 = z1RowAabNum2 + 1
    Public Const z1RowAabChk2 = z1RowAabChk1 + 11
    ''' <summary>
    ''' This chain runs from PicImg = 1 to Bcd = 20. That makes z1RowAabChkS 21, one past the last
    ''' entry.
    ''' </summary>
    Public Const z1RowAabPicImg = 1
    Public Const z1RowAabPicSet = z1RowAabPicImg + 1
    Public Const z1RowAabPicCls = z1RowAabPicSet + 1
    Public Const z1RowAabPicDsp = z1RowAabPicCls + 1
    Public Const z1RowAabAge = z1RowAabPicDsp + 1
    Public Const z1RowAabYearS = z1RowAabAge + 1
    Public Const z1RowAabZza1 = z1RowAabYearS + 1
    Public Const z1RowAabZaz1 = z1RowAabZza1 + 1
    Public Const z1RowAabZza2 = z1RowAabZaz1 + 1
    Public Const z1RowAabZaz2 = z1RowAabZza2 + 1
    Public Const z1RowAabMal = z1RowAabZaz2 + 1
    Public Const z1RowAabMlx = z1RowAabMal + 1
    Public Const z1RowAabBrw = z1RowAabMlx + 1
    Public Const z1RowAabUpd = z1RowAabBrw + 1
    Public Const z1RowAabObo = z1RowAabUpd + 1
    Public Const z1RowAabXpd = z1RowAabObo + 1
    Public Const z1RowAabImg = z1RowAabXpd + 1
    Public Const z1RowAabPdf = z1RowAabImg + 1
    Public Const z1RowAabMap = z1RowAabPdf + 1
    Public Const z1RowAabBcd = z1RowAabMap + 1
    Public Const z1RowAabChkS = z1RowAabBcd + 1

    ''' <summary>
    ''' aZza_Ini copies this into IniData.ComboBarcode as the default.
    ''' </summary>
    Public Const BarcodeSize = 8

    'Upx
    Public Const z1UltJumpAas = 999
    Public Const z1UltJumpPrv = 99
    Public Const UltMasterSize = 200000

    'Zip
    Public Const DatabaseExe = "dbx1.exe"
    Public Const HelpFileName = "kob7.chm"
    Public Const DatabasePassword = "<database-password>"

    Public Const z1SrtNew = "＜新規作成順＞"
    Public Const SortNoneLabel = "＜指定なし＞"

    Public Const StandardGroupSize = 30

    'Url
    Public Const z1UrlTop = "https://www.vendor.example/"
    ''' <summary>
    ''' Every address in this group is built by concatenation on z1UrlTop, so changing that base
    ''' moves all of them. Main passes QuestionUrl to bSrt_WinVer.
    ''' </summary>
    Public Const z1UrlBfr = z1UrlTop & "qfrm/SslBfr.html"
    Public Const QuestionUrl = z1UrlTop & "qfrm/SslUsr.html"
    Public Const z1UrlSec = z1UrlTop & "bas/BasSec.html"
    Public Const z1UrlReg = z1UrlTop & "qfrm/SslReg.html"
    Public Const z1UrlKob = z1UrlTop & "kob7/"
    Public Const z1UrlBuy = z1UrlKob & "KobBuy.html"
    Public Const z1UrlSpc = z1UrlKob & "KobSpe.html"
    Public Const z1UrlUpd = z1UrlKob & "KobUpd.html"

    ''' <summary>
    ''' Both the update folder and the update file name are derived from z1AppId. Main hands them to
    ''' b_Upx2.
    ''' </summary>
    Public Const UpdaterUrl = z1UrlTop & "upx/" & z1AppId & "/"
    Public Const UpdaterFileName = z1AppId & ".upx"

    ''' <summary>
    ''' Main passes these two to n_ZipAdrUpd when refreshing the postal-code dictionary.
    ''' </summary>
    Public Const z1UpyUrl = z1UrlTop & "upy/"
    Public Const ZipUpdateFileName = "zip.upy"

    'Sky
    Public Const z1UrlKob7Rot = "https://cloud.vendor.example/kob7/"
    ''' <summary>
    ''' The two account folders are derived from z1UrlKob7Rot. Main passes them to aSky_SetBas
    ''' together with the FTP folders below.
    ''' </summary>
    Public Const z1UrlKob7EvrAco = z1UrlKob7Rot & "evr/aco/"
    Public Const z1UrlKob7SkyAco = z1UrlKob7Rot & "sky/aco/"

    ''' <summary>
    ''' Unlike the HTTP addresses, each FTP folder below is written out in full rather than built
    ''' from FtpBaseUrl, so a host or root change must be repeated in every one.
    ''' </summary>
    Public Const FtpBaseUrl = "ftp://ftp.vendor.example/public_html/kob7/"
    Public Const FtpEvrAcoUrl = "ftp://ftp.vendor.example/public_html/kob7/evr/aco/"
    Public Const z1Ftpkob7EvrLog = "ftp://ftp.vendor.example/public_html/kob7/evr/log/"
    Public Const FtpSkyAcoUrl = "ftp://ftp.vendor.example/public_html/kob7/sky/aco/"
    Public Const z1Ftpkob7SkyLog = "ftp://ftp.vendor.example/public_html/kob7/sky/log/"

    ''' <summary>
    ''' This login pair goes to aSky_SetBas. The second pair further down goes to aSky_SetEch.
    ''' </summary>
    Public Const FtpLogin = "ftpuser"
    Public Const FtpPassword = "<ftp-password>"

    ''' <summary>
    ''' Main passes these three data and backup folders to aSky_SetEch with FtpLogin2 and
    ''' FtpPassword2.
    ''' </summary>
    Public Const FtpEvrDataUrl = "ftp://ftp.vendor.example/public_html/kob7/evr/dat/"
    Public Const FtpEvrBackupUrl = "ftp://ftp.vendor.example/public_html/kob7/evr/bak/"
    Public Const FtpSkyDataUrl = "ftp://ftp.vendor.example/public_html/kob7/sky/dat/"

    Public Const FtpLogin2 = "ftpuser"
    Public Const FtpPassword2 = "<ftp-password>"

    'Mail
    Public Const z1AdrFrom = "send@vendor.example"
    Public Const z1NmeFrom = "Sample Works"
    Public Const SmtpServer = "smtp.vendor.example"
    Public Const SmtpPort = "587"

    ''' <summary>
    ''' CredentialUser and CredentialPassword are the account values Main hands to aSky_SetApp after
    ''' the SMTP server and port.
    ''' </summary>
    Public Const CredentialUser = "send@vendor.example"
    Public Const CredentialPasswordPart1 = "<password-part-1>"
    Public Const CredentialPasswordPart2 = "<password-part-2>"
    Public Const CredentialPassword = "<smtp-password>"

    'Table
    Public Const TableAax = "TblAax"
    Public Const TableHeader = "TblHed"
    Public Const TableIni = "TblIni"
    Public Const TableMaster = "TblMas"
    Public Const TablePrint = "TblPrs"

    'File/Folder
    Public Const HeaderFileName = "kob7x"
    Public Const z1FilPay = "kob7pay.txt"
    Public Const InfoFileName = "kob7inf.dat"
    Public Const MaintenanceFileName = "kob7mnt.dat"
    Public Const z1FilClpImg = "_i"
    Public Const z1FilClpPdf = "_p"
    ''' <summary>
    ''' Folder constants end in a path separator. They are appended directly to q_AppPth(True)
    ''' and to file names.
    ''' </summary>
    Public Const DataFolderE = "date/"
    ''' <summary>
    ''' Main appends DataFolderE, DataFolderF, DataFolderS and TemplateFolderName to q_AppPth(True)
    ''' when creating folders. aZza_Ini builds the o0App.qFolDat* and qFolTpl paths from the same
    ''' constants.
    ''' </summary>
    Public Const DataFolderF = "datf\"
    Public Const DataFolderS = "dats\"
    ''' <summary>
    ''' aZza_Ini joins these with q_AppPth(True) into q1FolImg and q1FolPdf, and Main then creates
    ''' those two folders.
    ''' </summary>
    Public Const z1FolImg = "img/"
    Public Const z1FolPdf = "pdf\"
    ''' <summary>
    ''' This becomes o0App.qFolTmp. Main empties and recreates that folder at start and deletes it
    ''' on exit.
    ''' </summary>
    Public Const z1FolTmp = "tmp\"
    Public Const TemplateFolderName = "tpl\"

    'Prf
    Public Const UltProfileLimit = 20

    Public Const z1PrfColS = 14
    Public Const z1PrfRowS = 97
    ''' <summary>
    ''' aZza_Ini sizes this array with upper bound z1ColAasStr21 - 1, which is 21.
    ''' </summary>
    Public ProfileNames() As String
    ''' <summary>
    ''' aZza_Set sizes this array to indices 0 to 5 and fills only 1 to 4.
    ''' </summary>
    Public HeaderColors() As System.Drawing.Color

    'Upx
    Public Const z1UltAasFixColS = 12
    Public Const z1UltImg = 99
    Public Const z1UltPdf = 99
    ''' <summary>
    ''' aZza_Ini writes one default expand label per index up to this limit, giving 999 lines in
    ''' Header.ClipboardExpand.
    ''' </summary>
    Public Const UltExpandLimit = 999

    'Boolean
    Public Const z1DecZero = True

    'Window/ Min
    Public Const z1FrmMinHei = 800
    ''' <summary>
    ''' These minimum sizes are also the default MDI width and height set in aZza_Ini. aZza_RegGet
    ''' replaces them only with stored values greater than zero.
    ''' </summary>
    Public Const z1FrmMinWid = 840

    'Comparison
    Public Const MailMaxSize As Long = 20000000

    'Public Var
    Public IsChanged As Boolean = False

    ''' <summary>
    ''' aZza_Set fills these four Windows bounds, and Main passes them to bSrt_WinVer in the order
    ''' low version, high version, low build, high build.
    ''' </summary>
    Public n1WinBldH As Integer = 0
    Public WinBuildLow As Integer = 0
    Public j1WinVerH As Decimal = 0
    Public j1WinVerL As Decimal = 0

    Public AaaKind As String = ""          '"mbr", "rel", "uni", "rnk", "xpd"
    Public ClipboardAahDateChanged As String = ""
    ''' <summary>
    ''' aZza_Ini sets both folder paths before Main calls b_FolMak on them, so their initialisation
    ''' must stay ahead of that call.
    ''' </summary>
    Public q1FolImg As String = ""
    Public q1FolPdf As String = ""
    Public IdzNewCopy As String = ""
    Public q1WinOsx As String = ""

    ''' <summary>
    ''' Main tests this for "end", "fst" and "abt". It is set by the window code and by aZza_EvrFst,
    ''' aZza_EvrEnd and aZza_SkyFst, which write "end" when the user stops retrying after a server
    ''' error.
    ''' </summary>
    Public FlowState As String = ""

    Public BackgroundColor As System.Drawing.Color = System.Drawing.Color.FromArgb(210, 230, 190)
    Public EditColor1 As System.Drawing.Color = System.Drawing.Color.MintCream
    Public EditColor2 As System.Drawing.Color = System.Drawing.Color.FloralWhite

    '
    '       Main
    '
    Public Sub Main()
        ' The run is gated by a single-instance check and b_HddSsd; if either fails, control falls
        ' straight to Exit_Jump. The main window opens only after defaults, stored settings, data
        ' files, the update check and the first server sync are done. Saving runs only when the
        ' main window returns with FlowState not set to "abt" or "end".
        Dim bRetFst As Boolean = False

        ' Visual styles must be enabled before any form is created, and AppForms.aZzb_Aaa opens
        ' the first window later in this method.
        System.Windows.Forms.Application.EnableVisualStyles()

        a_DelTmp("C:\ProgramWaTmp\")

        ' In development mode (b_Dev) the single-instance check is skipped. The matching b_AppOne
        ' "end" call at Exit_Jump is skipped in that mode as well.
        If (b_Dev() OrElse b_AppOne("stt", z1AppId, z1AppNme, True)) Then

            If (b_HddSsd(z1AppNme)) Then

                ' Setting the current directory to the application folder makes relative file
                ' names in later calls resolve there.
                Environment.CurrentDirectory = q_AppPth(True)

                'Pre
                aZza_Pre(bRetFst)
                ' aZza_Pre runs first so the first-run flag is known. aZza_Ini then lays down
                ' every default, including q1FolImg and q1FolPdf, before the folders are created
                ' below and before aZza_RegGet overwrites the stored values.
                aZza_Ini()

                ' Each b_FolMak result is discarded into b0Dmy, so a folder that cannot be created
                ' does not stop start-up here.
                b0Dmy = b_FolMak(q_AppPth(True) & DataFolderE, 0, "")
                b0Dmy = b_FolMak(q_AppPth(True) & DataFolderF, 0, "")
                b0Dmy = b_FolMak(q_AppPth(True) & DataFolderS, 0, "")
                b0Dmy = b_FolMak(q_AppPth(True) & TemplateFolderName, 0, "")

                b0Dmy = b_FolMak(q1FolImg, 0, "")
                b0Dmy = b_FolMak(q1FolPdf, 0, "")

                ' The temporary folder is cleared and recreated on every start, and Exit_Jump
                ' deletes it again.
                a_FolDelMak(o0App.qFolTmp)

                ' aZza_RegGet must follow aZza_Ini so that only keys found in the registry replace
                ' defaults. aZza_Set must follow aZza_RegGet because it branches on the stored
                ' qEdi and nKndPay.
                aZza_RegGet()

                aZza_Set()

                'Get ThdTbl
                With o0App
                    ' The extra data fill runs only when nKndPay and nKndEdi are both 1 and the
                    ' program is not in development mode.
                    If (.nKndPay = 1 And .nKndEdi = 1 AndAlso Not (b_Dev())) Then
                        b0Dmy = bZzc_DatFill(q_AppPth(True) & DataFolderE)
                    End If
                End With

                ' The four loads replace the aZza_Ini defaults with file contents. aZza_SkyFst
                ' loads "ini", "hed" and "prs" again after downloading from the server.
                b0Dmy = LoadFile("lcl")

                b0Dmy = LoadFile("ini")
                b0Dmy = LoadFile("hed")
                b0Dmy = LoadFile("prs")

                'Sky
                aSky_SetBas(FtpBaseUrl, FtpEvrAcoUrl, z1Ftpkob7EvrLog, FtpSkyAcoUrl, z1Ftpkob7SkyLog, FtpLogin, FtpPassword,
                             z1UrlKob7Rot, z1UrlKob7EvrAco, z1UrlKob7SkyAco, HeaderFileName, q_AppPth(True) & TemplateFolderName)

                ' o0App.mCntS reaching aSky_SetApp already includes the +1 added in aZza_RegGet
                ' for this run.
                aSky_SetApp(False, HeaderFileName, 30, 1, z1AppNme, z1AppVer, DatabasePassword,
                            Environment.MachineName, q_MacAdr(), o0App.mCntS, z1AdrFrom, z1NmeFrom, SmtpServer, SmtpPort, CredentialUser, CredentialPassword)

                ReDim o0SksA(o0App.nSvrS + 1)

                aSky_SetEch(1, FtpEvrDataUrl, FtpEvrBackupUrl, FtpSkyDataUrl, FtpLogin2, FtpPassword2)

                'Start Display
                AppForms.aZzb_Aaa("fst0")

                ' The first window can end the run by setting FlowState to "end"; nothing is saved
                ' on that path.
                If (FlowState = "end") Then
                    GoTo Exit_Jump
                End If

                ' bRetFst is True only on the first run (see aZza_Pre), so the update check is
                ' skipped the very first time the program starts.
                If (Not (bRetFst)) Then

                    q0Msg = vbCrLf & vbCrLf _
                            & "なお、" _
                            & "（" _
                            & "「一覧選択」画面等のリボンの）ヘルプタブに" _
                            & " 修正版／最新版情報 " _
                            & "がありますので、更新内容を確認することができます。"

                    ' When b_Upx2 returns True, start-up stops at Exit_Jump without loading groups
                    ' or syncing.
                    If (b_Upx2(UpdaterUrl, UpdaterFileName, q_StrLft(z1AppVer, 8, 0), q0Msg, o0Upx2, True)) Then
                        GoTo Exit_Jump
                    End If

                End If

                ' The group list is loaded only for paid kind 1 while online. Saving at exit
                ' repeats the same two conditions.
                If (o0App.nKndPay = 1) Then
                    If (Not (o0App.bOfflin)) Then
                        q0Dmy = SaveOrLoadGroup("lod", 0, 0, 0, "")
                    End If
                End If

                ' aZza_LicPay must run before aZza_SetPro, because it is what sets
                ' Features.ProEdition, and aZza_Set has just cleared that flag.
                If (o0App.qCst <> "") Then
                    aZza_LicCst()
                End If

                If (o0App.qPay <> "") Then
                    aZza_LicPay()
                End If

                '   Set PrfNme
                LoadClipboardNames()

                '   Set Pro Const
                aZza_SetPro()

                '   Start Display
                If (FlowState = "fst") Then
                    ' The second start window appears only when the first one left FlowState as
                    ' "fst".
                    AppForms.aZzb_Aaa("fst1")

                    If (FlowState = "end") Then
                        GoTo Exit_Jump
                    End If
                End If

                ' nKndEdi 2 starts with aZza_SkyFst, and every other value, including 0, takes
                ' aZza_EvrFst. At exit kinds 0 and 1 end with aZza_EvrEnd and kind 2 with
                ' aZza_SkyEnd.
                If (Not (o0App.bOfflin)) Then

                    '   Ftp
                    Select Case o0App.nKndEdi
                        Case 2
                            aZza_SkyFst()
                        Case Else
                            aZza_EvrFst()
                    End Select
                    ' aZza_EvrFst and aZza_SkyFst set "end" when the user gives up retrying a
                    ' server error.
                    If (FlowState = "end") Then
                        GoTo Exit_Jump
                    End If

                End If

                'Zip dictionary
                If ((Not (bRetFst)) And (Not (o0App.bOfflin)) _
                    AndAlso (Features.bZipAdr)) Then
                    ' Only the return code 21 leads to the notice. Even then the notice appears
                    ' only when IniData.CheckDialogFinish is set, and n_ZipAdrUpd is called only
                    ' when not first run, online and Features.bZipAdr is on.
                    If (n_ZipAdrUpd(z1UpyUrl, ZipUpdateFileName, q_AppPth(True), 0, "") = 21) Then
                        If (IniData.CheckDialogFinish) Then
                            q0Msg = "郵便番号辞書ファイルを更新しました。"
                            q0Ttl = "■ 郵便番号辞書ファイル更新 ■"
                            n0Dmy = MessageForm.n_MsgBox(1, q0Msg, q0Ttl, 10, True)
                        End If
                    End If
                End If

                ' If the Windows version check fails, the main window never opens and none of the
                ' exit saves below run.
                If (bSrt_WinVer(j1WinVerL, j1WinVerH, WinBuildLow, n1WinBldH, z1AppNme, q1WinOsx, True, QuestionUrl)) Then
                    AppForms.aZzb_Aaa("aaa1")
                    ' "abt" and "end" both skip every save below, so changes made in the session
                    ' are not written to the registry or the local file.
                    If (Not (FlowState = "abt" Or FlowState = "end")) Then

                        '   Write Grp
                        If (o0App.nKndPay = 1) Then
                            If (Not (o0App.bOfflin)) Then
                                ' The current group is saved together with the row count from
                                ' nZzc_XssRowS.
                                q0Dmy = SaveOrLoadGroup("sve", o0App.nGrpNow, nZzc_XssRowS(), 0, "")
                            End If
                        End If

                        '   Sky Upl
                        If (Not (o0App.bOfflin)) Then
                            With o0App
                                Select Case .nKndEdi
                                    Case 0, 1
                                        aZza_EvrEnd()
                                    Case 2
                                        aZza_SkyEnd()
                                End Select

                                ' The final upload runs after the edition-specific end sync,
                                ' whatever that sync returned.
                                b0Dmy = bSky_AcsUpl2(z1AppId, 0, "")
                            End With
                        End If

                        ' aZza_RegSet runs after the end sync so a new qCldBak set by aZza_EvrEnd
                        ' is persisted. It still runs if aZza_EvrEnd set FlowState to "end".
                        aZza_RegSet()

                        'Sve All
                        b0Dmy = SaveFile("lcl", Nothing, False, Nothing)

                    End If

                End If

            End If
        End If

' Every path reaches this label, including a failed b_AppOne start check or b_HddSsd check.
Exit_Jump:
        'Close
        If (Not (b_Dev())) Then
            b0Dmy = b_AppOne("end", z1AppId, z1AppNme, True)
        End If

        'Del Fol
        b0Dmy = b_FolDel(o0App.qFolTmp, 0, "")

        ' Application.Exit closes the message loops and End then terminates the process, so
        ' nothing after this runs.
        System.Windows.Forms.Application.Exit()

        End
    End Sub

    '
    '                   Reg
    '
    Public Sub aZza_RegSet()
        ' Each value is encoded with q_PwdEnc(2, ...) and written under the "app" section of
        ' z1AppId. aZza_RegGet reads the same keys back with q_PwdDec(2, ...), so a key name or
        ' encoding mode changed here must change there too.
        With o0App
            'Pay
            b0Dmy = b_Reg(2, z1AppId, "app", "sbs", q_PwdEnc(2, .nKndPay, False), 0, "")

            'Edi
            b0Dmy = b_Reg(2, z1AppId, "app", "knd", q_PwdEnc(2, .nKndEdi, False), 0, "")

            'Nbx
            b0Dmy = b_Reg(2, z1AppId, "app", "nbx", q_PwdEnc(2, .qNbx, False), 0, "")

            'Lmt
            b0Dmy = b_Reg(2, z1AppId, "app", "lmt", q_PwdEnc(2, .nLmt, False), 0, "")

            'Usr
            b0Dmy = b_Reg(2, z1AppId, "app", "edi", q_PwdEnc(2, .qEdi, False), 0, "")

            'Ist
            b0Dmy = b_Reg(2, z1AppId, "app", "ist", q_PwdEnc(2, .nIstS, False), 0, "")

            'Usr
            b0Dmy = b_Reg(2, z1AppId, "app", "nme", q_PwdEnc(2, .qUsrNme, False), 0, "")

            'Mal
            b0Dmy = b_Reg(2, z1AppId, "app", "mal", q_PwdEnc(2, .qUsrMal, False), 0, "")
            ' The password is encoded twice, first with mode 1 and then mode 2. aZza_RegGet
            ' reverses this by decoding mode 2 first and mode 1 second.
            b0Dmy = b_Reg(2, z1AppId, "app", "pwd", q_PwdEnc(2, q_PwdEnc(1, .qPwd, False), False), 0, "")

            'Svr
            b0Dmy = b_Reg(2, z1AppId, "app", "svr", q_PwdEnc(2, .nSvrNbr, False), 0, "")

            'Cst
            b0Dmy = b_Reg(2, z1AppId, "app", "cst", q_PwdEnc(2, .qCst, False), 0, "")

            'Pay
            b0Dmy = b_Reg(2, z1AppId, "app", "pay", q_PwdEnc(2, .qPay, False), 0, "")

            'App
            b0Dmy = b_Reg(2, z1AppId, "app", "app", q_PwdEnc(2, .qAppNme, False), 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "inf", q_PwdEnc(2, .qLicInf, False), 0, "")

            'Usr
            b0Dmy = b_Reg(2, z1AppId, "app", "reg", q_PwdEnc(2, .qUsrReg, False), 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "mes", q_PwdEnc(2, .qMesDtx, False), 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "bak", q_PwdEnc(2, .qCldBak, False), 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "bax", q_PwdEnc(2, .qCldBax, False), 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "baq", q_PwdEnc(2, .qCldBaq, False), 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "pwm", q_PwdEnc(2, .qPwdMry, False), 0, "")

            'AahChk
            b0Dmy = b_Reg(2, z1AppId, "app", "grp", .nGrpNow.ToString, 0, "")
            ' Group and category numbers are stored as plain text with no encoding, and
            ' aZza_RegGet reads them with n_Cchg alone.
            b0Dmy = b_Reg(2, z1AppId, "app", "ctg", .nCtg.ToString, 0, "")

            'SkyThd
            If (Not (.bLclStt) AndAlso Not (b_Dev())) Then
                ' The data folder is stored only when not in development mode and bLclStt is
                ' False. In development mode aZza_RegGet forces the folder back to q_AppPth(True)
                ' & DataFolderE anyway.
                b0Dmy = b_Reg(2, z1AppId, "app", "fol", q_PwdEnc(2, .qFolDatE, False), 0, "")
            End If

            ' The encoded start count already includes this run's increment from aZza_RegGet.
            b0Dmy = b_Reg(2, z1AppId, "app", "cnt", q_PwdEnc(2, .mCntS, False), 0, "")

            'Size
            b0Dmy = b_Reg(2, z1AppId, "app", "mdi", .nMdiWin.ToString, 0, "")
            ' Window state and bounds are stored as plain numbers. aZza_RegGet range-checks them
            ' when reading.
            b0Dmy = b_Reg(2, z1AppId, "app", "lft", .nMdiLft.ToString, 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "top", .nMdiTop.ToString, 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "wid", .nMdiWid.ToString, 0, "")
            b0Dmy = b_Reg(2, z1AppId, "app", "hei", .nMdiHei.ToString, 0, "")
        End With
    End Sub

    '
    '                 Set
    '
    Public Sub aZza_Set()
        '
        'Ctl Color
        ReDim HeaderColors(5)
        ' Chk03 evaluates to 64 and Ext3 to 80, giving RGB (0,64,0), (80,80,0), (64,0,0) and
        ' (0,0,64). Renumbering those columns therefore changes these colours, and index 0 and
        ' index 5 stay at the default Color value.
        HeaderColors(1) = Color.FromArgb(0, z1ColAasChk03, 0)
        HeaderColors(2) = Color.FromArgb(z1ColAasExt3, z1ColAasExt3, 0)
        HeaderColors(3) = Color.FromArgb(z1ColAasChk03, 0, 0)
        HeaderColors(4) = Color.FromArgb(0, 0, z1ColAasChk03)

        '   Fnc
        With Features
            ' Every switch is first cleared so the edition and payment branches below only need to
            ' turn features on or off relative to this all-off state.
            .bAgeYearS = False
            .BarcodeEnabled = False
            .BrowseEnabled = False
            .ChangeTracking = False
            .CalendarBackup = False
            .InputFormEnabled = False
            .MailEnabled = False
            .bMap = False
            .MultiLineEntry = False
            .MultiLineLayout = False
            .MoveEnabled = False
            .bNot = False
            .ParseUtility = False
            .SearchMagnifier = False
            .ReportEnabled = False
            .ScheduleEnabled = False
            .TelephoneLine = False
            .TemplateEnabled = False
            .bZipAdr = False
            .ProEdition = False

            .ExtraEnabled = False
        End With

        '   Max
        With o1Max
            ' These are the baseline limits. The qEdi "hyp" branch keeps them, other editions
            ' lower them, and payment kind 0 lowers them further.
            .nAahRowS = 300
            .nAasRowS = 10000
            .GroupLimit = 10

            .nImgS = 15
            .ExpandLimit = 15
            .JumpAasLimit = 100
            .JumpPrevLimit = 10
            .MasterLimit = 50000
            .nPdfS = 5
            .ProfileLimit = 8
        End With

        '   Win
        j1WinVerL = "10.0"
        ' The Windows range handed to bSrt_WinVer is version 10.0 to 11.0 and builds 10240 to
        ' 22632.
        j1WinVerH = "11.0"
        WinBuildLow = 10240
        n1WinBldH = 22632

        q1WinOsx = "日本語 Windows 11(大型アップデート考慮制限) / Windows 10"

        '   Fnc
        Select Case o0App.qEdi
            ' "hyp" turns on every feature except bNot, TelephoneLine, ProEdition and
            ' ExtraEnabled, and keeps the baseline limits.
            Case "hyp"
                With Features
                    .bAgeYearS = True
                    .BarcodeEnabled = True
                    .BrowseEnabled = True
                    .ChangeTracking = True
                    .CalendarBackup = True
                    .InputFormEnabled = True
                    .MailEnabled = True
                    .bMap = True
                    .MultiLineEntry = True
                    .MultiLineLayout = True
                    .MoveEnabled = True
                    .ParseUtility = True
                    .SearchMagnifier = True
                    .ReportEnabled = True
                    .ScheduleEnabled = True
                    .TemplateEnabled = True
                    .bZipAdr = True
                End With
            ' Any other qEdi value, including an empty one, gets only CalendarBackup and
            ' ParseUtility and reduced limits, for example 3 groups instead of 10.
            Case Else
                With Features
                    .CalendarBackup = True
                    .ParseUtility = True
                End With
                With o1Max
                    .nAahRowS = 100
                    .nAasRowS = 3000
                    .GroupLimit = 3

                    .nImgS = 4
                    .ExpandLimit = 5
                    .JumpAasLimit = 100
                    .JumpPrevLimit = 10
                    .MasterLimit = 10000
                    .nPdfS = 0
                    .ProfileLimit = 8
                End With
        End Select

        ' Payment kind 0 runs after the edition branch and overrides it. For example, with "hyp"
        ' and kind 0, BarcodeEnabled stays on, but CalendarBackup and TemplateEnabled go off and
        ' GroupLimit drops to 1.
        Select Case o0App.nKndPay

            Case 0

                With Features
                    .CalendarBackup = False
                    .MoveEnabled = False
                    .MultiLineEntry = False
                    .MultiLineLayout = False
                    .ParseUtility = False
                    .TemplateEnabled = False
                End With
                With o1Max
                    .nAahRowS = 10
                    .nAasRowS = 10
                    .GroupLimit = 1

                    .nImgS = 0
                    .ExpandLimit = 5
                    .JumpAasLimit = 5
                    .JumpPrevLimit = 2
                    .MasterLimit = 10
                    .nPdfS = 0
                    .ProfileLimit = 1
                End With
        End Select

        'Grp
        With o0App
            ' A stored group outside 1 to GroupLimit resets to 1; with GroupLimit 3, a stored 5
            ' becomes 1. The check uses the limit in force here, before aZza_SetPro can raise
            ' GroupLimit.
            Select Case .nGrpNow
                Case Is < 1, Is > o1Max.GroupLimit
                    o0App.nGrpNow = 1
            End Select
        End With

    End Sub

    '
    '                   Bool
    '
    Public Function bZza_RegLix(ByRef nRetErr As Integer, ByRef qRetErr As String) As Boolean

        'Del All AahRow
        Return b_RegDel("kob7\app", nRetErr, qRetErr)

    End Function

    '
    '                   Evr End
    '
    Private Sub aZza_EvrEnd()

        ' The end-of-session sync does nothing unless CalendarBackup is on. It first reports the
        ' session end through bSky_UseSttEnd mode 2 and then may run a server backup.
        Dim nErr As Integer = 0
        Dim qErr As String = ""

        If (Features.CalendarBackup) Then

            With o0App
                '   Evr Dat

                Do While (Not (bSky_UseSttEnd(2, .qNbx, 0, 0, .qClpSkv, nErr, qErr)))

                    ' The loop repeats until bSky_UseSttEnd succeeds or the user declines a retry.
                    ' Declining sets FlowState to "end" and leaves the method, so the backup step
                    ' is skipped.
                    If (MessageForm.b_ErrRetry(nErr, "クラウドエラー", qErr)) Then
                        Continue Do
                    Else
                        FlowState = "end"
                        Exit Sub
                    End If
                Loop

                'Bak Evr
                If (Not (.bOfflin)) Then
                    ' The backup runs only when IsBackupDue says so. The date is recorded only
                    ' when b0CldBak is True after aSky_Skb.
                    If (IsBackupDue()) Then
                        aSky_Skb()
                        If (b0CldBak) Then
                            ' qCldBak receives the q_Dte result, and aZza_RegSet later writes it
                            ' under "bak".
                            .qCldBak = q_Dte(-1, False, 11)
                        End If
                    End If
                End If

            End With

        End If
    End Sub

    '
    '                   Evr Fst
    '
    Private Sub aZza_EvrFst()

        ' The start-of-session counterpart of aZza_EvrEnd uses bSky_UseSttEnd mode 1 with the
        ' current group number, and runs only when CalendarBackup is on.
        Dim nErr As Integer = 0
        Dim qErr As String = ""

        If (Features.CalendarBackup) Then

            With o0App

                Do While (Not (bSky_UseSttEnd(1, .qNbx, o0App.nGrpNow, 0, .qClpSkv, nErr, qErr)))
                    If (MessageForm.b_ErrRetry(nErr, "クラウドエラー", qErr)) Then
                        Continue Do
                    Else
                        ' Exit Do ends the retry loop. Main then sees FlowState "end" and stops
                        ' start-up.
                        FlowState = "end"
                        Exit Do
                    End If
                Loop

            End With

        End If
    End Sub

    '
    '                    Init
    '
    Private Sub aZza_Ini()

        ' The method lays down every default before stored settings and files are applied.
        ' Header's text fields are built by appending, so they hold the intended lists only if
        ' they are empty when this runs; in this module it is called once, from Main.
        Dim nCol As Integer = 0
        Dim nRow As Integer = 0
        Dim qCll As String = ""

        '   Grp
        ReDim o0GrpA(1000)

        '   PrfNme
        ReDim ProfileNames(z1ColAasStr21 - 1)

        '   Fol/ Add
        q1FolImg = q_AppPth(True) & z1FolImg
        q1FolPdf = q_AppPth(True) & z1FolPdf

        '   Grp
        For nRow = 1 To 999

            ' Groups 1 to 999 get a default label containing their number, for example "＜グループ3＞"
            ' for row 3, with no files and no class.
            With o0GrpA(nRow)
                .nCla = 0
                .qCla = ""
                .qGrp = "＜グループ" & nRow.ToString & "＞"
                .nFilS = 0
                .qExt = ""
            End With
        Next

        '   App
        With o0App
            ' These o0App defaults are what remains for any registry key aZza_RegGet does not
            ' find.
            .nKndPay = 0
            .nKndEdi = 0

            .bOfflin = False
            .bLclStt = False

            .qNbx = ""
            .nLmt = 0
            .qEdi = ""
            .nIstS = 1

            .qUsrNme = ""
            .qUsrMal = ""
            .qPwd = ""
            .nSvrNbr = 0

            .qCst = ""
            .qPay = ""

            .qClpSkv = ""
            .qFilPay = q_AppPth(True) & z1FilPay

            .qAppNme = ""
            .qLicInf = ""

            .qUsrReg = ""
            .qMesDtx = ""
            .qCldBak = ""
            .qCldBax = "クラウドバックアップ通知スパン：毎日"
            .qCldBaq = "この通知は、" _
                       & "「初期値設定」ウインドウの" _
                       & " クラウドバックアップ通知スパンで" _
                       & " そのスパンを設定できますので、ご確認ください。"

            .qPwdMry = ""

            .nGrpNow = 1
            .nCtg = 0

            .qFolDatE = q_AppPth(True) & DataFolderE
            .qFolDatF = q_AppPth(True) & DataFolderF
            .qFolDatS = q_AppPth(True) & DataFolderS
            .qFolTpl = q_AppPth(True) & TemplateFolderName
            .qFolTmp = q_AppPth(True) & z1FolTmp

            .nMdiWin = 2

            .nMdiLft = 0
            .nMdiTop = 0
            .nMdiWid = z1FrmMinWid
            .nMdiHei = z1FrmMinHei

        End With

        '   Fnd
        With Find
            .IsEntered = False
            .FindText1 = ""
            .FindText2 = ""
            .FindText3 = ""
            .FindText4 = ""
            .FindText5 = ""
            .FindText6 = ""
            .FindText7 = ""
            .FindText8 = ""
        End With

        '   Hed
        With Header

            .Id = "1000000000000000"

            ' Each string setting is a list with one vbCrLf-terminated line per column, so each
            ' ends with 36 lines. Columns 1 to 16 are in use and 17 to 36 are not.
            For nCol = 1 To z1HedStrS
                Select Case nCol
                    Case 1 To 16
                        .qClpStrUse = .qClpStrUse & "True" & vbCrLf
                    Case Else
                        .qClpStrUse = .qClpStrUse & "False" & vbCrLf
                End Select

                ' Columns 1 to 19 get default names and their own IME flag. Columns 20 to 36 get
                ' an empty name line and IME "False", so the line count still matches the column
                ' count.
                Select Case nCol
                    Case 1                     '        AasStr01
                        .qClpStrNme = .qClpStrNme & "顧客分類" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 2                     '        AasStr02
                        .qClpStrNme = .qClpStrNme & "顧客コード" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 3                     '        AasStr03
                        .qClpStrNme = .qClpStrNme & "顧客種類" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 4                     '        AasStr04
                        .qClpStrNme = .qClpStrNme & "郵便番号" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 5                     '        AasStr05
                        .qClpStrNme = .qClpStrNme & "住所1" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 6                     '        AasStr06
                        .qClpStrNme = .qClpStrNme & "住所2" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 7                     '        AasStr07
                        .qClpStrNme = .qClpStrNme & "住所3" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 8                     '        AasStr08
                        .qClpStrNme = .qClpStrNme & "名前1" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 9                     '        AasStr09
                        .qClpStrNme = .qClpStrNme & "名前2" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 10                    '        AasStr10
                        .qClpStrNme = .qClpStrNme & "名前3" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 11                    '        AasStr11
                        .qClpStrNme = .qClpStrNme & "かな" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 12                    '        AasStr12
                        .qClpStrNme = .qClpStrNme & "電話番号" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 13                    '        AasStr13
                        .qClpStrNme = .qClpStrNme & "モバイル番号" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 14                    '        AasStr14
                        .qClpStrNme = .qClpStrNme & "FAX番号" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 15                    '        AasStr15
                        .qClpStrNme = .qClpStrNme & "メールアドレス" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 16                    '        AasStr16
                        .qClpStrNme = .qClpStrNme & "URL" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf

                    Case 17                    '        AasStr17
                        .qClpStrNme = .qClpStrNme & "郵便番号予備" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                    Case 18                    '        AasStr18
                        .qClpStrNme = .qClpStrNme & "住所予備" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf
                    Case 19                    '        AasStr19
                        .qClpStrNme = .qClpStrNme & "顧客特徴" & vbCrLf
                        .qClpStrIme = .qClpStrIme & "True" & vbCrLf

                    Case Else
                        .qClpStrNme = .qClpStrNme & vbCrLf
                        .qClpStrIme = .qClpStrIme & "False" & vbCrLf
                End Select

            Next nCol

            ' Only date columns 1 and 2 are in use with names. The other ten get "False" and an
            ' empty name line.
            For nCol = 1 To HeaderOtherSize

                Select Case nCol

                    Case 1
                        .qClpDteUse = .qClpDteUse & "True" & vbCrLf
                        .ClipboardDateName = .ClipboardDateName & "誕生日" & vbCrLf
                    Case 2
                        .qClpDteUse = .qClpDteUse & "True" & vbCrLf
                        .ClipboardDateName = .ClipboardDateName & "登録日" & vbCrLf

                    Case Else
                        .qClpDteUse = .qClpDteUse & "False" & vbCrLf
                        .ClipboardDateName = .ClipboardDateName & vbCrLf
                End Select

            Next nCol

            ' The loop counts 13 to 24 to match the number-row numbering, but it still produces 12
            ' lines. Columns 13 and 14 are in use, and every line gets comma "True" and kind "0".
            For nCol = 13 To 24

                Select Case nCol

                    Case 13
                        .qClpNumUse = .qClpNumUse & "True" & vbCrLf
                        .ClipboardAmountName = .ClipboardAmountName & "初回数値" & vbCrLf
                        .ClipboardAmountComma = .ClipboardAmountComma & "True" & vbCrLf
                    Case 14
                        .qClpNumUse = .qClpNumUse & "True" & vbCrLf
                        .ClipboardAmountName = .ClipboardAmountName & "更新数値" & vbCrLf
                        .ClipboardAmountComma = .ClipboardAmountComma & "True" & vbCrLf

                    Case Else
                        .qClpNumUse = .qClpNumUse & "False" & vbCrLf
                        .ClipboardAmountName = .ClipboardAmountName & vbCrLf
                        .ClipboardAmountComma = .ClipboardAmountComma & "True" & vbCrLf
                End Select

                .ClipboardAmountKind = .ClipboardAmountKind & "0" & vbCrLf

            Next nCol

            ' Check columns 25 and 26 are in use with names. Columns 27 to 36 get "False" and
            ' empty name lines, giving 12 lines in all.
            For nCol = 25 To 36
                Select Case nCol
                    Case 25
                        .qClpChkUse = .qClpChkUse & "True" & vbCrLf
                        .ClipboardFlagName = .ClipboardFlagName & "毎年年賀状" & vbCrLf
                    Case 26
                        .qClpChkUse = .qClpChkUse & "True" & vbCrLf
                        .ClipboardFlagName = .ClipboardFlagName & "毎年暑中見舞い" & vbCrLf

                    Case Else
                        .qClpChkUse = .qClpChkUse & "False" & vbCrLf
                        .ClipboardFlagName = .ClipboardFlagName & vbCrLf
                End Select

            Next nCol

            .bUseHstRowS = True
            .bUseHstChkS = True
            .bUseHstDteLast = True
            .bUseHstSum = True
            .qHstRowS = "履歴行数"
            .HistoryFlagCount = "履歴チェック数"
            .qHstDteLast = "履歴最後日付"
            .qHstSum = "履歴累計数値"

            .bUseUpd = True
            .Update = "更新日"

            .bUseAahChk = True
            .bUseAahDte = True
            .bUseAahStr1 = True
            .bUseAahStr2 = True
            .bUseAahStr3 = True
            .bUseAahStr4 = True
            .bUseAahNum = True
            .bUseAahSum = True
            .SummaryFlag = "チェック"
            .SummaryDate = "日付"
            .SummaryText1 = "文字1"
            .SummaryText2 = "文字2"
            .SummaryText3 = "文字3"
            .SummaryText4 = "文字4"
            .SummaryAmount = "数値"
            .SummaryTotalText = "累計数値"
            .bImeAahStr1 = True
            .bImeAahStr2 = True
            .bImeAahStr3 = True
            .bImeAahStr4 = True

            .SummaryAmountKind = 0
            .SummaryTotalKind = 0
            .SummaryAmountComma = True
            .SummaryTotalComma = True

            .bUseXpdRow = True
            .bUseXpdStr = True
            .bUseXpdDte = True
            .bUseXpdNum = True
            .bUseXpdChk = True
            .qXpdStr = "拡張文字"
            .ExpandDate = "拡張日付"
            .ExpandAmount = "拡張数値"
            .ExpandFlag = "拡張チェック"
            .bImeXpdStr = True
            .nKtaXpdNum = 0
            .bCmaXpdNum = True

            .ClipboardExpand = ""
            ' ClipboardExpand receives one default label per index up to UltExpandLimit: "拡張1",
            ' "拡張2", and so on to "拡張999".
            For nCol = 1 To UltExpandLimit
                .ClipboardExpand = .ClipboardExpand & "拡張" & nCol.ToString & vbCrLf
            Next

            .nHedNot = 0
            .HeaderBarcode = 0
            .HeaderZipCode1 = 0
            .HeaderAddressZip1 = 0
            .HeaderAddress2 = 0
            .HeaderAddress3 = 0
            .HeaderZipCode2 = 0
            .HeaderAddressZip2 = 0
            .HeaderName1 = 0
            .HeaderName2 = 0
            .HeaderName3 = 0
            .HeaderMail = 0
            .nHedUrl = 0
            .HeaderPhone = 0
            .HeaderSchedule = 0
            .nHedAge = 0
            .nHedYearS = 0

        End With

        '   Ini
        With IniData
            ' These IniData defaults are replaced when Main calls LoadFile("ini").
            .ComboStartAax = 1
            .nJumpAas = 10
            .nJumpPrv = 5
            .nAasFixColS = 3
            .CheckFindImmediate = True
            .CheckFindFuzzy = True
            .CheckImportFuzzy = True
            .CheckImportAab = False
            .ComboBarcode = BarcodeSize
            .nBcfLen = 12
            'Cb/ BcdInp
            .CheckBarcodeCd = True
            .ComboBarcodeEdit = 0
            .CheckBarcodeAab = False
            .CheckAasHistory = True
            .CheckAasUpdate = True
            .bChkZipPrf = True
            .bChkZipWid = False
            .bChkMovTab = False
            .CheckMoveEnter = False
            .nSkdDayS = 30
            .nCboImgMod = 4

            .InvoiceCopy1 = ""
            .InvoiceCopy2 = ""
            .InvoiceCopy3 = "様"
            .InvoicePeriod1 = "様"
            .InvoicePeriod2 = ""
            .InvoicePeriod3 = ""

            .CheckDialogFinish = True
            .CheckConfirmDelete = True
            .MailAddress = ""
            .MailName = ""
            .MailTitle = ""
            .CheckMailName = True
            .MailSmtpServer = ""
            .qMlxPort = ""
            .MailUser = ""
            .MailPassword = ""

            .CheckMailBcc = False
            .MailBody = ""
        End With

        '   Lcl
        With LocalData
            ' FolderPath is the user's Personal folder passed through q_AddYen. FilePath is the
            ' same folder followed by a default file name.
            .FolderPath = q_AddYen(System.Environment.GetFolderPath(
                                System.Environment.SpecialFolder.Personal))
            .FilePath = q_AddYen(System.Environment.GetFolderPath(
                              System.Environment.SpecialFolder.Personal)) & "ファイル.txt"

            .CheckInvoiceCopy = False
            .bChkPaper = False
            .bChkPassive = True
            .ComboBackup = 2
            .CheckSkyMdb = True
            .CheckSkyTemplate = True

            .ClipboardAasWidth = ""
            ' The Aas width list has one "80" entry per column 1 to 85. Each entry, the last
            ' included, ends with a tab.
            For nCol = 1 To z1ColAasIdz
                .ClipboardAasWidth = .ClipboardAasWidth & "80" & vbTab
            Next

            .ClipboardAabWidth = "120" & vbTab _
                       & "360" & vbTab _
                       & "35" & vbTab _
                       & "80" & vbTab _
                       & "35" & vbTab _
                       & "45" & vbTab _
                       & "45" & vbTab _
                       & "45" & vbTab _
                       & "120" & vbTab _
                       & "140" & vbTab _
                       & "35" & vbTab _
                       & "70" & vbTab _
                       & "35"

            ' The Aah width list starts with 60 for column 1 and then adds one entry for each
            ' column 2 through z1ColAasIdz: 140 for columns 3 to 6 and 100 for the rest.
            .ClipboardAahWidth = "60" & vbTab
            For nCol = z1ColAahDte To z1ColAasIdz
                Select Case nCol
                    Case z1ColAahStr1, z1ColAahStr2, z1ColAahStr3, z1ColAahStr4
                        .ClipboardAahWidth = .ClipboardAahWidth & "140" & vbTab
                    Case Else
                        .ClipboardAahWidth = .ClipboardAahWidth & "100" & vbTab
                End Select
            Next

            .ClipboardExpandWidth = "120" & vbTab _
                         & "360" & vbTab _
                         & "10" & vbTab _
                         & "10" & vbTab _
                         & "10" & vbTab _
                         & "120" & vbTab _
                         & "120" & vbTab _
                         & "80"

            .ClipboardMasWidth = "440" & vbTab _
                         & "160" & vbTab _
                         & "0"

            .ImportHeader = 12
            .PrefixKind = 1

            .MasterFuzzy = True
            .MasterLearn = True
            .bMasDel = True
            .ComboMarkField = 1
            .ComboMarkDate = 1
            .bAddHed = False
            .bExpHst = False
            .bExpUpd = False

            .SortField1 = 1
            .SortOrder1 = 1
            ' Both secondary sort keys default to column 79 (z1ColAasExt2), and the primary key to
            ' column 1.
            .SortField2 = z1ColAasExt2
            .SortOrder2 = 1
            .SortField3 = z1ColAasExt2
            .SortOrder3 = 1
            .SortFieldHeader = 2
            .SortOrderHeader = 1

            .PrintChanged = False
            .bPrnMono = False
            .bPrvCustom = True

            .dPrvZoom = 1
            .PreviewSmooth = True
            .bPrvMono = False

        End With

        '   Prs
        With Preset

            ' BuildPrintSettings fills qCll for each index, and the Select stores it in the
            ' matching Clipboard01 to Clipboard20 field. There are only 20 cases, so raising
            ' UltProfileLimit above 20 would build settings that are never stored.
            For nCol = 1 To UltProfileLimit

                BuildPrintSettings(nCol, qCll)

                Select Case nCol
                    Case 1
                        .Clipboard01 = qCll
                    Case 2
                        .Clipboard02 = qCll
                    Case 3
                        .Clipboard03 = qCll
                    Case 4
                        .Clipboard04 = qCll
                    Case 5
                        .Clipboard05 = qCll
                    Case 6
                        .Clipboard06 = qCll
                    Case 7
                        .Clipboard07 = qCll
                    Case 8
                        .Clipboard08 = qCll
                    Case 9
                        .Clipboard09 = qCll
                    Case 10
                        .Clipboard10 = qCll
                    Case 11
                        .Clipboard11 = qCll
                    Case 12
                        .Clipboard12 = qCll
                    Case 13
                        .Clipboard13 = qCll
                    Case 14
                        .Clipboard14 = qCll
                    Case 15
                        .Clipboard15 = qCll
                    Case 16
                        .Clipboard16 = qCll
                    Case 17
                        .Clipboard17 = qCll
                    Case 18
                        .Clipboard18 = qCll
                    Case 19
                        .Clipboard19 = qCll
                    Case 20
                        .Clipboard20 = qCll
                End Select

            Next
        End With

        '   Row/ Clp
        With o1Row
            .nClpRowS = 0
            .ClipText = ""
        End With

        '   Upx2
        With o0Upx2
            ' These values describe the update target for b_Upx2, which Main calls with o0Upx2.
            ' The working folder is TmpUpx under the application folder.
            .qExe = "kob7.exe"
            .qNme = z1AppNme
            .qFol = q_AppPth(True) & "TmpUpx\"
        End With

        'Sch
        ResetSearchState()

    End Sub

    '
    '                    Lic
    '
    Private Sub aZza_LicCst()

        ' Only the custom code "x21" adds text. The note is appended to qLicInf, which was read
        ' from the registry and is written back by aZza_RegSet.
        With o0App
            Select Case .qCst
                Case "x21"
                    .qLicInf = .qLicInf & vbCrLf & vbCrLf _
                              & "▼サンプル工房社 カスタマイズ開発" & vbCrLf _
                              & "「基本入力」の右に自由入力欄設置"
            End Select
        End With

    End Sub

    '
    '                    Lic
    '
    Private Sub aZza_LicPay()

        ' The paid-service heading is always appended. Each feature is recognised by InStr, so
        ' qPay containing both "Pro" and "Sx0" sets ProEdition and ExtraEnabled and adds both
        ' lines.
        With o0App
            .qLicInf = .qLicInf & vbCrLf & vbCrLf _
                      & "▼有料サービス"

            If (InStr(.qPay, "Pro") > 0) Then
                Features.ProEdition = True
                .qLicInf = .qLicInf & vbCrLf _
                          & "プロ仕様"
            End If

            If (InStr(.qPay, "Sx0") > 0) Then
                Features.ExtraEnabled = True
                .qLicInf = .qLicInf & vbCrLf _
                          & "弊社サーバー送信機能（1メール単位）"
            End If

        End With

    End Sub

    '
    '                     Pre
    '       ファイルフォルダパスセットを最初に実施する
    '
    Private Sub aZza_Pre(ByRef bRetFst As Boolean)

        ' The stored application folder detects the first run. An empty read marks the first run,
        ' and the current folder is then written so later starts read a value.
        Dim qSve As String = ""

        'Chk Fst
        b0Dmy = b_Reg(1, z1AppId, "zzz", "app", qSve, 0, "")
        If (qSve = "") Then
            bRetFst = True
        End If

        'Sve App
        b0Dmy = b_Reg(2, z1AppId, "zzz", "app", My.Application.Info.DirectoryPath, 0, "")

    End Sub

    '
    '                      Get
    '
    Private Sub aZza_RegGet()

        ' Each key is read into qGet and, when present, decoded into o0App, so defaults from
        ' aZza_Ini survive for missing keys. Window bounds are checked against the primary
        ' screen's working area.
        Dim qGet As String = ""

        'Phys
        Dim PhysRect As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea

        'Pay
        With o0App
            ' Only a decoded value of exactly "1" gives payment kind 1; any other value leaves 0.
            .nKndPay = 0
            b0Dmy = b_Reg(1, z1AppId, "app", "sbs", qGet, 0, "")
            Select Case q_PwdDec(2, qGet, False)
                Case "1"
                    .nKndPay = 1
            End Select

            'Edi
            .nKndEdi = 0
            b0Dmy = b_Reg(1, z1AppId, "app", "knd", qGet, 0, "")
            ' Decoded "1" and "2" select edition kinds 1 and 2, and anything else leaves 0. Main
            ' then routes kind 2 to aZza_SkyFst and aZza_SkyEnd.
            Select Case q_PwdDec(2, qGet, False)
                Case "1"
                    .nKndEdi = 1
                Case "2"
                    .nKndEdi = 2
            End Select

            'Nbx
            .qNbx = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "nbx", qGet, 0, "")
            If (qGet <> "") Then
                .qNbx = q_PwdDec(2, qGet, False)
            End If

            'Lmt
            .nLmt = 0
            b0Dmy = b_Reg(1, z1AppId, "app", "lmt", qGet, 0, "")
            If (qGet <> "") Then
                .nLmt = n_Cchg(q_PwdDec(2, qGet, False))
            End If

            'Edi
            .qEdi = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "edi", qGet, 0, "")
            If (qGet <> "") Then
                .qEdi = q_PwdDec(2, qGet, False)
            End If

            'Ist
            .nIstS = 1
            b0Dmy = b_Reg(1, z1AppId, "app", "ist", qGet, 0, "")
            If (qGet <> "") Then
                .nIstS = n_Cchg(q_PwdDec(2, qGet, False))
            End If

            'Usr
            .qUsrNme = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "nme", qGet, 0, "")
            If (qGet <> "") Then
                .qUsrNme = q_PwdDec(2, qGet, False)
            End If

            .qUsrMal = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "mal", qGet, 0, "")
            If (qGet <> "") Then
                .qUsrMal = q_PwdDec(2, qGet, False)
            End If

            .qPwd = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "pwd", qGet, 0, "")
            If (qGet <> "") Then
                ' The password is decoded in the reverse order of aZza_RegSet: mode 2 first, then
                ' mode 1.
                qGet = q_PwdDec(2, qGet, False)
                .qPwd = q_PwdDec(1, qGet, False)
            End If

            'Svr
            .nSvrNbr = 0
            b0Dmy = b_Reg(1, z1AppId, "app", "svr", qGet, 0, "")
            If (qGet <> "") Then
                .nSvrNbr = n_Cchg(q_PwdDec(2, qGet, False))
            End If

            'CST
            .qCst = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "cst", qGet, 0, "")
            If (qGet <> "") Then
                .qCst = q_PwdDec(2, qGet, False)
            End If

            'Pay
            .qPay = ""
            b0Dmy = b_Reg(1, z1AppId, "app", "pay", qGet, 0, "")
            If (qGet <> "") Then
                .qPay = q_PwdDec(2, qGet, False)
            End If

            'App
            b0Dmy = b_Reg(1, z1AppId, "app", "app", qGet, 0, "")
            If (qGet <> "") Then
                .qAppNme = q_PwdDec(2, qGet, False)
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "inf", qGet, 0, "")
            If (qGet <> "") Then
                .qLicInf = q_PwdDec(2, qGet, False)
            End If

            'Usr
            b0Dmy = b_Reg(1, z1AppId, "app", "reg", qGet, 0, "")
            If (qGet <> "") Then
                .qUsrReg = q_PwdDec(2, qGet, False)
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "mes", qGet, 0, "")
            If (qGet <> "") Then
                .qMesDtx = q_PwdDec(2, qGet, False)
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "bak", qGet, 0, "")
            If (qGet <> "") Then
                .qCldBak = q_PwdDec(2, qGet, False)
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "bax", qGet, 0, "")
            If (qGet <> "") Then
                .qCldBax = q_PwdDec(2, qGet, False)
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "baq", qGet, 0, "")
            If (qGet <> "") Then
                .qCldBaq = q_PwdDec(2, qGet, False)
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "pwm", qGet, 0, "")
            If (qGet <> "") Then
                .qPwdMry = q_PwdDec(2, qGet, False)
            End If
        End With

        'AahChk
        b0Dmy = b_Reg(1, z1AppId, "app", "grp", qGet, 0, "")
        If (qGet <> "") Then
            ' Group and category are read as plain numbers with no decoding. aZza_Set later resets
            ' an out-of-range group to 1.
            o0App.nGrpNow = n_Cchg(qGet)
        End If

        b0Dmy = b_Reg(1, z1AppId, "app", "ctg", qGet, 0, "")
        If (qGet <> "") Then
            o0App.nCtg = n_Cchg(qGet)
        End If

        'Path
        With o0App

            b0Dmy = b_Reg(1, z1AppId, "app", "fol", qGet, 0, "")
            If (qGet <> "") Then
                .qFolDatE = q_PwdDec(2, qGet, False)
            End If
            ' In development mode the stored data folder is always replaced by the folder under
            ' the application path.
            If (b_Dev()) Then
                .qFolDatE = q_AppPth(True) & DataFolderE
            End If

        End With

        'Cnt
        With o0App
            b0Dmy = b_Reg(1, z1AppId, "app", "cnt", qGet, 0, "")
            If (qGet <> "") Then
                .mCntS = m_Cchg(q_PwdDec(2, qGet, False))
            End If

            ' The count goes up by one on every start, even when no stored value was found.
            ' aZza_RegSet writes it back at the end of a normal run.
            .mCntS += 1

        End With

        'Size
        '       L / Set/ Pnt(Top-Left)/ Wid/ Hei
        With o0App

            b0Dmy = b_Reg(1, z1AppId, "app", "mdi", qGet, 0, "")
            If (qGet <> "") Then
                .nMdiWin = n_Cchg(qGet)
                ' Only window states 1 and 2 are accepted; any other stored number becomes 2.
                Select Case .nMdiWin
                    Case 1 To 2
                    Case Else
                        .nMdiWin = 2
                End Select
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "lft", qGet, 0, "")
            If (qGet <> "") Then
                .nMdiLft = n_Cchg(qGet)
                Select Case .nMdiLft
                    ' A left position is kept only within 1 to working width minus 30. With a
                    ' 1920-pixel-wide area, 1 to 1890 is kept and anything else, 0 included,
                    ' becomes 0.
                    Case Is < 1, Is > PhysRect.Width - 30
                        .nMdiLft = 0
                End Select
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "top", qGet, 0, "")
            If (qGet <> "") Then
                .nMdiTop = n_Cchg(qGet)
                Select Case .nMdiTop
                    Case Is < 1, Is > PhysRect.Height - 30
                        .nMdiTop = 0
                End Select
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "wid", qGet, 0, "")
            If (qGet <> "") Then
                ' A stored width or height of zero or less leaves the minimum default from
                ' aZza_Ini.
                If (n_Cchg(qGet) > 0) Then
                    .nMdiWid = n_Cchg(qGet)
                End If
            End If

            b0Dmy = b_Reg(1, z1AppId, "app", "hei", qGet, 0, "")
            If (qGet <> "") Then
                If (n_Cchg(qGet) > 0) Then
                    .nMdiHei = n_Cchg(qGet)
                End If
            End If
        End With

    End Sub

    '
    '                      Set Pro
    '
    Private Sub aZza_SetPro()

        ' This runs after aZza_LicPay has set ProEdition, and it overrides limits from aZza_Set.
        ' For example, a non-"hyp" Pro copy goes from 3 groups and 0 PDFs to 30 groups and 10
        ' PDFs.
        If (Features.ProEdition) Then

            With Features
                .bNot = True
                .TelephoneLine = True
            End With

            With o1Max
                .nAasRowS = 20000
                .GroupLimit = 30

                .nImgS = 21
                .nPdfS = 10
                .ExpandLimit = 30
            End With
        End If

    End Sub

    '
    '                   Sky End
    '
    Public Sub aZza_SkyEnd()

        ' The current group file is uploaded first, then the file for group 0 and the template
        ' (-1) if enabled. Declining a retry on any upload leaves the method and skips the file
        ' moves at the end.
        Dim nErr As Integer = 0
        Dim nRow As Integer = 0
        Dim qErr As String = ""

        Dim qLclFil As String = ""
        Dim qMdbFil As String = ""
        Dim qMdxFil As String = ""

        ' Both name arrays are sized to index GroupLimit + 1, so GetMdbFileNames has room for one
        ' entry per group starting at index 1.
        Dim qMdbA(o1Max.GroupLimit + 1) As String
        Dim qMdxA(o1Max.GroupLimit + 1) As String

        '   Dat
        qLclFil = GetFileName("bas", o0App.nGrpNow, 0)

        ' Each upload retries until bSky_UseUpl succeeds or the user declines. Unlike the start
        ' routines, declining here does not set FlowState.
        Do While (Not (bSky_UseUpl(qLclFil, nErr, qErr)))
            If (MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)) Then
                Continue Do
            Else
                Exit Sub
            End If
        Loop

        With LocalData
            If (.CheckSkyMdb) Then
                ' Group number 0 selects the shared file, uploaded only when CheckSkyMdb is on.
                qLclFil = GetFileName("bas", 0, 0)

                Do While (Not (bSky_UseUpl(qLclFil, nErr, qErr)))
                    If (MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)) Then
                        Continue Do
                    Else
                        Exit Sub
                    End If
                Loop
            End If

            If (.CheckSkyTemplate) Then
                ' Group number -1 selects the template file, uploaded only when CheckSkyTemplate
                ' is on.
                qLclFil = GetFileName("bas", -1, 0)

                Do While (Not (bSky_UseUpl(qLclFil, nErr, qErr)))
                    If (MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)) Then
                        Continue Do
                    Else
                        Exit Sub
                    End If
                Loop
            End If
        End With

        '   Fol
        Dim nMdbS As Integer = GetMdbFileNames(qMdbA, qMdxA)

        For nRow = 1 To nMdbS

            ' Both names of each pair are taken from the same data folder. Each file named in
            ' qMdbA is moved to the name at the same index in qMdxA.
            qMdbFil = GetDataFolder() & qMdbA(nRow)
            qMdxFil = GetDataFolder() & qMdxA(nRow)

            ' Declining a retry on a move only ends that file's loop, and the next pair is still
            ' attempted.
            Do While (Not (b_FilMve(qMdbFil, qMdxFil, nErr, qErr)))
                If (MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)) Then
                    Continue Do
                Else
                    Exit Do
                End If
            Loop

        Next

    End Sub

    '
    '                    Sky Fst
    '
    Private Sub aZza_SkyFst()

        ' Downloads from the server in the order shared file, settings reload, current group,
        ' template. First it offers to upload files left from a session that did not finish.
        Dim nErr As Integer = 0
        Dim nCnt As Integer = 0
        Dim nRow As Integer = 0
        Dim qErr As String = ""
        Dim qFil As String = ""

        Dim qMdbA(o1Max.GroupLimit + 1) As String
        Dim qMdxA(o1Max.GroupLimit + 1) As String

        '       DB Fol
        nCnt = GetMdbFileNames(qMdbA, qMdxA)

        ' GetMdbFileNames returns how many leftover files it found, and a count of 0 skips the
        ' prompt.
        If (nCnt > 0) Then
            q0Msg = "ローカル環境に、" _
                    & "（なにがしかのアクシデント等で）" _
                    & "前回正常処理前のファイルが存在します。" _
                    & vbCrLf & vbCrLf _
                    & "そのファイルを、スカイサーバーにアップロードしますか？" _
                    & vbCrLf & vbCrLf _
                    & "（通常は［はい］を選択しますが、マルチインストールの場合は慎重にご判断ください）"
            q0Ttl = "■ ファイルアップロード ■"

            ' Only a dialog result of 1 uploads the leftovers. Declining a retry on one file moves
            ' on to the next.
            If (MessageForm.n_MsgBox(2, q0Msg, q0Ttl, 0, True) = 1) Then
                For nRow = 1 To nCnt
                    Do While (Not (bSky_UseUpl(qMdbA(nRow), nErr, qErr)))
                        If (MessageForm.b_ErrRetry(nErr, "ファイルエラー", qErr)) Then
                            Continue Do
                        Else
                            Exit Do
                        End If
                    Loop
                Next
            End If
        End If

        '   Skv
        With LocalData
            If (.CheckSkyMdb) Then
                qFil = GetFileName("bas", 0, 0)
                ' A failed download the user will not retry sets FlowState to "end" and leaves at
                ' once, so the later steps never run.
                Do While (Not (bSky_UseDwl(qFil, 0, nErr, qErr)))
                    If (MessageForm.b_ErrRetry(nErr, "クラウドエラー", qErr)) Then
                        Continue Do
                    Else
                        FlowState = "end"
                        Exit Sub
                    End If
                Loop
            End If
        End With

        '   Ini/ Hed/ Prs
        b0Dmy = LoadFile("ini")
        ' The settings files are reloaded after the shared download so the values in memory
        ' reflect the files present after it.
        b0Dmy = LoadFile("hed")
        b0Dmy = LoadFile("prs")

        '   Dat
        qFil = GetFileName("bas", o0App.nGrpNow, 0)
        ' The current group's file is downloaded with nGrpNow as the group number. That number was
        ' already range-checked in aZza_Set.
        Do While (Not (bSky_UseDwl(qFil, o0App.nGrpNow, nErr, qErr)))
            If (MessageForm.b_ErrRetry(nErr, "クラウドエラー", qErr)) Then
                Continue Do
            Else
                FlowState = "end"
                Exit Sub
            End If
        Loop

        '   Tpl
        With LocalData
            If (.CheckSkyTemplate) Then
                qFil = GetFileName("bas", -1, 0)
                Do While (Not (bSky_UseDwl(qFil, -1, nErr, qErr)))
                    If (MessageForm.b_ErrRetry(nErr, "クラウドエラー", qErr)) Then
                        Continue Do
                    Else
                        FlowState = "end"
                        ' For the template, declining only ends the loop. Since this is the last
                        ' step, the result is the same as leaving the method.
                        Exit Do
                    End If
                Loop
            End If
        End With

    End Sub

End Module
