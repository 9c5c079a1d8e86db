' Stand-in for FarPoint Spread for Windows Forms (commercial, not served): a sheet (SheetView)
' with its cells, columns, headers and styles. The sheet holds RowCount x ColumnCount cells;
' FpSpread draws it.

Imports System.ComponentModel
Imports System.Drawing
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    ' One cell of a sheet, or one column header cell.
    Public Class Cell
        Private ReadOnly _sheet As SheetView
        Private _value As Object
        Private _cellType As BaseCellType
        Private _font As Font

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                Changed()
            End Set
        End Property

        ' The value as text; "" for no value. Setting it stores the text as the value.
        Public Property Text As String
            Get
                If _value Is Nothing Then Return ""
                Return Convert.ToString(_value)
            End Get
            Set(value As String)
                Me.Value = value
            End Set
        End Property

        Public Property Tag As Object

        ' The cell's own type; Nothing when the cell takes its column's type.
        Public Property CellType As BaseCellType
            Get
                Return _cellType
            End Get
            Set(value As BaseCellType)
                _cellType = value
                Changed()
            End Set
        End Property

        ' The cell's own font; Nothing when the cell takes its column's font.
        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                Changed()
            End Set
        End Property

        ' True when the value is neither Nothing nor "".
        Friend ReadOnly Property HasData As Boolean
            Get
                If _value Is Nothing Then Return False
                Return Not (TypeOf _value Is String AndAlso CStr(_value) = "")
            End Get
        End Property

        Private Sub Changed()
            If _sheet IsNot Nothing Then _sheet.Changed()
        End Sub
    End Class

    ' The cells of a sheet (data cells) or of its column header (one header row).
    Public Class Cells
        Private ReadOnly _sheet As SheetView
        Private ReadOnly _header As Boolean

        Friend Sub New(sheet As SheetView, header As Boolean)
            _sheet = sheet
            _header = header
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                If _header Then
                    If row <> 0 Then Throw New ArgumentOutOfRangeException("row", "The column header has one row.")
                    Return _sheet.Columns.Get(column).HeaderCell
                End If
                Return _sheet.GetCell(row, column)
            End Get
        End Property

        Public Function [Get](row As Integer, column As Integer) As Cell
            Return Item(row, column)
        End Function
    End Class

    ' A column: its header label, the look of its cells, and its width in pixels.
    Public Class Column
        Private ReadOnly _owner As Columns
        Friend ReadOnly HeaderCell As Cell

        Friend Sub New(owner As Columns)
            _owner = owner
            HeaderCell = New Cell(owner.Sheet)
        End Sub

        ' The position in the sheet; -1 for Columns.Default.
        Public ReadOnly Property Index As Integer
            Get
                Return _owner.List.IndexOf(Me)
            End Get
        End Property

        ' The header label: the text of the column header cell.
        Public Property Label As String
            Get
                Return HeaderCell.Text
            End Get
            Set(value As String)
                HeaderCell.Value = value
            End Set
        End Property

        Public Property CellType As BaseCellType
        Public Property Font As Font
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property Tag As Object
        Public Property Width As Single = 60
        Public Property Locked As Boolean
        Public Property Resizable As Boolean = True
        Public Property VisualStyles As FarPoint.Win.VisualStyles
    End Class

    ' The columns of a sheet, or of its row header.
    Public Class Columns
        Friend ReadOnly Sheet As SheetView
        Friend ReadOnly List As New List(Of Column)
        Private ReadOnly _default As Column
        Private ReadOnly _width As Single

        Friend Sub New(sheet As SheetView, count As Integer, width As Single)
            Me.Sheet = sheet
            _width = width
            _default = New Column(Me)
            Resize(count)
        End Sub

        ' Settings for all columns; not a column of the sheet.
        Public ReadOnly Property [Default] As Column
            Get
                Return _default
            End Get
        End Property

        Public Function [Get](index As Integer) As Column
            Return List(index)
        End Function

        ' The first column whose header label is the given text; Nothing when none is.
        Default Public ReadOnly Property Item(label As String) As Column
            Get
                For Each c In List
                    If c.Label = label Then Return c
                Next
                Return Nothing
            End Get
        End Property

        Friend Sub Resize(count As Integer)
            If count < List.Count Then
                List.RemoveRange(count, List.Count - count)
            End If
            While List.Count < count
                List.Add(New Column(Me) With {.Width = _width})
            End While
        End Sub
    End Class

    Public Class Row
        Public Property VisualStyles As FarPoint.Win.VisualStyles
    End Class

    Public Class Rows
        Public ReadOnly Property [Default] As New Row
    End Class

    Public Class ColumnHeader
        Private ReadOnly _sheet As SheetView

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
            Cells = New Cells(sheet, True)
        End Sub

        Public Property AutoText As HeaderAutoText
        Public ReadOnly Property Cells As Cells
        Public ReadOnly Property Rows As New Rows
        Public ReadOnly Property DefaultStyle As New StyleInfo

        ' The sheet's own columns.
        Public ReadOnly Property Columns As Columns
            Get
                Return _sheet.Columns
            End Get
        End Property

        Public Property Visible As Boolean = True
    End Class

    Public Class RowHeader
        ' The row header has one column of its own.
        Public ReadOnly Property Columns As New Columns(Nothing, 1, 32)
        Public ReadOnly Property Rows As New Rows
        Public ReadOnly Property DefaultStyle As New StyleInfo
        Public Property Visible As Boolean = True
    End Class

    ' The column footer; it is not drawn.
    Public Class ColumnFooter
        Private ReadOnly _sheet As SheetView

        Friend Sub New(sheet As SheetView)
            _sheet = sheet
        End Sub

        Public ReadOnly Property Columns As Columns
            Get
                Return _sheet.Columns
            End Get
        End Property

        Public ReadOnly Property Rows As New Rows
        Public ReadOnly Property DefaultStyle As New StyleInfo
    End Class

    ' The filter bar; it is not drawn.
    Public Class FilterBar
        Public ReadOnly Property DefaultStyle As New StyleInfo
    End Class

    ' A sheet of RowCount x ColumnCount cells.
    Public Class SheetView
        Implements ISupportInitialize

        ' The FpSpread showing this sheet, repainted when a cell changes.
        Friend Owner As FpSpread

        ' One entry per row: Nothing until a cell of the row is used, then ColumnCount cells
        ' (Nothing until used).
        Private _rows As List(Of Cell())
        Private _columnCount As Integer
        Private _columns As Columns
        Private _cells As Cells
        Private _initializing As Integer

        Public Sub New()
            Reset()
        End Sub

        ' Empties the sheet: no rows, no columns, default settings.
        Public Sub Reset()
            _rows = New List(Of Cell())
            _columnCount = 0
            _columns = New Columns(Me, 0, 60)
            _cells = New Cells(Me, False)
            SheetName = ""
            ReferenceStyle = Model.ReferenceStyle.A1
            ActiveSkin = DefaultSkins.Default
            Protect = False
            OperationMode = OperationMode.ExtendedSelect
            SelectionPolicy = Model.SelectionPolicy.MultiRange
            SelectionUnit = Model.SelectionUnit.Row
            DefaultStyle = New StyleInfo
            SheetCornerStyle = New StyleInfo
            ColumnFooterSheetCornerStyle = New StyleInfo
            FilterBarHeaderStyle = New StyleInfo
            ColumnHeader = New ColumnHeader(Me)
            RowHeader = New RowHeader
            ColumnFooter = New ColumnFooter(Me)
            FilterBar = New FilterBar
            HorizontalGridLine = New GridLine(GridLineType.Flat, Color.LightGray)
            VerticalGridLine = New GridLine(GridLineType.Flat, Color.LightGray)
            Changed()
        End Sub

        Public Property SheetName As String
        Public Property ReferenceStyle As Model.ReferenceStyle
        Public Property ActiveSkin As SheetSkin
        ' When True, cells of Locked columns cannot be changed by clicks.
        Public Property Protect As Boolean
        Public Property OperationMode As OperationMode
        Public Property SelectionPolicy As Model.SelectionPolicy
        Public Property SelectionUnit As Model.SelectionUnit
        Public Property DefaultStyle As StyleInfo
        Public Property SheetCornerStyle As StyleInfo
        Public Property ColumnFooterSheetCornerStyle As StyleInfo
        Public Property FilterBarHeaderStyle As StyleInfo
        Public Property ColumnHeader As ColumnHeader
        Public Property RowHeader As RowHeader
        Public Property ColumnFooter As ColumnFooter
        Public Property FilterBar As FilterBar
        Public Property HorizontalGridLine As GridLine
        Public Property VerticalGridLine As GridLine

        Public ReadOnly Property Cells As Cells
            Get
                Return _cells
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return _columns
            End Get
        End Property

        ' Shrinking drops the last rows; growing adds empty rows.
        Public Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
            Set(value As Integer)
                If value < 0 Then Throw New ArgumentOutOfRangeException("value")
                If value < _rows.Count Then
                    _rows.RemoveRange(value, _rows.Count - value)
                End If
                While _rows.Count < value
                    _rows.Add(Nothing)
                End While
                Changed()
            End Set
        End Property

        ' Shrinking drops the last columns; growing adds empty columns.
        Public Property ColumnCount As Integer
            Get
                Return _columnCount
            End Get
            Set(value As Integer)
                If value < 0 Then Throw New ArgumentOutOfRangeException("value")
                _columnCount = value
                _columns.Resize(value)
                For r = 0 To _rows.Count - 1
                    Dim cells = _rows(r)
                    If cells IsNot Nothing Then
                        ReDim Preserve cells(value - 1)
                        _rows(r) = cells
                    End If
                Next
                Changed()
            End Set
        End Property

        ' The text of a cell; "" for an empty cell.
        Public Function GetText(row As Integer, column As Integer) As String
            Dim c = PeekCell(row, column)
            If c Is Nothing Then Return ""
            Return c.Text
        End Function

        ' The last row with a cell whose value is not Nothing or ""; -1 when there is none.
        Public Function GetLastNonEmptyRow(flag As NonEmptyItemFlag) As Integer
            For r = _rows.Count - 1 To 0 Step -1
                Dim cells = _rows(r)
                If cells Is Nothing Then Continue For
                For Each c In cells
                    If c IsNot Nothing AndAlso c.HasData Then Return r
                Next
            Next
            Return -1
        End Function

        ' Removes count rows from row on; the rows below move up.
        Public Sub RemoveRows(row As Integer, count As Integer)
            _rows.RemoveRange(row, count)
            Changed()
        End Sub

        ' Empties the cells of the range: the values only when dataOnly, else also their tags,
        ' cell types and fonts.
        Public Sub ClearRange(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer, dataOnly As Boolean)
            For r = row To row + rowCount - 1
                For c = column To column + columnCount - 1
                    Dim cell = PeekCell(r, c)
                    If cell Is Nothing Then Continue For
                    cell.Value = Nothing
                    If Not dataOnly Then
                        cell.Tag = Nothing
                        cell.CellType = Nothing
                        cell.Font = Nothing
                    End If
                Next
            Next
        End Sub

        ' Repaints are held back until EndInit.
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initializing > 0 Then _initializing -= 1
            Changed()
        End Sub

        ' The cell at (row, column), made when first asked for.
        Friend Function GetCell(row As Integer, column As Integer) As Cell
            CheckIndex(row, column)
            Dim cells = _rows(row)
            If cells Is Nothing Then
                cells = New Cell(_columnCount - 1) {}
                _rows(row) = cells
            End If
            If cells(column) Is Nothing Then cells(column) = New Cell(Me)
            Return cells(column)
        End Function

        ' The cell at (row, column), or Nothing when it was never used.
        Friend Function PeekCell(row As Integer, column As Integer) As Cell
            CheckIndex(row, column)
            Dim cells = _rows(row)
            If cells Is Nothing Then Return Nothing
            Return cells(column)
        End Function

        Friend Sub Changed()
            If _initializing = 0 AndAlso Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

        Private Sub CheckIndex(row As Integer, column As Integer)
            If row < 0 OrElse row >= _rows.Count Then Throw New ArgumentOutOfRangeException("row")
            If column < 0 OrElse column >= _columnCount Then Throw New ArgumentOutOfRangeException("column")
        End Sub
    End Class

End Namespace
