' Stand-in for the FarPoint Spread grid control (FarPoint.Win.Spread), a commercial control that no
' registry here serves. Only the members the program calls; see the README.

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

    Public Class StyleInfo
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property NoteIndicatorColor As Color
        Public Property Parent As String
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
        Public Property ShowColor As Boolean
        Public Property UseSmartPrint As Boolean
    End Class

    Public Class Cell
        Public Property Value As Object
        Public Property Text As String
            Get
                If Value Is Nothing Then Return ""
                Return Value.ToString
            End Get
            Set(value As String)
                Me.Value = value
            End Set
        End Property
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property Locked As Boolean
        Public Property ImeMode As ImeMode
    End Class

    Public Class Cells
        Private ReadOnly oCelD As New Dictionary(Of Long, Cell)
        Public Function [Get](nRow As Integer, nCol As Integer) As Cell
            Dim nKey As Long = CLng(nRow) * 100000L + nCol
            Dim oCel As Cell = Nothing
            If Not oCelD.TryGetValue(nKey, oCel) Then
                oCel = New Cell
                oCelD(nKey) = oCel
            End If
            Return oCel
        End Function
        Default Public ReadOnly Property Item(nRow As Integer, nCol As Integer) As Cell
            Get
                Return [Get](nRow, nCol)
            End Get
        End Property
        Friend Sub Clear()
            oCelD.Clear()
        End Sub
    End Class

    Public Class Column
        Public Property CanFocus As Boolean = True
        Public Property CellType As CellType.ICellType
        Public Property Label As String
        Public Property Resizable As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Width As Single = 60
    End Class

    Public Class Columns
        Private ReadOnly oColD As New Dictionary(Of Integer, Column)
        Public Property [Default] As New Column
        Public Function [Get](nCol As Integer) As Column
            Dim oCol As Column = Nothing
            If Not oColD.TryGetValue(nCol, oCol) Then
                oCol = New Column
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
        Public ReadOnly Property Cells As New Cells
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property Rows As New Rows
    End Class

    Public Class RowHeader
        Public ReadOnly Property Columns As New Columns
    End Class

    Public Class SheetView
        Implements System.ComponentModel.ISupportInitialize

        Public ReadOnly Property Cells As New Cells
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property ColumnHeader As New ColumnHeader
        Public ReadOnly Property RowHeader As New RowHeader
        Public ReadOnly Property ColumnFooterSheetCornerStyle As New StyleInfo
        Public ReadOnly Property FilterBarHeaderStyle As New StyleInfo
        Public Property SheetName As String
        Public Property ReferenceStyle As Model.ReferenceStyle
        Public Property ColumnCount As Integer
        Public Property RowCount As Integer
        Public Property ActiveRowIndex As Integer
        Public Property ActiveColumnIndex As Integer
        Public Property FrozenColumnCount As Integer
        Public Property GrayAreaBackColor As Color
        Public Property PrintInfo As New PrintInfo
        Public Property AutoGenerateColumns As Boolean = True
        Public Property DataSource As Object

        Public Sub BindDataColumn(nCol As Integer, qFld As String)
            Throw New NotImplementedException()
        End Sub

        Public Function GetValue(nRow As Integer, nCol As Integer) As Object
            Return Cells(nRow, nCol).Value
        End Function

        Public Sub SetValue(nRow As Integer, nCol As Integer, oVal As Object)
            Cells(nRow, nCol).Value = oVal
        End Sub

        Public Sub Reset()
            Cells.Clear()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SheetViewCollection
        Inherits List(Of SheetView)
    End Class

    Public Class FpSpread
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event ButtonClicked As EventHandler(Of EditorNotifyEventArgs)
        Public ReadOnly Property Sheets As New SheetViewCollection
        Public Property BorderStyle As BorderStyle
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy

        Public Property ActiveSheet As SheetView
            Get
                If Sheets.Count = 0 Then Sheets.Add(New SheetView)
                Return Sheets(0)
            End Get
            Set(value As SheetView)
                If Sheets.Count = 0 Then Sheets.Add(value) Else Sheets(0) = value
            End Set
        End Property

        Public Sub PrintSheet(oSht As SheetView)
            Throw New NotImplementedException()
        End Sub

        Protected Sub OnButtonClicked(e As EditorNotifyEventArgs)
            RaiseEvent ButtonClicked(Me, e)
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

    Public Class TextCellType
        Implements ICellType
    End Class

    Public Class ButtonCellType
        Implements ICellType
        Public Property ButtonColor2 As Color
        Public Property Text As String
    End Class
End Namespace
