' Stand-in for the FarPoint Spread grid control (FarPoint.Win.Spread, .CellType, .Model), a commercial
' control that no registry here serves. Only the members the program and its SpreadReader module call.
' FpSpread is a Control that shows its active SheetView in a WinForms DataGridView (read, click, type:
' edits go back into the sheet's cells; frozen columns stay on screen when it scrolls sideways); SheetView
' keeps the cells, columns, headers, active cell, frozen columns and a bound DataTable; PrintSheet draws the
' cell text on a PrintDocument, and its preview's print button prints it.
' Sheet indexes are 0-based, as with the real control.

Imports System.Drawing.Printing

Namespace Global.FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General
    End Enum

    Public Enum CellVerticalAlignment
        General
    End Enum

    Public Enum PrintOrientation
        Auto
        Portrait
        Landscape
    End Enum

    Public Enum PrintType
        All
        CellRange
    End Enum

    Public Enum ScrollBarPolicy
        AsNeeded
        Never
        Always
    End Enum

    ''' <summary>
    ''' Display reads only BackColor and ForeColor here, and for the sheet's DefaultStyle only
    ''' BackColor. The alignments and Parent are never read in this stub, unlike Spread, which
    ''' aligns cells by them and takes inherited settings from the named Parent style.
    ''' </summary>
    Public Class StyleInfo
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property NoteIndicatorColor As Color
        Public Property Parent As String
        Public Property BackColor As Color
        Public Property ForeColor As Color
    End Class

    Public Class EditorNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(nRow As Integer, nCol As Integer)
            Row = nRow
            Column = nCol
        End Sub
    End Class

    Public Class PrintMargin
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

    Public Class PrintInfo
        Public Property Margin As New PrintMargin
        Public Property Orientation As PrintOrientation
        Public Property Preview As Boolean
        Public Property PrintType As PrintType
        Public Property RowStart As Integer
        Public Property RowEnd As Integer
        Public Property ShowColor As Boolean = True
        Public Property UseSmartPrint As Boolean
    End Class

    ''' <summary>一つのセル（値は シートが持つ。見出しのセルは 自分で持つ）</summary>
    Public Class Cell
        Friend oOwn As Cells
        Friend nRow As Integer
        Friend nCol As Integer
        Friend oVal As Object

        Public Property Value As Object
            Get
                If oOwn.oSht Is Nothing Then Return oVal
                Return oOwn.oSht.GetValue(nRow, nCol)
            End Get
            Set(value As Object)
                If oOwn.oSht Is Nothing Then
                    oVal = value : Touch()
                Else
                    oOwn.oSht.SetValue(nRow, nCol, value)
                End If
            End Set
        End Property

        ''' <summary>表示文字（数値型は その書式で）。設定は 数値型なら数値に（数値でない文字は 受け付けず、値はそのまま）</summary>
        Public Property Text As String
            Get
                Return FormatText(Value, CellTypeNow())
            End Get
            Set(value As String)
                Dim oNum = TryCast(CellTypeNow(), CellType.NumberCellType)
                Dim dVal As Double
                If value Is Nothing OrElse value = "" Then
                    Me.Value = Nothing
                ElseIf oNum IsNot Nothing AndAlso Double.TryParse(value.Replace(",", ""), dVal) Then
                    Me.Value = dVal
                ElseIf oNum Is Nothing Then
                    Me.Value = value
                End If
            End Set
        End Property

        Private oFnt As Font, oFor As Color, oBak As Color, bLok As Boolean, eIme As ImeMode, oTyp As CellType.ICellType
        Public Property Font As Font
            Get
                Return oFnt
            End Get
            Set(value As Font)
                oFnt = value : Touch()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return oFor
            End Get
            Set(value As Color)
                oFor = value : Touch()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return oBak
            End Get
            Set(value As Color)
                oBak = value : Touch()
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return bLok
            End Get
            Set(value As Boolean)
                bLok = value : Touch()
            End Set
        End Property
        ''' <summary>
        ''' Stored but never applied to editing in this stub, and Column.ImeMode likewise. Spread
        ''' sets the editor's IME mode from them.
        ''' </summary>
        Public Property ImeMode As ImeMode
            Get
                Return eIme
            End Get
            Set(value As ImeMode)
                eIme = value
            End Set
        End Property
        Public Property CellType As CellType.ICellType
            Get
                Return oTyp
            End Get
            Set(value As CellType.ICellType)
                oTyp = value : Touch(True)
            End Set
        End Property

        ''' <summary>セルの型（セルに無ければ列の型）</summary>
        Friend Function CellTypeNow() As CellType.ICellType
            If oTyp IsNot Nothing OrElse oOwn.oSht Is Nothing Then Return oTyp
            Return oOwn.oSht.Columns(nCol).CellType
        End Function

        Private Sub Touch(Optional bLay As Boolean = False)
            If oOwn.oSht IsNot Nothing Then oOwn.oSht.Touch(bLay)
            If oOwn.oHed IsNot Nothing Then oOwn.oHed.Touch(True)
        End Sub

        Friend Shared Function FormatText(oVal As Object, oTyp As CellType.ICellType) As String
            ' 値のないボタンのセルは その表示文字（紐付けの項目名など）
            If oVal Is Nothing AndAlso TypeOf oTyp Is CellType.ButtonCellType Then Return CType(oTyp, CellType.ButtonCellType).Text
            If oVal Is Nothing OrElse TypeOf oVal Is DBNull OrElse TypeOf oVal Is Image Then Return ""
            Dim oNum = TryCast(oTyp, CellType.NumberCellType)
            If oNum IsNot Nothing AndAlso IsNumeric(oVal) Then
                Return CDbl(oVal).ToString(If(oNum.ShowSeparator, "#,##0", "0") &
                                           If(oNum.DecimalPlaces > 0, "." & New String("0"c, oNum.DecimalPlaces), ""))
            End If
            If TypeOf oVal Is Date Then Return CDate(oVal).ToString("yyyy/MM/dd")
            Return oVal.ToString
        End Function
    End Class

    Public Class Cells
        Friend oSht As SheetView      ' シートのセル（見出しなら Nothing）
        Friend oHed As SheetView      ' 見出しのセルの シート
        Friend ReadOnly oCelD As New Dictionary(Of Long, Cell)

        Friend Sub New(oSht As SheetView, oHed As SheetView)
            Me.oSht = oSht
            Me.oHed = oHed
        End Sub

        Private Shared Function nKey(nRow As Integer, nCol As Integer) As Long
            Return CLng(nRow) * 100000L + nCol
        End Function

        Public Function [Get](nRow As Integer, nCol As Integer) As Cell
            Dim oCel As Cell = Nothing
            If Not oCelD.TryGetValue(nKey(nRow, nCol), oCel) Then
                oCel = New Cell With {.oOwn = Me, .nRow = nRow, .nCol = nCol}
                oCelD(nKey(nRow, nCol)) = oCel
            End If
            Return oCel
        End Function

        Default Public ReadOnly Property Item(nRow As Integer, nCol As Integer) As Cell
            Get
                Return [Get](nRow, nCol)
            End Get
        End Property

        Friend Function Find(nRow As Integer, nCol As Integer) As Cell
            Dim oCel As Cell = Nothing
            oCelD.TryGetValue(nKey(nRow, nCol), oCel)
            Return oCel
        End Function

        ''' <summary>nFrom 行目から後ろのセルを捨てる</summary>
        Friend Sub DropRows(nFrom As Integer)
            For Each nK In oCelD.Where(Function(o) o.Value.nRow >= nFrom).Select(Function(o) o.Key).ToList
                oCelD.Remove(nK)
            Next
        End Sub

        ''' <summary>nRow 行目から後ろを nCnt 行ずらす（負は削除）</summary>
        Friend Sub ShiftRows(nRow As Integer, nCnt As Integer)
            Dim oNewL As New List(Of Cell)
            For Each oCel In oCelD.Values
                If nCnt < 0 AndAlso oCel.nRow >= nRow AndAlso oCel.nRow < nRow - nCnt Then Continue For
                If oCel.nRow >= nRow Then oCel.nRow += nCnt
                oNewL.Add(oCel)
            Next
            oCelD.Clear()
            For Each oCel In oNewL
                oCelD(nKey(oCel.nRow, oCel.nCol)) = oCel
            Next
        End Sub
    End Class

    Public Class Column
        Friend oSht As SheetView
        Private bFoc As Boolean = True, oTyp As CellType.ICellType, qLbl As String, bVis As Boolean = True, sWid As Single = 60
        Public Property Resizable As Boolean = True
        Public Property Locked As Boolean
        Public Property ImeMode As ImeMode

        Public Property CanFocus As Boolean
            Get
                Return bFoc
            End Get
            Set(value As Boolean)
                bFoc = value : Touch()
            End Set
        End Property
        Public Property CellType As CellType.ICellType
            Get
                Return oTyp
            End Get
            Set(value As CellType.ICellType)
                oTyp = value : Touch()
            End Set
        End Property
        Public Property Label As String
            Get
                Return qLbl
            End Get
            Set(value As String)
                qLbl = value : Touch()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return bVis
            End Get
            Set(value As Boolean)
                bVis = value : Touch()
            End Set
        End Property
        Public Property Width As Single
            Get
                Return sWid
            End Get
            Set(value As Single)
                sWid = value : Touch()
            End Set
        End Property

        Private Sub Touch()
            If oSht IsNot Nothing Then oSht.Touch(True)
        End Sub
    End Class

    Public Class Columns
        Friend oSht As SheetView
        Private ReadOnly oColD As New Dictionary(Of Integer, Column)
        Public Property [Default] As New Column

        Friend Sub New(oSht As SheetView)
            Me.oSht = oSht
        End Sub

        Public Function [Get](nCol As Integer) As Column
            Dim oCol As Column = Nothing
            If Not oColD.TryGetValue(nCol, oCol) Then
                oCol = New Column With {.oSht = oSht}
                oColD(nCol) = oCol
            End If
            Return oCol
        End Function

        Default Public ReadOnly Property Item(nCol As Integer) As Column
            Get
                Return [Get](nCol)
            End Get
        End Property
    End Class

    Public Class Row
        ''' <summary>
        ''' Setting Height triggers no relayout in this stub. Only row 0 of the column header is
        ''' read, and only at the next layout, whereas Spread resizes the row at once.
        ''' </summary>
        Public Property Height As Single = 20
    End Class

    Public Class Rows
        Private ReadOnly oRowD As New Dictionary(Of Integer, Row)
        Public Function [Get](nRow As Integer) As Row
            Dim oRow As Row = Nothing
            If Not oRowD.TryGetValue(nRow, oRow) Then
                oRow = New Row
                oRowD(nRow) = oRow
            End If
            Return oRow
        End Function
    End Class

    Public Class ColumnHeader
        Private ReadOnly oSht As SheetView
        Public ReadOnly Property Cells As Cells
        Public ReadOnly Property Rows As New Rows
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Friend Sub New(oSht As SheetView)
            Me.oSht = oSht
            Cells = New Cells(Nothing, oSht)
        End Sub
        ''' <summary>見出しの列は シートの列と同じ</summary>
        Public ReadOnly Property Columns As Columns
            Get
                Return oSht.Columns
            End Get
        End Property
    End Class

    Public Class RowHeader
        ''' <summary>
        ''' This Columns has no sheet, so a width set here causes no relayout in this stub. The
        ''' row-header width changes only when some later sheet change lays the grid out again,
        ''' while Spread applies it at once.
        ''' </summary>
        Public ReadOnly Property Columns As New Columns(Nothing)
        Public ReadOnly Property Cells As Cells
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Friend Sub New(oSht As SheetView)
            Cells = New Cells(Nothing, oSht)
        End Sub
    End Class

    Public Class SheetView
        Implements System.ComponentModel.ISupportInitialize

        Friend oSpd As FpSpread
        Private nRowCnt As Integer, nActRow As Integer, nActCol As Integer, nFrzCol As Integer
        Private oTbl As DataTable
        Private oDatRowL As List(Of DataRow)
        Private ReadOnly oBndD As New Dictionary(Of Integer, String)

        Public Property Cells As Cells
        Public Property Columns As Columns
        Public Property ColumnHeader As ColumnHeader
        Public Property RowHeader As RowHeader
        ''' <summary>
        ''' Never read in this stub; Spread applies these styles to the footer corner and the filter
        ''' bar header.
        ''' </summary>
        Public ReadOnly Property ColumnFooterSheetCornerStyle As New StyleInfo
        Public ReadOnly Property FilterBarHeaderStyle As New StyleInfo
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Public Property SheetName As String
        ''' <summary>
        ''' Stored only in this stub. Spread uses it for how formula references are written.
        ''' </summary>
        Public Property ReferenceStyle As Model.ReferenceStyle
        Private oGryClr As Color
        ''' <summary>セルの外の背景色（変えると すぐ表示に出す）</summary>
        Public Property GrayAreaBackColor As Color
            Get
                Return oGryClr
            End Get
            Set(value As Color)
                oGryClr = value : Touch(True)
            End Set
        End Property
        ''' <summary>
        ''' GridLineColor and SelectionBackColor reach the grid only in SyncLayout. Setting them
        ''' alone redraws nothing in this stub; they show after the next change that calls
        ''' Touch(True), unlike Spread, which repaints at once.
        ''' </summary>
        Public Property GridLineColor As Color
        Public Property SelectionBackColor As Color
        Private nColCnt As Integer

        Public Property ColumnCount As Integer
            Get
                Return nColCnt
            End Get
            Set(value As Integer)
                nColCnt = value : Touch(True)
            End Set
        End Property
        ''' <summary>交互の行の背景色（Empty なら 交互にしない）</summary>
        Public Property AlternatingRowBackColors As Color() = {}
        Public Property PrintInfo As New PrintInfo
        Public Property AutoGenerateColumns As Boolean = True

        Public Sub New()
            Reset()
        End Sub

        ''' <summary>
        ''' Keeps ColumnCount, the row count, frozen columns, the active cell, colours and PrintInfo
        ''' in this stub. Spread's Reset returns the whole sheet to its default settings.
        ''' </summary>
        Public Sub Reset()
            Cells = New Cells(Me, Nothing)
            Columns = New Columns(Me)
            ColumnHeader = New ColumnHeader(Me)
            RowHeader = New RowHeader(Me)
            oTbl = Nothing : oDatRowL = Nothing : oBndD.Clear()
            Touch(True)
        End Sub

        ''' <summary>行数（データ連結中は 連結した行の数）</summary>
        Public Property RowCount As Integer
            Get
                If oDatRowL IsNot Nothing Then Return oDatRowL.Count
                Return nRowCnt
            End Get
            Set(value As Integer)
                If oDatRowL IsNot Nothing Then
                    While oDatRowL.Count > value : oDatRowL.RemoveAt(oDatRowL.Count - 1) : End While
                    While oDatRowL.Count < value : oDatRowL.Add(oTbl.NewRow) : End While
                End If
                nRowCnt = Math.Max(0, value)
                Cells.DropRows(nRowCnt)
                Touch(True)
                SetActiveCell(nActRow, nActCol)
            End Set
        End Property

        Public Property ActiveRowIndex As Integer
            Get
                Return nActRow
            End Get
            Set(value As Integer)
                SetActiveCell(value, nActCol)
            End Set
        End Property

        Public Property ActiveColumnIndex As Integer
            Get
                Return nActCol
            End Get
            Set(value As Integer)
                SetActiveCell(nActRow, value)
            End Set
        End Property

        ''' <summary>セルの型（セルに無ければ 列の型）</summary>
        Friend Function CellTypeAt(nRow As Integer, nCol As Integer) As CellType.ICellType
            Dim oCel = Cells.Find(nRow, nCol)
            Return If(oCel Is Nothing, Columns(nCol).CellType, oCel.CellTypeNow())
        End Function

        Public Sub SetActiveCell(nRow As Integer, nCol As Integer)
            ' The active cell stays inside the sheet (also when rows go): a row past the last one makes the last row active.
            nActRow = If(RowCount > 0, Math.Min(nRow, RowCount - 1), nRow)
            nActCol = nCol
            If oSpd IsNot Nothing Then oSpd.ShowActiveCell()
        End Sub

        Public Property FrozenColumnCount As Integer
            Get
                Return nFrzCol
            End Get
            Set(value As Integer)
                nFrzCol = value : Touch(True)
            End Set
        End Property

        ''' <summary>DataSet（最初の表）または DataTable。設定すると 前の値は消える</summary>
        Public Property DataSource As Object
            Get
                ' Returns the DataTable, so a DataSet that was set comes back as its first table.
                ' Spread returns the object that was set.
                Return oTbl
            End Get
            Set(value As Object)
                If TypeOf value Is DataSet Then value = DirectCast(value, DataSet).Tables(0)
                ' Anything but a DataSet or DataTable leaves the sheet unbound in this stub, a
                ' DataView or a list included. Spread binds those sources as well.
                oTbl = TryCast(value, DataTable)
                oBndD.Clear()
                For Each oCel In Cells.oCelD.Values
                    oCel.oVal = Nothing
                Next
                oDatRowL = Nothing
                If oTbl IsNot Nothing Then
                    oDatRowL = oTbl.Rows.Cast(Of DataRow).ToList
                    If AutoGenerateColumns Then
                        For nCol = 0 To oTbl.Columns.Count - 1
                            BindDataColumn(nCol, oTbl.Columns(nCol).ColumnName)
                        Next
                    End If
                End If
                Touch(True)
            End Set
        End Property

        ''' <summary>列 nCol に 表の項目 qFld の値を出す</summary>
        Public Sub BindDataColumn(nCol As Integer, qFld As String)
            oBndD(nCol) = qFld
            If nCol >= ColumnCount Then ColumnCount = nCol + 1
            Touch(True)
        End Sub

        Public Function GetValue(nRow As Integer, nCol As Integer) As Object
            Dim qFld As String = Nothing
            If oDatRowL IsNot Nothing AndAlso oBndD.TryGetValue(nCol, qFld) Then
                If nRow < 0 OrElse nRow >= oDatRowL.Count Then Return Nothing
                Dim oVal = oDatRowL(nRow)(qFld)
                Return If(TypeOf oVal Is DBNull, Nothing, oVal)
            End If
            Dim oCel = Cells.Find(nRow, nCol)
            Return If(oCel Is Nothing, Nothing, oCel.oVal)
        End Function

        Public Sub SetValue(nRow As Integer, nCol As Integer, oVal As Object)
            Dim qFld As String = Nothing
            ' A check-box cell keeps True or False ("", "0", "False" are False; "True", "1" True).
            Dim bVal As Boolean
            If oVal IsNot Nothing AndAlso TypeOf CellTypeAt(nRow, nCol) Is CellType.CheckBoxCellType Then
                oVal = If(Boolean.TryParse(oVal.ToString, bVal), bVal, Val(oVal.ToString) <> 0)
            End If
            If oDatRowL IsNot Nothing AndAlso oBndD.TryGetValue(nCol, qFld) Then
                ' An empty text in a column that is not text is an empty value, as the grid stores it.
                Dim bNul As Boolean = oVal Is Nothing OrElse (TypeOf oVal Is String AndAlso CStr(oVal) = "" AndAlso oDatRowL(nRow).Table.Columns(qFld).DataType IsNot GetType(String))
                oDatRowL(nRow)(qFld) = If(bNul, DBNull.Value, oVal)
            Else
                Cells.Get(nRow, nCol).oVal = oVal
            End If
            Touch(False)
        End Sub

        ''' <summary>nRow の前に nCnt 行 挿入（後ろの行の 値と書式が ずれる）</summary>
        Public Sub AddRows(nRow As Integer, nCnt As Integer)
            MoveRows(nRow, nCnt)
        End Sub

        ''' <summary>nRow から nCnt 行 削除</summary>
        Public Sub RemoveRows(nRow As Integer, nCnt As Integer)
            MoveRows(nRow, -nCnt)
        End Sub

        Private Sub MoveRows(nRow As Integer, nCnt As Integer)
            If oDatRowL IsNot Nothing Then
                If nCnt < 0 Then
                    oDatRowL.RemoveRange(nRow, Math.Min(-nCnt, oDatRowL.Count - nRow))
                Else
                    For i = 1 To nCnt : oDatRowL.Insert(nRow, oTbl.NewRow) : Next
                End If
            End If
            Cells.ShiftRows(nRow, nCnt)
            nRowCnt = Math.Max(0, nRowCnt + nCnt)
            Touch(True)
            SetActiveCell(nActRow, nActCol)
        End Sub

        ''' <summary>見出しの文字（見出しのセルが空なら 列の Label、無ければ 列番号）</summary>
        Friend Function HeaderText(nCol As Integer) As String
            Dim oCel = ColumnHeader.Cells.Find(0, nCol)
            If oCel IsNot Nothing AndAlso oCel.Text <> "" Then Return oCel.Text
            If Columns(nCol).Label <> "" Then Return Columns(nCol).Label
            ' Without header cell text or a Label, the stub shows the column number: 1, 2, 3 and
            ' so on. Spread's default column headers show letters instead: A, B, C and so on.
            Return (nCol + 1).ToString
        End Function

        Friend Sub Touch(bLay As Boolean)
            If oSpd IsNot Nothing Then oSpd.SheetChanged(Me, bLay)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SheetViewCollection
        Private ReadOnly oSpd As FpSpread
        Private ReadOnly oShtL As New List(Of SheetView)
        Friend Sub New(oSpd As FpSpread)
            Me.oSpd = oSpd
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return oShtL.Count
            End Get
        End Property
        Default Public Property Item(n As Integer) As SheetView
            Get
                Return oShtL(n)
            End Get
            Set(value As SheetView)
                oShtL(n) = value
                value.oSpd = oSpd
                oSpd.SheetChanged(value, True)
            End Set
        End Property
        Public Sub Add(oSht As SheetView)
            oShtL.Add(oSht)
            oSht.oSpd = oSpd
            oSpd.SheetChanged(oSht, True)
        End Sub
        Public Sub AddRange(oShtA As SheetView())
            For Each oSht In oShtA
                Add(oSht)
            Next
        End Sub
    End Class

    ''' <summary>グリッド（作業中のシートを DataGridView に表示する）</summary>
    Public Class FpSpread
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event ButtonClicked As EventHandler(Of EditorNotifyEventArgs)
        Public ReadOnly Property Sheets As SheetViewCollection
        ''' <summary>
        ''' BorderStyle and the scroll-bar policies are read only in SyncLayout. A change made after
        ''' the handle exists shows only at the next layout, unlike Spread, which applies it at
        ''' once.
        ''' </summary>
        Public Property BorderStyle As BorderStyle
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy

        Private WithEvents oDgv As New DataGridView
        Private nSync As Integer             ' 0 以外: 表示を直している途中（利用者の操作ではない）
        Private bLayPnd As Boolean           ' 表示の作り直しを 予約済み
        Private sScaX As Single = 1, sScaY As Single = 1   ' フォームの拡大率（列幅・行高も合わせる）

        Public Sub New()
            Sheets = New SheetViewCollection(Me)
            With oDgv
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersWidth = 40
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .MultiSelect = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            End With
            Controls.Add(oDgv)
        End Sub

        Public Property ActiveSheet As SheetView
            Get
                If Sheets.Count = 0 Then Sheets.Add(New SheetView)
                ' Always the first sheet in this stub, and SheetChanged redraws only that sheet.
                ' Spread returns the sheet at ActiveSheetIndex.
                Return Sheets(0)
            End Get
            Set(value As SheetView)
                ' Setting replaces sheet 0 instead of switching sheets; in Spread the given sheet
                ' becomes the active one.
                If Sheets.Count = 0 Then Sheets.Add(value) Else Sheets(0) = value
            End Set
        End Property

        '---- シートの変更を 表示に反映 ----
        Friend Sub SheetChanged(oSht As SheetView, bLay As Boolean)
            If Sheets.Count = 0 OrElse oSht IsNot Sheets(0) Then Exit Sub
            If Not bLay Then
                oDgv.Invalidate()
            ElseIf Not bLayPnd AndAlso IsHandleCreated Then
                bLayPnd = True
                BeginInvoke(New MethodInvoker(AddressOf SyncLayout))
            End If
        End Sub

        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            sScaX *= factor.Width
            sScaY *= factor.Height
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            SyncLayout()
        End Sub

        ''' <summary>列・行・見出し・色を シートに合わせて 作り直す</summary>
        Private Sub SyncLayout()
            bLayPnd = False
            If IsDisposed Then Exit Sub
            Dim oSht = ActiveSheet
            nSync += 1
            Try
                With oDgv
                    ' AsNeeded and Always both become bars that a DataGridView shows only when the
                    ' content overflows. So Always does not keep the bars on screen as Spread
                    ' does.
                    .ScrollBars = If(HorizontalScrollBarPolicy = ScrollBarPolicy.Never, ScrollBars.None, ScrollBars.Horizontal) Or
                                  If(VerticalScrollBarPolicy = ScrollBarPolicy.Never, ScrollBars.None, ScrollBars.Vertical)
                    .BorderStyle = BorderStyle
                    If oSht.GrayAreaBackColor <> Color.Empty Then .BackgroundColor = oSht.GrayAreaBackColor
                    If oSht.GridLineColor <> Color.Empty Then .GridColor = oSht.GridLineColor
                    .DefaultCellStyle.SelectionBackColor = If(oSht.SelectionBackColor = Color.Empty, SystemColors.Highlight, oSht.SelectionBackColor)
                    .EnableHeadersVisualStyles = False
                    With oSht.ColumnHeader.DefaultStyle
                        If .BackColor <> Color.Empty Then oDgv.ColumnHeadersDefaultCellStyle.BackColor = .BackColor
                        If .ForeColor <> Color.Empty Then oDgv.ColumnHeadersDefaultCellStyle.ForeColor = .ForeColor
                    End With
                    With oSht.RowHeader.DefaultStyle
                        If .BackColor <> Color.Empty Then oDgv.RowHeadersDefaultCellStyle.BackColor = .BackColor
                        If .ForeColor <> Color.Empty Then oDgv.RowHeadersDefaultCellStyle.ForeColor = .ForeColor
                    End With
                    .RowHeadersWidth = Math.Max(4, CInt(oSht.RowHeader.Columns(0).Width * sScaX))
                    .ColumnHeadersHeight = Math.Max(4, CInt(oSht.ColumnHeader.Rows.Get(0).Height * sScaY))
                    .RowTemplate.Height = CInt(20 * sScaY)
                    .RowCount = 0
                    .Columns.Clear()
                    For nCol = 0 To oSht.ColumnCount - 1
                        Dim oCol = oSht.Columns(nCol)
                        Dim oDgc As DataGridViewColumn
                        If TypeOf oCol.CellType Is CellType.ButtonCellType Then
                            oDgc = New DataGridViewButtonColumn
                        ElseIf TypeOf oCol.CellType Is CellType.CheckBoxCellType Then
                            oDgc = New DataGridViewCheckBoxColumn
                        Else
                            oDgc = New DataGridViewTextBoxColumn
                        End If
                        oDgc.SortMode = DataGridViewColumnSortMode.NotSortable
                        oDgc.HeaderText = oSht.HeaderText(nCol)
                        Dim oHed = oSht.ColumnHeader.Cells.Find(0, nCol)
                        If oHed IsNot Nothing Then
                            If oHed.Font IsNot Nothing Then oDgc.HeaderCell.Style.Font = oHed.Font
                            If oHed.ForeColor <> Color.Empty Then oDgc.HeaderCell.Style.ForeColor = oHed.ForeColor
                        End If
                        oDgc.MinimumWidth = 2
                        ' 隠した列は 幅 2（Mono は 隠した列の幅も 画面に収まる列の数に入れ、クリックで横に送ってしまう）
                        oDgc.Width = If(oCol.Visible, Math.Max(2, CInt(oCol.Width * sScaX)), 2)
                        oDgc.Visible = oCol.Visible
                        oDgc.Resizable = If(oCol.Resizable, DataGridViewTriState.True, DataGridViewTriState.False)
                        .Columns.Add(oDgc)
                    Next
                    If oSht.FrozenColumnCount > 0 AndAlso oSht.FrozenColumnCount <= .Columns.Count Then
                        .Columns(oSht.FrozenColumnCount - 1).Frozen = True
                    End If
                    ShowFrozenColumns()
                    If .ColumnCount > 0 Then .RowCount = oSht.RowCount
                    ' 一つのセルだけボタンのものは ボタンのセルに替える
                    For Each oCel In oSht.Cells.oCelD.Values.ToList
                        If TypeOf oCel.CellType Is CellType.ButtonCellType AndAlso oCel.nRow < .RowCount AndAlso oCel.nCol < .ColumnCount Then
                            .Rows(oCel.nRow).Cells(oCel.nCol) = New DataGridViewButtonCell
                        End If
                    Next
                End With
                ShowActiveCell()
            Finally
                nSync -= 1
            End Try
            oDgv.Invalidate()
        End Sub

        ''' <summary>シートの作業中のセルを 表示の現在のセルにする</summary>
        Friend Sub ShowActiveCell()
            If Not IsHandleCreated OrElse bLayPnd Then Exit Sub
            Dim oSht = ActiveSheet
            If oSht.ActiveRowIndex < 0 OrElse oSht.ActiveRowIndex >= oDgv.RowCount Then Exit Sub
            If oSht.ActiveColumnIndex < 0 OrElse oSht.ActiveColumnIndex >= oDgv.ColumnCount Then Exit Sub
            If Not oDgv.Columns(oSht.ActiveColumnIndex).Visible Then Exit Sub
            nSync += 1
            Try
                oDgv.CurrentCell = oDgv(oSht.ActiveColumnIndex, oSht.ActiveRowIndex)
            Catch ex As Exception
            Finally
                nSync -= 1
            End Try
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            oDgv.Focus()
        End Sub

        ''' <summary>
        ''' 固定の列を 画面に残す。Mono の DataGridView は Frozen を見ず、表示順 first_col_index の列から描くので、
        ''' 横のスクロールバーの位置の割合だけ 固定でない列を送り（最後まで送ると 最後の列が 固定の列の右に収まる）、
        ''' 送った列を 表示順の先頭に、固定の列を その後に並べて、そこから描かせる（列の番号は そのまま）
        ''' </summary>
        Private Sub ShowFrozenColumns() Handles oDgv.Scroll
            Dim oFst = GetType(DataGridView).GetField("first_col_index", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim oBar = oDgv.Controls.OfType(Of HScrollBar)().FirstOrDefault
            Dim nFrz = ActiveSheet.FrozenColumnCount
            If oFst Is Nothing OrElse oBar Is Nothing OrElse nFrz <= 0 OrElse nFrz > oDgv.ColumnCount Then Exit Sub
            Dim oVis = Function(n As Integer) If(oDgv.Columns(n).Visible, oDgv.Columns(n).Width, 0)
            Dim nWid = oDgv.ClientSize.Width - oDgv.RowHeadersWidth - Enumerable.Range(0, nFrz).Sum(oVis) -
                       oDgv.Controls.OfType(Of VScrollBar)().Where(Function(v) v.Visible).Sum(Function(v) v.Width)
            Dim nMax = oDgv.ColumnCount
            While nMax > nFrz AndAlso nWid >= oVis(nMax - 1)
                nWid -= oVis(nMax - 1) : nMax -= 1
            End While
            Dim nEnd = oBar.Maximum - oBar.LargeChange + 1
            Dim nFst = If(nEnd <= 0, 0, CInt(Math.Round((nMax - nFrz) * Math.Min(1, oBar.Value / nEnd))))
            oFst.SetValue(oDgv, nFst)
            ' 並べたい順に 表示順を最後にする（Mono は 表示順を設定のたびに 0 から振り直す）
            For Each nCol In Enumerable.Range(0, oDgv.ColumnCount).OrderBy(Function(c) If(c < nFrz, nFst + c, If(c - nFrz < nFst, c - nFrz, c))).ToList
                oDgv.Columns(nCol).DisplayIndex = oDgv.ColumnCount
            Next
        End Sub

        '---- 表示 ← シート ----
        Private Sub oDgv_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles oDgv.CellValueNeeded
            Dim oSht = ActiveSheet
            Dim oCel = oSht.Cells.Find(e.RowIndex, e.ColumnIndex)
            Dim oTyp = oSht.CellTypeAt(e.RowIndex, e.ColumnIndex)
            If TypeOf oTyp Is CellType.ButtonCellType Then
                e.Value = DirectCast(oTyp, CellType.ButtonCellType).Text
            ElseIf TypeOf oTyp Is CellType.CheckBoxCellType Then
                e.Value = Equals(oSht.GetValue(e.RowIndex, e.ColumnIndex), True)
            ElseIf oCel Is Nothing Then
                e.Value = Cell.FormatText(oSht.GetValue(e.RowIndex, e.ColumnIndex), oTyp)
            Else
                e.Value = oCel.Text
            End If
        End Sub

        Private Sub oDgv_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles oDgv.CellFormatting
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim oSht = ActiveSheet
            Dim oAltA = oSht.AlternatingRowBackColors
            If oAltA IsNot Nothing AndAlso oAltA.Length > 0 Then e.CellStyle.BackColor = oAltA(e.RowIndex Mod oAltA.Length)
            If oSht.DefaultStyle.BackColor <> Color.Empty AndAlso (oAltA Is Nothing OrElse oAltA.Length = 0) Then e.CellStyle.BackColor = oSht.DefaultStyle.BackColor
            Dim oCel = oSht.Cells.Find(e.RowIndex, e.ColumnIndex)
            If oCel Is Nothing Then Exit Sub
            If oCel.BackColor <> Color.Empty Then e.CellStyle.BackColor = oCel.BackColor
            If oCel.ForeColor <> Color.Empty Then e.CellStyle.ForeColor = oCel.ForeColor
            If oCel.Font IsNot Nothing Then e.CellStyle.Font = oCel.Font
        End Sub

        Private Sub oDgv_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles oDgv.CellPainting
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim oImg = TryCast(ActiveSheet.GetValue(e.RowIndex, e.ColumnIndex), Image)
            If oImg Is Nothing Then Exit Sub
            e.PaintBackground(e.CellBounds, False)
            Dim dRat = Math.Min(e.CellBounds.Width / oImg.Width, e.CellBounds.Height / oImg.Height)
            e.Graphics.DrawImage(oImg, e.CellBounds.X, e.CellBounds.Y, CSng(oImg.Width * dRat), CSng(oImg.Height * dRat))
            e.Handled = True
        End Sub

        ''' <summary>行見出し: 行見出しのセルの文字、無ければ 行番号</summary>
        Private Sub oDgv_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles oDgv.RowPostPaint
            Dim oCel = ActiveSheet.RowHeader.Cells.Find(e.RowIndex, 0)
            Dim qTxt = If(oCel Is Nothing OrElse oCel.Text = "", (e.RowIndex + 1).ToString, oCel.Text)
            Dim oRct As New Rectangle(e.RowBounds.Left, e.RowBounds.Top, oDgv.RowHeadersWidth, e.RowBounds.Height)
            Dim oFor = oDgv.RowHeadersDefaultCellStyle.ForeColor
            TextRenderer.DrawText(e.Graphics, qTxt, If(oDgv.RowHeadersDefaultCellStyle.Font, oDgv.Font), oRct, If(oFor = Color.Empty, Color.Black, oFor),
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub

        '---- 表示 → シート ----
        Private Sub oDgv_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles oDgv.CellBeginEdit
            Dim oSht = ActiveSheet
            Dim oCel = oSht.Cells.Find(e.RowIndex, e.ColumnIndex)
            Dim oTyp = oSht.CellTypeAt(e.RowIndex, e.ColumnIndex)
            If TypeOf oTyp Is CellType.ButtonCellType OrElse Not oSht.Columns(e.ColumnIndex).CanFocus _
                OrElse oSht.Columns(e.ColumnIndex).Locked OrElse (oCel IsNot Nothing AndAlso oCel.Locked) Then e.Cancel = True
        End Sub

        Private Sub oDgv_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles oDgv.CellValuePushed
            Try
                ActiveSheet.Cells(e.RowIndex, e.ColumnIndex).Text = If(e.Value Is Nothing, "", e.Value.ToString)
            Catch ex As Exception
                ' 連結した表の型に合わない入力は 取り込まない
            End Try
        End Sub

        ''' <summary>チェックボックスのセル: クリックで切り替えたら すぐに シートへ（入力と同じ CellValuePushed）、表示は シートの値から</summary>
        Private Sub oDgv_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles oDgv.CellContentClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim oChk = TryCast(oDgv(e.ColumnIndex, e.RowIndex), DataGridViewCheckBoxCell)
            If oChk Is Nothing OrElse Not oChk.IsInEditMode Then Exit Sub
            oDgv.EndEdit()
            oChk.EditingCellValueChanged = False
        End Sub

        Private Sub oDgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles oDgv.DataError
            e.ThrowException = False
        End Sub

        Private Sub oDgv_CurrentCellChanged(sender As Object, e As EventArgs) Handles oDgv.CurrentCellChanged
            If nSync <> 0 OrElse oDgv.CurrentCell Is Nothing Then Exit Sub
            Dim oSht = ActiveSheet
            Dim nCol = oDgv.CurrentCell.ColumnIndex
            ' 入れない列（CanFocus=False）は 行だけ移る
            If Not oSht.Columns(nCol).CanFocus Then nCol = oSht.ActiveColumnIndex
            nSync += 1
            Try
                oSht.SetActiveCell(oDgv.CurrentCell.RowIndex, nCol)
            Finally
                nSync -= 1
            End Try
        End Sub

        ''' <summary>ボタンのセル: そのセルを作業中にしてから ButtonClicked</summary>
        Private Sub oDgv_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles oDgv.CellClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            If Not TypeOf ActiveSheet.CellTypeAt(e.RowIndex, e.ColumnIndex) Is CellType.ButtonCellType Then Exit Sub
            ClickButton(e.RowIndex, e.ColumnIndex)
        End Sub

        Friend Sub ClickButton(nRow As Integer, nCol As Integer)
            ActiveSheet.SetActiveCell(nRow, nCol)
            OnButtonClicked(New EditorNotifyEventArgs(nRow, nCol))
        End Sub

        Protected Sub OnButtonClicked(e As EditorNotifyEventArgs)
            RaiseEvent ButtonClicked(Me, e)
        End Sub

        '---- 印刷 ----
        ''' <summary>シートのセルの文字を PrintDocument に描く。Preview なら プレビューを表示（その印刷ボタンで印刷）</summary>
        Public Sub PrintSheet(oSht As SheetView)
            Dim oInf = If(oSht.PrintInfo, New PrintInfo)
            Dim nRowS = 0, nRowE = oSht.RowCount - 1
            ' A cell range limits only rows here, and every visible column prints. Spread's
            ' PrintInfo can also limit columns, through ColStart and ColEnd.
            If oInf.PrintType = PrintType.CellRange Then nRowS = oInf.RowStart : nRowE = Math.Min(oInf.RowEnd, nRowE)
            Dim nRowNow = nRowS
            Using oDoc As New PrintDocument
                With oDoc.DefaultPageSettings
                    ' 横向きは 用紙を横にする（Mono のプレビューは Landscape でも 縦の用紙に描く）
                    If oInf.Orientation = PrintOrientation.Landscape Then .PaperSize = New PaperSize(.PaperSize.PaperName, .PaperSize.Height, .PaperSize.Width)
                    .Margins = New Margins(oInf.Margin.Left, oInf.Margin.Right, oInf.Margin.Top, oInf.Margin.Bottom)
                End With
                AddHandler oDoc.BeginPrint, Sub() nRowNow = nRowS
                AddHandler oDoc.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim oCols = Enumerable.Range(0, oSht.ColumnCount).Where(Function(c) oSht.Columns(c).Visible).ToList
                        ' SmartPrint: 全部の列を 用紙の幅に収める（列幅と文字を縮める）
                        Dim sScl As Single = If(oInf.UseSmartPrint, Math.Min(1, e.MarginBounds.Width / oCols.Sum(Function(c) oSht.Columns(c).Width)), 1)
                        ' Mono のプリンターは 文字だけを ポイントの単位で描く: 印刷は ポイントの単位を 1/100 インチ（0.72 倍）にして描く
                        If Not oDoc.PrintController.IsPreview Then e.Graphics.PageUnit = GraphicsUnit.Point : e.Graphics.ScaleTransform(0.72, 0.72)
                        Dim y As Single = e.MarginBounds.Top
                        Using oFnt As New Font(SystemFonts.DefaultFont.FontFamily, 8 * sScl / 0.72F, GraphicsUnit.World)
                            Dim sHgt = oFnt.Size * 1.2F + 4
                            Dim oDrw = Sub(qTxt As String, sX As Single, w As Single, oBak As Color)
                                           Dim oRct As New RectangleF(sX, y, w * sScl, sHgt)
                                           If oInf.ShowColor AndAlso oBak <> Color.Empty Then e.Graphics.FillRectangle(New SolidBrush(oBak), oRct)
                                           e.Graphics.DrawRectangle(Pens.Gray, oRct.X, oRct.Y, oRct.Width, oRct.Height)
                                           e.Graphics.DrawString(qTxt, oFnt, Brushes.Black, oRct)
                                       End Sub
                            Dim x As Single = e.MarginBounds.Left
                            For Each nCol In oCols
                                oDrw(oSht.HeaderText(nCol), x, oSht.Columns(nCol).Width, Color.Gainsboro)
                                x += oSht.Columns(nCol).Width * sScl
                            Next
                            y += sHgt
                            While nRowNow <= nRowE AndAlso y + sHgt <= e.MarginBounds.Bottom
                                x = e.MarginBounds.Left
                                For Each nCol In oCols
                                    Dim oCel = oSht.Cells.Find(nRowNow, nCol)
                                    ' Only text reaches the page, in one font inside gray boxes,
                                    ' with cell BackColor as the only colour. Cell fonts, fore
                                    ' colours, alternating colours and images are not printed in
                                    ' this stub, unlike Spread.
                                    Dim qTxt = If(oCel Is Nothing, Cell.FormatText(oSht.GetValue(nRowNow, nCol), oSht.Columns(nCol).CellType), oCel.Text)
                                    oDrw(qTxt, x, oSht.Columns(nCol).Width, If(oCel Is Nothing, Color.Empty, oCel.BackColor))
                                    x += oSht.Columns(nCol).Width * sScl
                                Next
                                y += sHgt
                                nRowNow += 1
                            End While
                        End Using
                        e.HasMorePages = (nRowNow <= nRowE)
                    End Sub
                If oInf.Preview Then
                    Using oDlg As New PrintPreviewDialog With {.Document = oDoc}
                        ' 印刷ボタン（ツールバーの Tag 0）は 既定のプリンターに印刷する（Mono のボタンは "do print here" と書くだけ）
                        For Each oBar In oDlg.Controls.OfType(Of ToolBar)()
                            AddHandler oBar.ButtonClick, Sub(sender As Object, e As ToolBarButtonClickEventArgs)
                                                             If Not Equals(e.Button.Tag, 0) Then Exit Sub
                                                             oDoc.PrintController = New StandardPrintController
                                                             oDoc.Print()
                                                         End Sub
                        Next
                        oDlg.ShowDialog()
                    End Using
                Else
                    oDoc.Print()
                End If
            End Using
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Global.FarPoint.Win.Spread.Model
    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum
End Namespace

Namespace Global.FarPoint.Win.Spread.CellType
    Public Interface ICellType
    End Interface

    ''' <summary>
    ''' MaxLength and Multiline are stored only in this stub: typed text is not cut to MaxLength,
    ''' and the editor takes no line breaks. Spread's text cell enforces both.
    ''' </summary>
    Public Class TextCellType
        Implements ICellType
        Public Property MaxLength As Integer
        Public Property Multiline As Boolean
    End Class

    ''' <summary>数値のセル（小数桁・桁区切り）</summary>
    Public Class NumberCellType
        Implements ICellType
        Public Property DecimalPlaces As Integer
        Public Property ShowSeparator As Boolean
    End Class

    ''' <summary>チェックボックスのセル（値は True / False）</summary>
    Public Class CheckBoxCellType
        Implements ICellType
    End Class

    Public Class ButtonCellType
        Implements ICellType
        ''' <summary>
        ''' Never drawn in this stub; buttons take the grid's default look, while Spread paints the
        ''' button with this second colour.
        ''' </summary>
        Public Property ButtonColor2 As Color
        Public Property Text As String
    End Class
End Namespace
