' Stand-in for the third-party grid control library XPTable, which is not to be had here: a small working
' replacement. Table is a Control that paints its column headers and rows, selects a row when it is
' clicked (or through TableModel.Selections), and raises CellClick, CellButtonClicked, SelectionChanged
' and the Control events (Click, DoubleClick) with the cell that was hit.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace XPTable.Models

    ''' <summary>Which grid lines the table draws (none when not set).</summary>
    Public Enum GridLines
        Both = 3
    End Enum

    ''' <summary>The pen style of the grid lines (solid when not set).</summary>
    Public Enum GridLineStyle
        Dash = 1
        Dot = 2
    End Enum

    ''' <summary>Horizontal alignment of a column's header and cells (left when not set).</summary>
    Public Enum ColumnAlignment
        Center = 1
        Right = 2
    End Enum

    ''' <summary>A column of the table: header text, width, alignment, visibility and whether its cells can be used.</summary>
    Public MustInherit Class Column
        Inherits Component

        Private _text As String = ""
        Private _width As Integer = 75
        Private _visible As Boolean = True
        Private _editable As Boolean = True
        Private _enabled As Boolean = True
        Private _alignment As ColumnAlignment
        Friend Owner As ColumnModel

        ''' <summary>Header text.</summary>
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                Changed()
            End Set
        End Property

        ''' <summary>Width in pixels.</summary>
        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
                Changed()
            End Set
        End Property

        ''' <summary>Hidden columns keep their cells but are not drawn.</summary>
        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        ''' <summary>Whether the column's cells may be edited.</summary>
        Public Property Editable() As Boolean
            Get
                Return _editable
            End Get
            Set(ByVal value As Boolean)
                _editable = value
                Changed()
            End Set
        End Property

        ''' <summary>A disabled column draws its cells greyed out and raises no button clicks.</summary>
        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property

        ''' <summary>Alignment of the header and cell text.</summary>
        Public Property Alignment() As ColumnAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As ColumnAlignment)
                _alignment = value
                Changed()
            End Set
        End Property

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub
    End Class

    ''' <summary>A column of text cells.</summary>
    Public Class TextColumn
        Inherits Column
    End Class

    ''' <summary>A column whose cells are buttons; a click raises Table.CellButtonClicked.</summary>
    Public Class ButtonColumn
        Inherits Column
    End Class

    ''' <summary>A column whose cells show Cell.Checked as a check box.</summary>
    Public Class CheckBoxColumn
        Inherits Column
    End Class

    ''' <summary>The columns of a ColumnModel, in display order.</summary>
    Public Class ColumnCollection
        Inherits Collection(Of Column)

        Private ReadOnly _owner As ColumnModel

        Friend Sub New(ByVal owner As ColumnModel)
            _owner = owner
        End Sub

        ''' <summary>Adds the columns in order.</summary>
        Public Sub AddRange(ByVal columns() As Column)
            For Each col As Column In columns
                Add(col)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Column)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            _owner.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each col As Column In Me
                col.Owner = Nothing
            Next
            MyBase.ClearItems()
            _owner.Changed()
        End Sub
    End Class

    ''' <summary>The columns that a Table shows, and the height of its header.</summary>
    Public Class ColumnModel
        Inherits Component

        Private ReadOnly _columns As ColumnCollection
        Private _headerHeight As Integer = 20
        Friend Owner As Table

        Public Sub New()
            _columns = New ColumnCollection(Me)
        End Sub

        ''' <summary>The columns in display order.</summary>
        Public ReadOnly Property Columns() As ColumnCollection
            Get
                Return _columns
            End Get
        End Property

        ''' <summary>Height of the column header in pixels.</summary>
        Public Property HeaderHeight() As Integer
            Get
                Return _headerHeight
            End Get
            Set(ByVal value As Integer)
                _headerHeight = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.ModelChanged()
        End Sub
    End Class

    ''' <summary>One cell of a row: its text, check state and whether it can be used.</summary>
    Public Class Cell
        Private _text As String = ""
        Private _checked As Boolean
        Private _enabled As Boolean = True
        Private _editable As Boolean = True
        Friend Owner As Row

        ''' <summary>A cell that shows the given text.</summary>
        Public Sub New(ByVal text As String)
            _text = If(text, "")
        End Sub

        ''' <summary>The text shown in the cell.</summary>
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                Changed()
            End Set
        End Property

        ''' <summary>The check state shown in a check-box column.</summary>
        Public Property Checked() As Boolean
            Get
                Return _checked
            End Get
            Set(ByVal value As Boolean)
                _checked = value
                Changed()
            End Set
        End Property

        ''' <summary>A disabled cell is drawn greyed out; a disabled button raises no click.</summary>
        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                Changed()
            End Set
        End Property

        ''' <summary>Whether the cell may be used; a button cell that is not editable raises no click.</summary>
        Public Property Editable() As Boolean
            Get
                Return _editable
            End Get
            Set(ByVal value As Boolean)
                _editable = value
                Changed()
            End Set
        End Property

        ''' <summary>The row that holds the cell.</summary>
        Public ReadOnly Property Row() As Row
            Get
                Return Owner
            End Get
        End Property

        Private Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub
    End Class

    ''' <summary>The cells of a row, one per column.</summary>
    Public Class CellCollection
        Inherits Collection(Of Cell)

        Private ReadOnly _owner As Row

        Friend Sub New(ByVal owner As Row)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Cell)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            _owner.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each c As Cell In Me
                c.Owner = Nothing
            Next
            MyBase.ClearItems()
            _owner.Changed()
        End Sub
    End Class

    ''' <summary>A row of the table: its cells and text colour.</summary>
    Public Class Row
        Private ReadOnly _cells As CellCollection
        Private _foreColor As Color = Color.Empty
        Friend Owner As TableModel

        Public Sub New()
            _cells = New CellCollection(Me)
        End Sub

        ''' <summary>The cells, in column order.</summary>
        Public ReadOnly Property Cells() As CellCollection
            Get
                Return _cells
            End Get
        End Property

        ''' <summary>Text colour of the row (Color.Empty uses the table's ForeColor).</summary>
        Public Property ForeColor() As Color
            Get
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
                Changed()
            End Set
        End Property

        ''' <summary>The position of the row in its TableModel (-1 when it is in none).</summary>
        Public ReadOnly Property Index() As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Rows.IndexOf(Me)
            End Get
        End Property

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub
    End Class

    ''' <summary>The rows of a TableModel.</summary>
    Public Class RowCollection
        Inherits Collection(Of Row)

        Private ReadOnly _owner As TableModel

        Friend Sub New(ByVal owner As TableModel)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Row)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.RowsChanged()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).Owner = Nothing
            MyBase.RemoveItem(index)
            _owner.RowsChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each r As Row In Me
                r.Owner = Nothing
            Next
            MyBase.ClearItems()
            _owner.RowsChanged()
        End Sub
    End Class

    ''' <summary>The selection of a TableModel: one row (and the cell's column) at a time.</summary>
    Public Class Selection
        Private ReadOnly _owner As TableModel
        Friend SelectedRow As Row
        Friend SelectedColumn As Integer = -1

        Friend Sub New(ByVal owner As TableModel)
            _owner = owner
        End Sub

        ''' <summary>The selected rows (none or one).</summary>
        Public ReadOnly Property SelectedItems() As Row()
            Get
                ' Holds at most one row, unlike XPTable, whose Selection can hold several rows
                ' when the table allows multiple selection.
                If SelectedRow Is Nothing OrElse SelectedRow.Owner IsNot _owner Then Return New Row() {}
                Return New Row() {SelectedRow}
            End Get
        End Property

        Friend Sub SetSelection(ByVal row As Row, ByVal column As Integer)
            Dim changedRow As Boolean = row IsNot SelectedRow
            SelectedRow = row
            SelectedColumn = column
            If _owner.Owner IsNot Nothing Then _owner.Owner.SelectionMoved(changedRow)
        End Sub
    End Class

    ''' <summary>The rows that a Table shows, their height and the selection.</summary>
    Public Class TableModel
        Inherits Component

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _selections As Selection
        Private _rowHeight As Integer = 15
        Friend Owner As Table

        Public Sub New()
            _rows = New RowCollection(Me)
            _selections = New Selection(Me)
        End Sub

        ''' <summary>The rows in display order.</summary>
        Public ReadOnly Property Rows() As RowCollection
            Get
                Return _rows
            End Get
        End Property

        ''' <summary>The selected row.</summary>
        Public ReadOnly Property Selections() As Selection
            Get
                Return _selections
            End Get
        End Property

        ''' <summary>Height of each row in pixels.</summary>
        Public Property RowHeight() As Integer
            Get
                Return _rowHeight
            End Get
            Set(ByVal value As Integer)
                _rowHeight = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.ModelChanged()
        End Sub

        Friend Sub RowsChanged()
            ' A selected row that left the model is no longer selected.
            If _selections.SelectedRow IsNot Nothing AndAlso _selections.SelectedRow.Owner IsNot Me Then
                _selections.SetSelection(Nothing, -1)
            End If
            Changed()
        End Sub
    End Class

    ''' <summary>
    ''' The grid control: draws the header of its ColumnModel and the rows of its TableModel, scrolls
    ''' vertically, selects the clicked row, and raises the cell events.
    ''' </summary>
    Public Class Table
        Inherits Control
        Implements ISupportInitialize

        Private _columnModel As ColumnModel
        Private _tableModel As TableModel
        Private _alternatingRowColor As Color = Color.Transparent
        Private _gridColor As Color = SystemColors.Control
        Private _gridLines As GridLines
        Private _gridLineStyle As GridLineStyle
        Private _headerFont As Font
        Private _headerStyle As ColumnHeaderStyle = ColumnHeaderStyle.Clickable
        Private _noItemsText As String = "There are no items in this view"
        Private _fullRowSelect As Boolean
        Private _editStartAction As XPTable.Editors.EditStartAction
        Private ReadOnly _vScroll As VScrollBar
        Private _pressedRow As Integer = -1
        Private _pressedColumn As Integer = -1

        ''' <summary>Raised when a button cell is clicked.</summary>
        Public Event CellButtonClicked As EventHandler(Of XPTable.Events.CellButtonEventArgs)
        ''' <summary>Raised when a cell is clicked.</summary>
        Public Event CellClick As EventHandler(Of XPTable.Events.CellMouseEventArgs)
        ''' <summary>Raised when another row is selected (or the selection is cleared).</summary>
        Public Event SelectionChanged As EventHandler(Of XPTable.Events.SelectionEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Window
            ' Only a vertical scroll bar is made, so columns wider than the client area are cut
            ' off, unlike XPTable, which also scrolls horizontally.
            _vScroll = New VScrollBar()
            _vScroll.Dock = DockStyle.Right
            _vScroll.Visible = False
            AddHandler _vScroll.ValueChanged, AddressOf VScrollValueChanged
            Controls.Add(_vScroll)
        End Sub

        ''' <summary>The columns shown.</summary>
        Public Property ColumnModel() As ColumnModel
            Get
                Return _columnModel
            End Get
            Set(ByVal value As ColumnModel)
                If _columnModel IsNot Nothing Then _columnModel.Owner = Nothing
                _columnModel = value
                If _columnModel IsNot Nothing Then _columnModel.Owner = Me
                ModelChanged()
            End Set
        End Property

        ''' <summary>The rows shown.</summary>
        Public Property TableModel() As TableModel
            Get
                Return _tableModel
            End Get
            Set(ByVal value As TableModel)
                If _tableModel IsNot Nothing Then _tableModel.Owner = Nothing
                _tableModel = value
                If _tableModel IsNot Nothing Then _tableModel.Owner = Me
                ModelChanged()
            End Set
        End Property

        ''' <summary>Background of every second row (Transparent or Empty for none).</summary>
        Public Property AlternatingRowColor() As Color
            Get
                Return _alternatingRowColor
            End Get
            Set(ByVal value As Color)
                _alternatingRowColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Colour of the grid lines.</summary>
        Public Property GridColor() As Color
            Get
                Return _gridColor
            End Get
            Set(ByVal value As Color)
                _gridColor = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Which grid lines are drawn.</summary>
        Public Property GridLines() As GridLines
            Get
                Return _gridLines
            End Get
            Set(ByVal value As GridLines)
                _gridLines = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Pen style of the grid lines.</summary>
        Public Property GridLineStyle() As GridLineStyle
            Get
                Return _gridLineStyle
            End Get
            Set(ByVal value As GridLineStyle)
                _gridLineStyle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>Font of the column headers (the table's Font when not set).</summary>
        Public Property HeaderFont() As Font
            Get
                Return If(_headerFont, Font)
            End Get
            Set(ByVal value As Font)
                _headerFont = value
                Invalidate()
            End Set
        End Property

        ''' <summary>None hides the header.</summary>
        Public Property HeaderStyle() As ColumnHeaderStyle
            Get
                Return _headerStyle
            End Get
            Set(ByVal value As ColumnHeaderStyle)
                _headerStyle = value
                ModelChanged()
            End Set
        End Property

        ''' <summary>Text drawn when the table has no rows.</summary>
        Public Property NoItemsText() As String
            Get
                Return _noItemsText
            End Get
            Set(ByVal value As String)
                _noItemsText = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>Whether the whole selected row is highlighted, or only the clicked cell.</summary>
        Public Property FullRowSelect() As Boolean
            Get
                Return _fullRowSelect
            End Get
            Set(ByVal value As Boolean)
                _fullRowSelect = value
                Invalidate()
            End Set
        End Property

        ''' <summary>How cell editing starts (cells here are not edited in place).</summary>
        Public Property EditStartAction() As XPTable.Editors.EditStartAction
            Get
                Return _editStartAction
            End Get
            Set(ByVal value As XPTable.Editors.EditStartAction)
                ' The value is stored but never read, and no cell is ever edited in place, unlike
                ' XPTable, which uses this action to decide when to start a cell's editor.
                _editStartAction = value
            End Set
        End Property

        ''' <summary>The selected rows (none or one).</summary>
        Public ReadOnly Property SelectedItems() As Row()
            Get
                If _tableModel Is Nothing Then Return New Row() {}
                Return _tableModel.Selections.SelectedItems
            End Get
        End Property

        ''' <summary>Scrolls so that the given row is in view.</summary>
        Public Sub EnsureVisible(ByVal row As Integer, ByVal column As Integer)
            If _tableModel Is Nothing OrElse row < 0 OrElse row >= _tableModel.Rows.Count Then Exit Sub
            UpdateScrollBar()
            Dim visibleRows As Integer = VisibleRowCount()
            If row < _vScroll.Value Then
                _vScroll.Value = row
            ElseIf row >= _vScroll.Value + visibleRows Then
                _vScroll.Value = Math.Min(MaxTopRow(), row - visibleRows + 1)
            End If
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ModelChanged()
        End Sub

        Friend Sub ModelChanged()
            UpdateScrollBar()
            Invalidate()
        End Sub

        Friend Sub SelectionMoved(ByVal rowChanged As Boolean)
            Invalidate()
            If rowChanged Then RaiseEvent SelectionChanged(Me, New XPTable.Events.SelectionEventArgs())
        End Sub

        Private ReadOnly Property HeaderHeightShown() As Integer
            Get
                If _headerStyle = ColumnHeaderStyle.None OrElse _columnModel Is Nothing Then Return 0
                Return _columnModel.HeaderHeight
            End Get
        End Property

        Private ReadOnly Property RowHeightShown() As Integer
            Get
                If _tableModel Is Nothing OrElse _tableModel.RowHeight < 1 Then Return 15
                Return _tableModel.RowHeight
            End Get
        End Property

        Private Function VisibleRowCount() As Integer
            Return Math.Max(1, (ClientSize.Height - HeaderHeightShown) \ RowHeightShown)
        End Function

        Private Function MaxTopRow() As Integer
            If _tableModel Is Nothing Then Return 0
            Return Math.Max(0, _tableModel.Rows.Count - VisibleRowCount())
        End Function

        Private Sub UpdateScrollBar()
            If _vScroll Is Nothing Then Exit Sub
            Dim maxTop As Integer = MaxTopRow()
            _vScroll.Visible = maxTop > 0
            _vScroll.Minimum = 0
            _vScroll.SmallChange = 1
            _vScroll.LargeChange = VisibleRowCount()
            _vScroll.Maximum = maxTop + _vScroll.LargeChange - 1
            If _vScroll.Value > maxTop Then _vScroll.Value = maxTop
        End Sub

        Private Sub VScrollValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBar()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If Not _vScroll.Visible Then Exit Sub
            Dim newTop As Integer = _vScroll.Value - Math.Sign(e.Delta) * 3
            _vScroll.Value = Math.Max(0, Math.Min(MaxTopRow(), newTop))
        End Sub

        ''' <summary>The row and column under a point of the client area (-1 when none).</summary>
        Private Sub HitTest(ByVal x As Integer, ByVal y As Integer, ByRef rowIndex As Integer, ByRef columnIndex As Integer)
            rowIndex = -1
            columnIndex = -1
            If _tableModel Is Nothing OrElse _columnModel Is Nothing Then Exit Sub
            ' A click on the header hits no cell and does nothing here, whereas XPTable sorts by
            ' the clicked column when the header is clickable.
            If y < HeaderHeightShown Then Exit Sub
            Dim r As Integer = (y - HeaderHeightShown) \ RowHeightShown + _vScroll.Value
            If r >= 0 AndAlso r < _tableModel.Rows.Count Then rowIndex = r
            Dim left As Integer = 0
            For c As Integer = 0 To _columnModel.Columns.Count - 1
                Dim col As Column = _columnModel.Columns(c)
                If Not col.Visible Then Continue For
                If x >= left AndAlso x < left + col.Width Then
                    columnIndex = c
                    Exit For
                End If
                left += col.Width
            Next
        End Sub

        Private Function CellAt(ByVal rowIndex As Integer, ByVal columnIndex As Integer) As Cell
            If rowIndex < 0 OrElse columnIndex < 0 Then Return Nothing
            Dim r As Row = _tableModel.Rows(rowIndex)
            If columnIndex >= r.Cells.Count Then Return Nothing
            Return r.Cells(columnIndex)
        End Function

        Private Function IsButtonUsable(ByVal columnIndex As Integer, ByVal c As Cell) As Boolean
            Dim col As Column = _columnModel.Columns(columnIndex)
            Return TypeOf col Is ButtonColumn AndAlso col.Enabled AndAlso c.Enabled AndAlso c.Editable
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If CanFocus Then Focus()
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim rowIndex, columnIndex As Integer
            HitTest(e.X, e.Y, rowIndex, columnIndex)
            _pressedRow = rowIndex
            _pressedColumn = columnIndex
            If rowIndex >= 0 Then _tableModel.Selections.SetSelection(_tableModel.Rows(rowIndex), columnIndex)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim rowIndex, columnIndex As Integer
            HitTest(e.X, e.Y, rowIndex, columnIndex)
            Dim samePlace As Boolean = rowIndex = _pressedRow AndAlso columnIndex = _pressedColumn
            _pressedRow = -1
            _pressedColumn = -1
            If Not samePlace Then Exit Sub
            Dim c As Cell = CellAt(rowIndex, columnIndex)
            If c Is Nothing Then Exit Sub
            RaiseEvent CellClick(Me, New XPTable.Events.CellMouseEventArgs(c, e))
            If IsButtonUsable(columnIndex, c) Then
                RaiseEvent CellButtonClicked(Me, New XPTable.Events.CellButtonEventArgs(c, columnIndex))
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            If _columnModel Is Nothing Then Exit Sub
            Dim width As Integer = ClientSize.Width - If(_vScroll.Visible, _vScroll.Width, 0)
            Dim headerHeight As Integer = HeaderHeightShown
            Dim rowHeight As Integer = RowHeightShown

            ' Column header.
            If headerHeight > 0 Then
                Dim left As Integer = 0
                For Each col As Column In _columnModel.Columns
                    If Not col.Visible Then Continue For
                    Dim rect As New Rectangle(left, 0, col.Width, headerHeight)
                    ControlPaint.DrawButton(g, rect, ButtonState.Flat)
                    DrawText(g, col.Text, HeaderFont, ForeColor, rect, col.Alignment)
                    left += col.Width
                Next
            End If

            Dim rowCount As Integer = If(_tableModel Is Nothing, 0, _tableModel.Rows.Count)
            If rowCount = 0 Then
                If _noItemsText <> "" Then
                    Dim rect As New Rectangle(0, headerHeight, width, Math.Max(rowHeight * 2, 1))
                    DrawText(g, _noItemsText, Font, SystemColors.GrayText, rect, ColumnAlignment.Center)
                End If
                Exit Sub
            End If

            Dim selectedRow As Row = _tableModel.Selections.SelectedRow
            Dim selectedColumn As Integer = _tableModel.Selections.SelectedColumn
            Using gridPen As New Pen(_gridColor)
                gridPen.DashStyle = CType(CInt(_gridLineStyle), DashStyle)
                Dim y As Integer = headerHeight
                Dim r As Integer = _vScroll.Value
                While r < rowCount AndAlso y < ClientSize.Height
                    Dim row As Row = _tableModel.Rows(r)
                    Dim rowBack As Color = BackColor
                    If r Mod 2 = 1 AndAlso _alternatingRowColor <> Color.Transparent AndAlso Not _alternatingRowColor.IsEmpty Then rowBack = _alternatingRowColor
                    Dim rowFore As Color = If(row.ForeColor.IsEmpty, ForeColor, row.ForeColor)
                    Dim isSelected As Boolean = row Is selectedRow
                    Dim left As Integer = 0
                    For c As Integer = 0 To _columnModel.Columns.Count - 1
                        Dim col As Column = _columnModel.Columns(c)
                        If Not col.Visible Then Continue For
                        Dim rect As New Rectangle(left, y, col.Width, rowHeight)
                        Dim back As Color = rowBack
                        Dim fore As Color = rowFore
                        If isSelected AndAlso (_fullRowSelect OrElse c = selectedColumn) Then
                            back = SystemColors.Highlight
                            fore = SystemColors.HighlightText
                        End If
                        Using b As New SolidBrush(back)
                            g.FillRectangle(b, rect)
                        End Using
                        If c < row.Cells.Count Then DrawCell(g, row.Cells(c), col, rect, fore)
                        left += col.Width
                        If _gridLines = GridLines.Both Then
                            g.DrawLine(gridPen, left - 1, y, left - 1, y + rowHeight - 1)
                        End If
                    Next
                    If left < width AndAlso rowBack <> BackColor Then
                        Using b As New SolidBrush(rowBack)
                            g.FillRectangle(b, New Rectangle(left, y, width - left, rowHeight))
                        End Using
                    End If
                    y += rowHeight
                    If _gridLines = GridLines.Both Then
                        g.DrawLine(gridPen, 0, y - 1, width, y - 1)
                    End If
                    r += 1
                End While
            End Using
        End Sub

        Private Sub DrawCell(ByVal g As Graphics, ByVal c As Cell, ByVal col As Column, ByVal rect As Rectangle, ByVal fore As Color)
            Dim usable As Boolean = col.Enabled AndAlso c.Enabled
            If TypeOf col Is ButtonColumn Then
                If c.Text = "" AndAlso Not c.Editable Then Exit Sub
                Dim buttonRect As Rectangle = Rectangle.Inflate(rect, -2, -2)
                ControlPaint.DrawButton(g, buttonRect, If(usable AndAlso c.Editable, ButtonState.Normal, ButtonState.Inactive))
                DrawText(g, c.Text, Font, If(usable AndAlso c.Editable, SystemColors.ControlText, SystemColors.GrayText), buttonRect, ColumnAlignment.Center)
            ElseIf TypeOf col Is CheckBoxColumn Then
                Dim size As Integer = Math.Min(13, rect.Height - 2)
                Dim x As Integer = rect.X + 2
                If col.Alignment = ColumnAlignment.Center Then x = rect.X + (rect.Width - size) \ 2
                If col.Alignment = ColumnAlignment.Right Then x = rect.Right - size - 2
                Dim state As ButtonState = If(c.Checked, ButtonState.Checked, ButtonState.Normal)
                If Not usable Then state = state Or ButtonState.Inactive
                ControlPaint.DrawCheckBox(g, x, rect.Y + (rect.Height - size) \ 2, size, size, state)
            Else
                DrawText(g, c.Text, Font, If(usable, fore, SystemColors.GrayText), rect, col.Alignment)
            End If
        End Sub

        Private Shared Sub DrawText(ByVal g As Graphics, ByVal text As String, ByVal textFont As Font, ByVal color As Color, ByVal rect As Rectangle, ByVal align As ColumnAlignment)
            If String.IsNullOrEmpty(text) Then Exit Sub
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                Select Case align
                    Case ColumnAlignment.Center
                        sf.Alignment = StringAlignment.Center
                    Case ColumnAlignment.Right
                        sf.Alignment = StringAlignment.Far
                    Case Else
                        sf.Alignment = StringAlignment.Near
                End Select
                Using b As New SolidBrush(color)
                    g.DrawString(text, textFont, b, CType(Rectangle.Inflate(rect, -2, 0), RectangleF), sf)
                End Using
            End Using
        End Sub
    End Class

End Namespace

Namespace XPTable.Editors

    ''' <summary>How editing of a cell starts.</summary>
    Public Enum EditStartAction
        CustomKey = 2
    End Enum

End Namespace

Namespace XPTable.Events

    ''' <summary>The button cell that was clicked, with its column.</summary>
    Public Class CellButtonEventArgs
        Inherits EventArgs

        Private ReadOnly _cell As XPTable.Models.Cell
        Private ReadOnly _column As Integer

        Public Sub New(ByVal cell As XPTable.Models.Cell, ByVal column As Integer)
            _cell = cell
            _column = column
        End Sub

        ''' <summary>The clicked cell.</summary>
        Public ReadOnly Property Cell() As XPTable.Models.Cell
            Get
                Return _cell
            End Get
        End Property

        ''' <summary>The column index of the clicked cell.</summary>
        Public ReadOnly Property Column() As Integer
            Get
                Return _column
            End Get
        End Property
    End Class

    ''' <summary>The cell that was clicked, with the mouse data.</summary>
    Public Class CellMouseEventArgs
        Inherits MouseEventArgs

        Private ReadOnly _cell As XPTable.Models.Cell

        Public Sub New(ByVal cell As XPTable.Models.Cell, ByVal mea As MouseEventArgs)
            MyBase.New(mea.Button, mea.Clicks, mea.X, mea.Y, mea.Delta)
            _cell = cell
        End Sub

        ''' <summary>The clicked cell.</summary>
        Public ReadOnly Property Cell() As XPTable.Models.Cell
            Get
                Return _cell
            End Get
        End Property
    End Class

    ''' <summary>Raised when the selection of a table changes.</summary>
    Public Class SelectionEventArgs
        Inherits EventArgs
    End Class

End Namespace
