' Stand-in for FarPoint Spread for Windows Forms (commercial, not served): the FpSpread control.
' It draws its active sheet (column header labels, row numbers, cells, check boxes, images),
' scrolls by rows and columns, raises CellClick for clicks on column headers and cells, toggles
' check-box cells, and saves and opens its sheets in the XML file format of SpreadFile.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    ' The sheets of an FpSpread.
    Public Class SheetViewCollection
        Private ReadOnly _owner As FpSpread
        Private ReadOnly _list As New List(Of SheetView)

        Friend Sub New(owner As FpSpread)
            _owner = owner
        End Sub

        ' Setting puts the given sheet in place of the one at index.
        Default Public Property Item(index As Integer) As SheetView
            Get
                Return _list(index)
            End Get
            Set(value As SheetView)
                Detach(_list(index))
                _list(index) = value
                Attach(value)
            End Set
        End Property

        ' Shrinking drops the last sheets; growing adds empty sheets named "SheetN".
        Public Property Count As Integer
            Get
                Return _list.Count
            End Get
            Set(value As Integer)
                While _list.Count > value
                    Detach(_list(_list.Count - 1))
                    _list.RemoveAt(_list.Count - 1)
                End While
                While _list.Count < value
                    Dim sheet As New SheetView With {.SheetName = "Sheet" & (_list.Count + 1)}
                    _list.Add(sheet)
                    Attach(sheet)
                End While
            End Set
        End Property

        Public Sub AddRange(sheets As SheetView())
            For Each sheet In sheets
                _list.Add(sheet)
                Attach(sheet)
            Next
        End Sub

        ' Replaces all sheets.
        Friend Sub Replace(sheets As IEnumerable(Of SheetView))
            Count = 0
            AddRange(sheets.ToArray())
        End Sub

        Private Sub Attach(sheet As SheetView)
            If sheet IsNot Nothing Then sheet.Owner = _owner
            _owner.Invalidate()
        End Sub

        Private Sub Detach(sheet As SheetView)
            If sheet IsNot Nothing AndAlso sheet.Owner Is _owner Then sheet.Owner = Nothing
        End Sub
    End Class

    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _vbar As New VScrollBar
        Private ReadOnly _hbar As New HScrollBar
        Private _initializing As Integer

        ' A click on a column header (e.ColumnHeader True) or on a cell (e.Row, e.Column).
        Public Event CellClick As EventHandler(Of CellClickEventArgs)

        Public Sub New()
            Sheets = New SheetViewCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
            _vbar.Visible = False
            _hbar.Visible = False
            AddHandler _vbar.ValueChanged, Sub() Invalidate()
            AddHandler _hbar.ValueChanged, Sub() Invalidate()
            Controls.Add(_vbar)
            Controls.Add(_hbar)
        End Sub

        Public ReadOnly Property Sheets As SheetViewCollection

        ' The sheet shown: the first sheet, or Nothing when there is none.
        Public ReadOnly Property ActiveSheet As SheetView
            Get
                ' The sheet shown here is always the first one. FpSpread has a settable
                ' ActiveSheet and ActiveSheetIndex, but no other sheet can be made active in this
                ' stub.
                If Sheets.Count = 0 Then Return Nothing
                Return Sheets(0)
            End Get
        End Property

        ''' <summary>
        ''' Skin, FocusRenderer and ButtonDrawMode are kept only and change nothing in the drawing
        ''' here, unlike FpSpread, where they set the look of the sheet, the focus indicator and
        ''' cell buttons.
        ''' </summary>
        Public Property Skin As SpreadSkin
        ''' <summary>
        ''' The sheet tab strip is never drawn here, so sheets cannot be switched by tabs as they
        ''' can in FpSpread.
        ''' </summary>
        Public ReadOnly Property TabStrip As New TabStrip
        Public Property TabStripInsertTab As Boolean = True
        Public Property ButtonDrawMode As ButtonDrawModes
        Public Property FocusRenderer As EnhancedFocusIndicatorRenderer
        Public ReadOnly Property HorizontalScrollBar As New FpScrollBar
        ''' <summary>
        ''' Kept only: LayoutScrollBars shows each bar just when the sheet does not fit. So
        ''' ScrollBarPolicy.Always does not keep the horizontal bar shown, as it does in FpSpread.
        ''' </summary>
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy

        ' Writes all sheets to fileName (see SpreadFile); when dataOnly, cell types and column
        ' widths are left out.
        Public Sub Save(fileName As String, dataOnly As Boolean)
            SpreadFile.Write(Enumerable.Range(0, Sheets.Count).Select(Function(i) Sheets(i)), fileName, dataOnly)
        End Sub

        ' Replaces all sheets with those of a file written by Save; throws when the file is not
        ' one.
        Public Sub Open(fileName As String)
            Sheets.Replace(SpreadFile.Read(fileName))
            ResetScroll()
        End Sub

        ' Replaces all sheets with the one at sheetIndex in a file written by Save.
        Public Sub OpenSpreadFile(fileName As String, sheetIndex As Integer)
            Sheets.Replace({SpreadFile.Read(fileName)(sheetIndex)})
            ResetScroll()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _initializing > 0 Then _initializing -= 1
            Invalidate()
        End Sub

#Region "Layout"

        ''' <summary>
        ''' Every row is drawn with this one height, taken from the control's font, whereas FpSpread
        ''' draws each row at its own height.
        ''' </summary>
        Private ReadOnly Property RowHeight As Integer
            Get
                Return Font.Height + 6
            End Get
        End Property

        Private Function HeaderHeight(sheet As SheetView) As Integer
            Return If(sheet.ColumnHeader.Visible, RowHeight, 0)
        End Function

        Private Function RowHeaderWidth(sheet As SheetView) As Integer
            Return If(sheet.RowHeader.Visible, CInt(sheet.RowHeader.Columns.Get(0).Width), 0)
        End Function

        Private Shared Function ColumnWidth(sheet As SheetView, column As Integer) As Integer
            Return Math.Max(1, CInt(sheet.Columns.Get(column).Width))
        End Function

        ' The first row and column shown.
        Private ReadOnly Property TopRow As Integer
            Get
                Return If(_vbar.Visible, _vbar.Value, 0)
            End Get
        End Property

        Private ReadOnly Property LeftColumn As Integer
            Get
                Return If(_hbar.Visible, _hbar.Value, 0)
            End Get
        End Property

        Private Sub ResetScroll()
            _vbar.Value = 0
            _hbar.Value = 0
        End Sub

        ' Shows a scroll bar where the sheet does not fit; the bars move by rows and columns.
        Private Sub LayoutScrollBars(sheet As SheetView)
            Dim totalWidth = 0
            For c = 0 To sheet.ColumnCount - 1
                totalWidth += ColumnWidth(sheet, c)
            Next
            Dim dataHeight = ClientSize.Height - HeaderHeight(sheet)
            Dim dataWidth = ClientSize.Width - RowHeaderWidth(sheet)
            Dim needV = sheet.RowCount * RowHeight > dataHeight
            Dim needH = totalWidth > dataWidth - If(needV, _vbar.Width, 0)
            If needH AndAlso Not needV Then needV = sheet.RowCount * RowHeight > dataHeight - _hbar.Height

            Dim barHeight = If(needH, _hbar.Height, 0)
            Dim barWidth = If(needV, _vbar.Width, 0)
            If needV Then
                Dim shown = Math.Max(1, (dataHeight - barHeight) \ RowHeight)
                _vbar.SetBounds(ClientSize.Width - _vbar.Width, 0, _vbar.Width, ClientSize.Height - barHeight)
                _vbar.Maximum = Math.Max(0, sheet.RowCount - 1)
                _vbar.LargeChange = shown
                If _vbar.Value > sheet.RowCount - shown Then _vbar.Value = Math.Max(0, sheet.RowCount - shown)
            End If
            If needH Then
                _hbar.SetBounds(0, ClientSize.Height - _hbar.Height, ClientSize.Width - barWidth, _hbar.Height)
                _hbar.Maximum = Math.Max(0, sheet.ColumnCount - 1)
                _hbar.LargeChange = 1
                If _hbar.Value > _hbar.Maximum Then _hbar.Value = _hbar.Maximum
            End If
            If _vbar.Visible <> needV Then _vbar.Visible = needV
            If _hbar.Visible <> needH Then _hbar.Visible = needH
        End Sub

        ' The area left for headers and cells, without the scroll bars.
        Private Function ViewSize() As Size
            Return New Size(ClientSize.Width - If(_vbar.Visible, _vbar.Width, 0), ClientSize.Height - If(_hbar.Visible, _hbar.Height, 0))
        End Function

#End Region

#Region "Painting"

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.Clear(BackColor)
            Dim sheet = ActiveSheet
            If sheet Is Nothing OrElse _initializing > 0 Then Return

            LayoutScrollBars(sheet)
            Dim view = ViewSize()
            Dim top = HeaderHeight(sheet)
            Dim left = RowHeaderWidth(sheet)
            Dim rowH = RowHeight

            Using headerBack As New SolidBrush(SystemColors.Control), headerLine As New Pen(SystemColors.ControlDark),
                  hLine As New Pen(sheet.HorizontalGridLine.Color), vLine As New Pen(sheet.VerticalGridLine.Color),
                  fore As New SolidBrush(ForeColor)

                ' Cells, clipped to the data area.
                g.SetClip(New Rectangle(left, top, Math.Max(0, view.Width - left), Math.Max(0, view.Height - top)))
                Dim y = top
                For r = TopRow To sheet.RowCount - 1
                    If y >= view.Height Then Exit For
                    Dim x = left
                    For c = LeftColumn To sheet.ColumnCount - 1
                        If x >= view.Width Then Exit For
                        Dim w = ColumnWidth(sheet, c)
                        Dim rect As New Rectangle(x, y, w, rowH)
                        DrawCell(g, sheet, r, c, rect, fore)
                        g.DrawLine(vLine, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                        g.DrawLine(hLine, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                        x += w
                    Next
                    y += rowH
                Next
                g.ResetClip()

                ' Column header labels: the label, or the column number when there is none.
                If top > 0 Then
                    g.SetClip(New Rectangle(left, 0, Math.Max(0, view.Width - left), top))
                    Dim x = left
                    For c = LeftColumn To sheet.ColumnCount - 1
                        If x >= view.Width Then Exit For
                        Dim w = ColumnWidth(sheet, c)
                        Dim label = sheet.Columns.Get(c).Label
                        If label = "" Then label = CStr(c + 1)
                        DrawHeader(g, New Rectangle(x, 0, w, top), label, headerBack, headerLine, fore)
                        x += w
                    Next
                    g.ResetClip()
                End If

                ' Row numbers.
                If left > 0 Then
                    g.SetClip(New Rectangle(0, top, left, Math.Max(0, view.Height - top)))
                    y = top
                    For r = TopRow To sheet.RowCount - 1
                        If y >= view.Height Then Exit For
                        DrawHeader(g, New Rectangle(0, y, left, rowH), CStr(r + 1), headerBack, headerLine, fore)
                        y += rowH
                    Next
                    g.ResetClip()
                End If

                If left > 0 AndAlso top > 0 Then
                    DrawHeader(g, New Rectangle(0, 0, left, top), "", headerBack, headerLine, fore)
                End If
            End Using
        End Sub

        Private Sub DrawHeader(g As Graphics, rect As Rectangle, text As String, back As Brush, line As Pen, fore As Brush)
            g.FillRectangle(back, rect)
            g.DrawRectangle(line, rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
            Using format As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                g.DrawString(text, Font, fore, rect, format)
            End Using
        End Sub

        Private Sub DrawCell(g As Graphics, sheet As SheetView, row As Integer, column As Integer, rect As Rectangle, fore As Brush)
            Dim cell = sheet.PeekCell(row, column)
            Dim col = sheet.Columns.Get(column)
            Dim type = If(cell IsNot Nothing AndAlso cell.CellType IsNot Nothing, cell.CellType, col.CellType)
            Dim value = If(cell Is Nothing, Nothing, cell.Value)

            If TypeOf type Is CheckBoxCellType Then
                Dim box As New Rectangle(rect.X + (rect.Width - 13) \ 2, rect.Y + (rect.Height - 13) \ 2, 13, 13)
                ControlPaint.DrawCheckBox(g, box, If(IsChecked(value), ButtonState.Checked, ButtonState.Normal))
            ElseIf TypeOf type Is EmptyCellType Then
                Dim picture = DirectCast(type, EmptyCellType).BackgroundImage
                If picture IsNot Nothing AndAlso picture.Image IsNot Nothing Then g.DrawImage(picture.Image, rect)
            ElseIf TypeOf value Is Image Then
                g.DrawImage(DirectCast(value, Image), rect)
            ElseIf value IsNot Nothing Then
                Dim font = If(cell.Font, If(col.Font, Me.Font))
                Dim align = StringAlignment.Near
                Select Case col.HorizontalAlignment
                    Case CellHorizontalAlignment.General
                        If IsNumber(value) Then align = StringAlignment.Far
                    Case CellHorizontalAlignment.Center
                        align = StringAlignment.Center
                    Case CellHorizontalAlignment.Right
                        align = StringAlignment.Far
                End Select
                Using format As New StringFormat With {.Alignment = align, .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                    g.DrawString(cell.Text, font, fore, New RectangleF(rect.X + 2, rect.Y, rect.Width - 4, rect.Height), format)
                End Using
            End If
        End Sub

        Private Shared Function IsChecked(value As Object) As Boolean
            Return TypeOf value Is Boolean AndAlso DirectCast(value, Boolean)
        End Function

        Private Shared Function IsNumber(value As Object) As Boolean
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Byte, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function

#End Region

#Region "Mouse"

        ' A left click on a column header or a cell raises CellClick; a click on a check-box cell
        ' then toggles it, unless the sheet is protected and the column locked.
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim sheet = ActiveSheet
            ' Only left clicks go on to CellClick here. FpSpread also raises CellClick for other
            ' mouse buttons and reports which one in e.Button.
            If sheet Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            Dim view = ViewSize()
            If e.X >= view.Width OrElse e.Y >= view.Height Then Return

            Dim column = ColumnAt(sheet, e.X)
            ' Clicks on the row header, the corner cell or the space past the last column raise
            ' nothing here. FpSpread also raises CellClick for row header clicks, marked by
            ' e.RowHeader.
            If column < 0 Then Return
            Dim top = HeaderHeight(sheet)
            If e.Y < top Then
                RaiseEvent CellClick(Me, New CellClickEventArgs(True, -1, column))
                Return
            End If
            Dim row = TopRow + (e.Y - top) \ RowHeight
            If row >= sheet.RowCount Then Return

            ' A click here neither selects cells nor makes a cell active, unlike FpSpread, so no
            ' selection or active cell is ever drawn.
            RaiseEvent CellClick(Me, New CellClickEventArgs(False, row, column))

            sheet = ActiveSheet
            If sheet Is Nothing OrElse row >= sheet.RowCount OrElse column >= sheet.ColumnCount Then Return
            Dim col = sheet.Columns.Get(column)
            If sheet.Protect AndAlso col.Locked Then Return
            Dim cell = sheet.Cells(row, column)
            Dim type = If(cell.CellType, col.CellType)
            If TypeOf type Is CheckBoxCellType Then cell.Value = Not IsChecked(cell.Value)
        End Sub

        ' The column under x, or -1 for the row header and the space after the last column.
        Private Function ColumnAt(sheet As SheetView, x As Integer) As Integer
            Dim left = RowHeaderWidth(sheet)
            If x < left Then Return -1
            For c = LeftColumn To sheet.ColumnCount - 1
                left += ColumnWidth(sheet, c)
                If x < left Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not _vbar.Visible Then Return
            Dim value = _vbar.Value - Math.Sign(e.Delta) * 3
            _vbar.Value = Math.Max(0, Math.Min(value, _vbar.Maximum - _vbar.LargeChange + 1))
        End Sub

#End Region

    End Class

End Namespace
