Imports FarPoint.Win.Spread

''' <summary>
''' グリッド（FpSpread）の読み書き。列・行は 1 から数える（シートは 0 から）。
''' </summary>
Module SpreadReader

    ''' <summary>グリッドの色（ApplySpreadColors が設定し、aXss_ClrXss に渡す）</summary>
    Public o0XssClrA As Color()

    ''' <summary>日付なし（空のセルを CDate したときの 短い日付の文字）</summary>
    Public ReadOnly z0DteNon As String = Date.MinValue.ToShortDateString

    '---------------------------------------------------------------------------
    '   セルの読込
    '---------------------------------------------------------------------------
    ''' <summary>セルの文字（空なら ""）</summary>
    Public Function qXss_GetTxt(oXss As FpSpread, nCol As Integer, nRow As Integer) As String
        ' Converts the 1-based column and row to the sheet's 0-based indices, so column 3 row 1
        ' reads cell (0, 2). It returns the cell's Text, not its raw value.
        Return oXss.ActiveSheet.Cells(nRow - 1, nCol - 1).Text
    End Function

    ''' <summary>セルの数値（空・数値でなければ 0）</summary>
    Public Function dXss_GetNum(oXss As FpSpread, nCol As Integer, nRow As Integer) As Double
        Dim oVal As Object = oXss.ActiveSheet.GetValue(nRow - 1, nCol - 1)
        ' Boolean is excluded explicitly because IsNumeric(True) is True and CDbl(True) is -1 in
        ' VB, so a check cell reads 0 here. Numeric strings such as "12" pass and convert.
        If oVal Is Nothing OrElse TypeOf oVal Is Boolean OrElse Not IsNumeric(oVal) Then Return 0
        Return CDbl(oVal)
    End Function

    ''' <summary>セルの整数値（空・数値でなければ 0）</summary>
    Public Function nXss_GetNum(oXss As FpSpread, nCol As Integer, nRow As Integer) As Integer
        ' CInt rounds half to even, so 2.5 gives 2 and 3.5 gives 4. A value outside the Integer
        ' range throws OverflowException.
        Return CInt(dXss_GetNum(oXss, nCol, nRow))
    End Function

    ''' <summary>セルの日付（yyyy/MM/dd、日付でなければ ""）</summary>
    Public Function qXss_GetDte(oXss As FpSpread, nCol As Integer, nRow As Integer) As String
        Dim oVal As Object = oXss.ActiveSheet.GetValue(nRow - 1, nCol - 1)
        ' IsDate also accepts strings that parse as dates. The "/" in the format is replaced by
        ' the current culture's date separator.
        If oVal Is Nothing OrElse Not IsDate(oVal) Then Return ""
        Return CDate(oVal).ToString("yyyy/MM/dd")
    End Function

    ''' <summary>セルのチェック（True、"True"、0 以外の数値なら True）</summary>
    Public Function bXss_GetChk(oXss As FpSpread, nCol As Integer, nRow As Integer) As Boolean
        Try
            ' CBool gives False for an empty cell, and True for True, "True" or any nonzero
            ' number. Text that cannot convert throws, and the Catch turns that into False.
            Return CBool(oXss.ActiveSheet.GetValue(nRow - 1, nCol - 1))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>レコードのID（nCol=0 なら ID列、nRow=0 なら 作業中の行）</summary>
    Public Function qXss_Idz(oXss As FpSpread, nCol As Integer, nRow As Integer) As String
        ' Zero works as a "use default" marker for both arguments. A row of 0 becomes the active
        ' row, converted to 1-based so that qXss_GetTxt subtracts it back.
        If nCol = 0 Then nCol = AppConfig.z1ColAasIdz
        If nRow = 0 Then nRow = oXss.ActiveSheet.ActiveRowIndex + 1
        Return Trim(qXss_GetTxt(oXss, nCol, nRow))
    End Function

    ''' <summary>見出しの名前（nKnd 1=列見出し nNbr列、2=行見出し nNbr行）</summary>
    Public Function qXss_GetHedNme(oXss As FpSpread, nKnd As Integer, nNbr As Integer) As String
        With oXss.ActiveSheet
            ' Any nKnd other than 2 reads the column header. Row headers read column 0 of the row
            ' header area.
            If nKnd = 2 Then Return Trim(.RowHeader.Cells(nNbr - 1, 0).Text)
            Dim qNme As String = .ColumnHeader.Cells(0, nNbr - 1).Text
            ' An empty header cell falls back to the column's Label.
            If qNme = "" Then qNme = .Columns(nNbr - 1).Label
            Return Trim(qNme)
        End With
    End Function

    ''' <summary>範囲の文字をクリップボード形式（列はタブ、行は CRLF）で。bHed=True なら 列見出しの行を先頭に</summary>
    Public Function qXss_GetClp(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, bHed As Boolean) As String
        Dim oRowL As New List(Of String)
        Dim oCelL As New List(Of String)
        Dim nCol As Integer, nRow As Integer
        If bHed Then
            For nCol = nCol1 To nCol2
                oCelL.Add(qXss_GetHedNme(oXss, 1, nCol))
            Next
            ' The header line uses the same tab layout as the data rows, so aXss_SetClp with bHed
            ' True skips exactly this line.
            oRowL.Add(String.Join(vbTab, oCelL))
        End If
        For nRow = nRow1 To nRow2
            ' One list is reused for every row, so it is cleared before each row is collected.
            oCelL.Clear()
            For nCol = nCol1 To nCol2
                oCelL.Add(qXss_GetTxt(oXss, nCol, nRow))
            Next
            oRowL.Add(String.Join(vbTab, oCelL))
        Next
        ' Lines are joined without a trailing CRLF. Two columns and two rows with bHed give
        ' "H1␉H2␍␊a␉b␍␊c␉d". When nRow1 > nRow2 and bHed is False, the result is "".
        Return String.Join(vbCrLf, oRowL)
    End Function

    '---------------------------------------------------------------------------
    '   セルの書込
    '---------------------------------------------------------------------------
    ''' <summary>セルに文字（数値のセルなら 数値で）</summary>
    Public Sub aXss_SetTxt(oXss As FpSpread, nCol As Integer, nRow As Integer, qTxt As String)
        ' Assigning Text lets the cell's own type interpret the string, such as a number cell
        ' parsing digits.
        oXss.ActiveSheet.Cells(nRow - 1, nCol - 1).Text = qTxt
    End Sub

    ''' <summary>
    ''' クリップボード形式の文字を範囲に貼る。bHed=True なら 先頭の行（見出し）を飛ばす。
    ''' bCls=True なら 文字の届かないセルは 空にする（末尾の空のセルを落とした文字でも 範囲が揃う）。
    ''' </summary>
    Public Sub aXss_SetClp(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, qClp As String, bHed As Boolean, bCls As Boolean)
        ' Nothing is treated as "". CRLF is normalised to LF before splitting, so text with plain
        ' LF line ends is read the same way. A trailing line break yields one extra empty line.
        Dim qRowA() As String = If(qClp, "").Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        Dim nSkp As Integer = If(bHed, 1, 0)
        Dim nRow As Integer, nCol As Integer
        For nRow = nRow1 To nRow2
            Dim nIdx As Integer = nRow - nRow1 + nSkp
            ' Rows past the end of the text get no pieces, so they are blanked only when bCls is
            ' True.
            Dim qCelA() As String = If(nIdx < qRowA.Length, qRowA(nIdx).Split(CChar(vbTab)), New String() {})
            For nCol = nCol1 To nCol2
                ' Pieces beyond nCol2 are ignored. Cells past the end of a line are left as they
                ' were unless bCls is True.
                If nCol - nCol1 < qCelA.Length Then
                    aXss_SetTxt(oXss, nCol, nRow, qCelA(nCol - nCol1))
                ElseIf bCls Then
                    aXss_SetTxt(oXss, nCol, nRow, "")
                End If
            Next
        Next
    End Sub

    ''' <summary>aXss_SetClp と同じ（一度に貼る）</summary>
    Public Sub aXss_SetClpFst(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, qClp As String, bHed As Boolean, bCls As Boolean)
        ' Layout is suspended while cells are written one by one and resumed after the last one.
        oXss.SuspendLayout()
        aXss_SetClp(oXss, nCol1, nRow1, nCol2, nRow2, qClp, bHed, bCls)
        oXss.ResumeLayout()
    End Sub

    ''' <summary>範囲の値を消す（書式はそのまま）</summary>
    Public Sub aXss_Cls(oXss As FpSpread, nCol1 As Integer, nRow1 As Integer, nCol2 As Integer, nRow2 As Integer, bValOnly As Boolean)
        Dim nRow As Integer, nCol As Integer
        For nRow = nRow1 To nRow2
            For nCol = nCol1 To nCol2
                ' Each cell's value is set to Nothing; cell types and styles stay as they are.
                oXss.ActiveSheet.SetValue(nRow - 1, nCol - 1, Nothing)
            Next
        Next
    End Sub

    ''' <summary>列見出しの文字</summary>
    Public Sub aXss_SetHedCol(oXss As FpSpread, nCol As Integer, qTxt As String)
        ' Column headers are written to header row 0, the same row qXss_GetHedNme reads.
        oXss.ActiveSheet.ColumnHeader.Cells(0, nCol - 1).Text = qTxt
    End Sub

    ''' <summary>セルに画像ファイルを表示（ファイルは掴まない）。読めなければ空に</summary>
    Public Sub aXss_SetImgFil(oXss As FpSpread, nCol As Integer, nRow As Integer, qPthFil As String, nKnd As Integer)
        Dim oImg As Image = Nothing
        Try
            ' Both slash kinds become the platform separator, so "a/b" and "a\b" name the same
            ' file.
            Dim qPth As String = qPthFil.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
            ' The bytes are read into memory and copied into a new Bitmap. A GDI+ image made from
            ' a stream needs that stream kept open, so the copy lets the stream close and leaves
            ' no file handle open.
            Using oStm As New IO.MemoryStream(IO.File.ReadAllBytes(qPth))
                oImg = New Bitmap(Image.FromStream(oStm))
            End Using
        Catch ex As Exception
        End Try
        oXss.ActiveSheet.SetValue(nRow - 1, nCol - 1, oImg)
    End Sub

    ''' <summary>セルをボタンにする（ボタンの文字）</summary>
    Public Sub aXss_SetBtn(oXss As FpSpread, nCol As Integer, nRow As Integer, qTxt As String)
        ' Replaces the cell's type, so any earlier number or text type on that cell is lost.
        oXss.ActiveSheet.Cells(nRow - 1, nCol - 1).CellType = New CellType.ButtonCellType With {.Text = qTxt}
    End Sub

    '---------------------------------------------------------------------------
    '   書式
    '---------------------------------------------------------------------------
    ''' <summary>基本の設定（作業中のセルを先頭に、bColRsz=列幅の変更可）</summary>
    Public Sub aXss_Ini(oXss As FpSpread, nKnd As Integer, bColRsz As Boolean, b4 As Boolean, b5 As Boolean, b6 As Boolean, b7 As Boolean, b8 As Boolean, b9 As Boolean, b10 As Boolean, b11 As Boolean)
        With oXss.ActiveSheet
            .Columns.Default.Resizable = bColRsz
            ' The active cell is moved to the top-left cell (0, 0).
            .SetActiveCell(0, 0)
        End With
    End Sub

    ''' <summary>
    ''' グリッドの色: oClrA(1)=セル背景 (2)=罫線 (3)/(4)=列見出しの文字/背景 (5)/(6)=行見出しの文字/背景
    ''' (10)=グリッド外 (11)=選択。見出しは nHedRowS 行、nHedColS 列（その行数・列数は ここでは変えない）
    ''' </summary>
    Public Sub aXss_ClrXss(oXss As FpSpread, oClrA As Color(), nHedColS As Integer, nHedRowS As Integer)
        With oXss.ActiveSheet
            ' Reads indexes 1 to 6, 10 and 11, so oClrA needs at least 12 elements.
            .DefaultStyle.BackColor = oClrA(1)
            .GridLineColor = oClrA(2)
            .ColumnHeader.DefaultStyle.ForeColor = oClrA(3)
            .ColumnHeader.DefaultStyle.BackColor = oClrA(4)
            .RowHeader.DefaultStyle.ForeColor = oClrA(5)
            .RowHeader.DefaultStyle.BackColor = oClrA(6)
            .SelectionBackColor = oClrA(11)
            .GrayAreaBackColor = oClrA(10)
        End With
    End Sub

    ''' <summary>行の背景色を交互に</summary>
    Public Sub aXss_RowAlternation(oXss As FpSpread, oClr1 As Color, oClr2 As Color)
        ' Rows alternate between the two colours in order, starting with oClr1.
        oXss.ActiveSheet.AlternatingRowBackColors = New Color() {oClr1, oClr2}
    End Sub

    ''' <summary>列幅（タブ区切り、1列目から順）の設定・取得</summary>
    Public Sub aXss_ColWidFil(oXss As FpSpread, nKnd As Integer, nColS As Integer, ByRef qWid As String)
        '列幅: nKnd 1=qWid（タブ区切り）を列 1..nColS に設定、2=列 1..nColS の幅を qWid に取得
        Dim qWidA() As String = If(qWid, "").Split(CChar(vbTab))
        Dim nCol As Integer
        ' Any nKnd other than 2 applies widths.
        If nKnd = 2 Then
            qWid = ""
            For nCol = 1 To nColS
                ' Every width is followed by a tab, and CInt rounds it. Widths 60.4 and 80 give
                ' "60␉80␉".
                qWid &= CInt(oXss.ActiveSheet.Columns(nCol - 1).Width).ToString & vbTab
            Next
            Exit Sub
        End If
        For nCol = 1 To nColS
            ' Missing or non-numeric entries leave that column unchanged. The empty piece after
            ' the trailing tab fails IsNumeric, so a string read with nKnd 2 can be fed straight
            ' back.
            If nCol - 1 < qWidA.Length AndAlso IsNumeric(qWidA(nCol - 1)) Then
                oXss.ActiveSheet.Columns(nCol - 1).Width = CSng(qWidA(nCol - 1))
            End If
        Next
    End Sub

    ''' <summary>数値の書式（nRow=-1 なら列全体）: bCma=桁区切り、nDec=小数桁</summary>
    Public Sub aXss_FmtNum(oXss As FpSpread, nCol As Integer, nRow As Integer, bCma As Boolean, b5 As Boolean, b6 As Boolean, b7 As Boolean, nDec As Integer, b9 As Boolean, dMin As Double, dMax As Double, b12 As Boolean)
        ' Only nDec and bCma shape the number type.
        Dim oTyp As New CellType.NumberCellType With {.DecimalPlaces = nDec, .ShowSeparator = bCma}
        ' A row of -1 targets the whole column; any other row is converted to a 0-based cell.
        If nRow = -1 Then
            oXss.ActiveSheet.Columns(nCol - 1).CellType = oTyp
        Else
            oXss.ActiveSheet.Cells(nRow - 1, nCol - 1).CellType = oTyp
        End If
    End Sub

    ''' <summary>文字の書式（nRow=-1 なら列全体）: bIme=日本語入力オン、nLen=最大文字数、bLok=ロック、bMul=複数行</summary>
    Public Sub aXss_FmtTxt(oXss As FpSpread, nCol As Integer, nRow As Integer, bIme As Boolean, nLen As Integer, bLok As Boolean, qFmt As String, bMul As Boolean)
        Dim oTyp As New CellType.TextCellType With {.MaxLength = nLen, .Multiline = bMul}
        ' True turns the IME on and False turns it off; it is never left to the control's default.
        Dim eIme As ImeMode = If(bIme, ImeMode.On, ImeMode.Off)
        If nRow = -1 Then
            With oXss.ActiveSheet.Columns(nCol - 1)
                .CellType = oTyp
                .ImeMode = eIme
                .Locked = bLok
            End With
        Else
            With oXss.ActiveSheet.Cells(nRow - 1, nCol - 1)
                .CellType = oTyp
                .ImeMode = eIme
                .Locked = bLok
            End With
        End If
    End Sub

    ''' <summary>セルをロック（nRow=-1 なら列全体）。bUnLok=True なら ロックを外す</summary>
    Public Sub aXss_CelLok(oXss As FpSpread, nCol As Integer, nRow As Integer, bUnLok As Boolean)
        If nRow = -1 Then
            ' Locked is the inverse of bUnLok, so False locks and True unlocks.
            oXss.ActiveSheet.Columns(nCol - 1).Locked = Not bUnLok
        Else
            oXss.ActiveSheet.Cells(nRow - 1, nCol - 1).Locked = Not bUnLok
        End If
    End Sub

    '---------------------------------------------------------------------------
    '   行・セルの移動
    '---------------------------------------------------------------------------
    ''' <summary>行の挿入（"ins"）・削除（"del"）: nRow 行目から nRowS 行</summary>
    Public Sub aXss_RowEdt(oXss As FpSpread, qKnd As String, nRow As Integer, nRowS As Integer, b5 As Boolean)
        ' Any other qKnd does nothing. nRowS rows are added or removed starting at sheet row nRow
        ' - 1.
        Select Case qKnd
            Case "ins"
                oXss.ActiveSheet.AddRows(nRow - 1, nRowS)
            Case "del"
                oXss.ActiveSheet.RemoveRows(nRow - 1, nRowS)
        End Select
    End Sub

    ''' <summary>作業中のセルを移す。bFoc=True なら グリッドにフォーカス</summary>
    Public Sub aXss_CelMve(oXss As FpSpread, nCol As Integer, nRow As Integer, bFoc As Boolean, b5 As Boolean, b6 As Boolean)
        oXss.ActiveSheet.SetActiveCell(nRow - 1, nCol - 1)
        ' Focus is requested only after the active cell is set.
        If bFoc Then oXss.Focus()
    End Sub

    ''' <summary>セルを選び、グリッドにフォーカス</summary>
    Public Sub aXss_SelFoc(oXss As FpSpread, nCol As Integer, nRow As Integer)
        ' Always passes True, so the grid takes focus.
        aXss_CelMve(oXss, nCol, nRow, True, False, False)
    End Sub

    ''' <summary>作業中のセルの 列・行</summary>
    Public Sub aXss_CelNow(oXss As FpSpread, ByRef nRetCol As Integer, ByRef nRetRow As Integer)
        ' The 0-based active indices are converted back to the 1-based numbers the other routines
        ' take.
        nRetCol = oXss.ActiveSheet.ActiveColumnIndex + 1
        nRetRow = oXss.ActiveSheet.ActiveRowIndex + 1
    End Sub

    ''' <summary>
    ''' 一覧（XssAas1）の列（シートの 0 から数える列）。LoadFile("aas") が連結する列で、
    ''' AppConfig の z1ColAas*（1 から数える）より 1 小さい。
    ''' </summary>
    Public Enum zz4_FpSpdTrn_CLM
        ''' <summary>
        ''' Each group's first member is pinned to its AppConfig column minus 1, and the following
        ''' members count up by one. These names therefore match the grid only where the AppConfig
        ''' columns in each group are consecutive.
        ''' </summary>
        qIdz = AppConfig.z1ColAasIdz - 1
        qStr01 = AppConfig.z1ColAasStr01 - 1
        ''' <summary>
        ''' qStr02 to qStr36 follow qStr01 in order, so qStr36 is 35 columns past qStr01.
        ''' </summary>
        qStr02
        qStr03
        qStr04
        qStr05
        qStr06
        qStr07
        qStr08
        qStr09
        qStr10
        qStr11
        qStr12
        qStr13
        qStr14
        qStr15
        qStr16
        qStr17
        qStr18
        qStr19
        qStr20
        qStr21
        qStr22
        qStr23
        qStr24
        qStr25
        qStr26
        qStr27
        qStr28
        qStr29
        qStr30
        qStr31
        qStr32
        qStr33
        qStr34
        qStr35
        qStr36
        ''' <summary>
        ''' The date group restarts from its own AppConfig column instead of continuing after
        ''' qStr36.
        ''' </summary>
        qDte01 = AppConfig.z1ColAasDte01 - 1
        qDte02
        qDte03
        qDte04
        qDte05
        qDte06
        qDte07
        qDte08
        qDte09
        qDte10
        qDte11
        qDte12
        ''' <summary>
        ''' The numeric group restarts at z1ColAasNum01 - 1.
        ''' </summary>
        dNum01 = AppConfig.z1ColAasNum01 - 1
        dNum02
        dNum03
        dNum04
        dNum05
        dNum06
        dNum07
        dNum08
        dNum09
        dNum10
        dNum11
        dNum12
        ''' <summary>
        ''' The check group restarts at z1ColAasChk01 - 1.
        ''' </summary>
        bChk01 = AppConfig.z1ColAasChk01 - 1
        bChk02
        bChk03
        bChk04
        bChk05
        bChk06
        bChk07
        bChk08
        bChk09
        bChk10
        bChk11
        bChk12
    End Enum

End Module
