' Stand-in for the XPTable table control, which can't be had here: the members that the
' Fever RSS Reader calls. A table of rows (a row's sub-rows follow it), cells with text,
' image, colours, fonts and word wrap; one selected cell, chosen by the mouse or the
' arrow keys, raises SelectionChanged with the old and new row indices.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Events
    Public Class SelectionEventArgs
        Inherits EventArgs

        Public ReadOnly Property TableModel As Models.TableModel
        Public ReadOnly Property OldSelectedIndicies As Integer()
        Public ReadOnly Property NewSelectedIndicies As Integer()

        ''' <summary>
        ''' Each event carries exactly one old and one new index, with -1 as the old index when
        ''' nothing was selected. The real XPTable allows several selected rows and passes arrays of
        ''' the rows actually selected.
        ''' </summary>
        Public Sub New(model As Models.TableModel, oldIndex As Integer, newIndex As Integer)
            TableModel = model
            OldSelectedIndicies = {oldIndex}
            NewSelectedIndicies = {newIndex}
        End Sub
    End Class

    Public Delegate Sub SelectionEventHandler(sender As Object, e As SelectionEventArgs)
End Namespace

Namespace Renderers
    Public Class DragDropRenderer
        Public Property ForeColor As Color
    End Class
End Namespace

Namespace Models
    Public Structure CellPos
        Public Row As Integer
        Public Column As Integer
    End Structure

    Public Class Cell
        Friend Owner As Row
        Private _text As String = ""
        Private _image As Image
        Private _backColor As Color = Color.Empty
        Private _font As Font
        Public Property Tag As Object
        Public Property WordWrap As Boolean
        Public Property Editable As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(text As String, image As Image)
            _text = text
            _image = image
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                Changed()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                Changed()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                Changed()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                Changed()
            End Set
        End Property

        Private Sub Changed()
            If Owner IsNot Nothing AndAlso Owner.Model IsNot Nothing Then Owner.Model.Changed()
        End Sub
    End Class

    Public Class CellCollection
        Inherits Collection(Of Cell)

        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            MyBase.InsertItem(index, item)
            If item IsNot Nothing Then item.Owner = _row
        End Sub
    End Class

    Public Class Row
        Public ReadOnly Property Cells As CellCollection
        Public ReadOnly Property SubRows As RowCollection
        Public Property Tag As Object
        Public Property Parent As Row
        Friend Model As TableModel

        Public Sub New()
            SubRows = New RowCollection(Nothing, Me)
            Cells = New CellCollection(Me)
        End Sub

        ' The cells of this row that are selected.
        Public ReadOnly Property SelectedItems As Cell()
            Get
                If Model Is Nothing OrElse Model.Selections.Position.Row <> Model.Rows.IndexOf(Me) OrElse Model.Selections.Position.Column >= Cells.Count Then Return New Cell() {}
                Return {Cells(Model.Selections.Position.Column)}
            End Get
        End Property
    End Class

    ' The rows of a table model (owner model), or the sub-rows of a row (owner row), which
    ' also stand in the row's model right after the row and its earlier sub-rows.
    Public Class RowCollection
        Inherits Collection(Of Row)

        Private ReadOnly _model As TableModel
        Private ReadOnly _parent As Row

        Friend Sub New(model As TableModel, parent As Row)
            _model = model
            _parent = parent
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Row)
            MyBase.InsertItem(index, item)
            If _parent IsNot Nothing Then
                item.Parent = _parent
                If _parent.Model IsNot Nothing Then _parent.Model.Rows.Insert(_parent.Model.Rows.IndexOf(_parent) + Count, item)
            Else
                item.Model = _model
                For i = 0 To item.SubRows.Count - 1
                    Insert(index + 1 + i, item.SubRows(i))
                Next
                _model.Changed()
            End If
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If _model Is Nothing Then Return
            _model.Selections.Position = New CellPos With {.Row = -1}
            _model.Changed()
        End Sub
    End Class

    Public Class Selections
        Private ReadOnly _model As TableModel
        Friend Position As New CellPos With {.Row = -1}

        Friend Sub New(model As TableModel)
            _model = model
        End Sub

        Public Sub SelectCell(pos As CellPos)
            If pos.Row < 0 OrElse pos.Row >= _model.Rows.Count Then Return
            Dim oldRow As Integer = Position.Row
            Position = pos
            _model.Changed()
            If _model.Table IsNot Nothing Then _model.Table.OnSelectionChanged(New Events.SelectionEventArgs(_model, oldRow, pos.Row))
        End Sub

        ' The rows that hold a selected cell.
        Public ReadOnly Property SelectedItems As Row()
            Get
                If Position.Row < 0 OrElse Position.Row >= _model.Rows.Count Then Return New Row() {}
                Return {_model.Rows(Position.Row)}
            End Get
        End Property
    End Class

    Public Class TableModel
        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Selections As Selections
        Friend Table As Table

        Public Sub New()
            Rows = New RowCollection(Me, Nothing)
            Selections = New Selections(Me)
        End Sub

        Friend Sub Changed()
            If Table IsNot Nothing Then Table.Relayout()
        End Sub
    End Class

    Public Class Column
        Public Property Text As String
        Public Property Width As Integer

        Public Sub New(text As String, width As Integer)
            Me.Text = text
            Me.Width = width
        End Sub
    End Class

    Public Class ImageColumn
        Inherits Column

        Public Sub New(text As String, width As Integer)
            MyBase.New(text, width)
        End Sub
    End Class

    Public Class TextColumn
        Inherits Column

        Public Sub New(text As String, width As Integer)
            MyBase.New(text, width)
        End Sub
    End Class

    Public Class ColumnModel
        Public ReadOnly Property Columns As New List(Of Column)

        Public Sub New(columns As Column())
            Me.Columns.AddRange(columns)
        End Sub
    End Class

    Public Class DataSourceColumnBinder
    End Class

    Public Class Table
        Inherits ScrollableControl
        Implements ISupportInitialize

        Private _tableModel As TableModel
        Private _updating As Boolean
        Private _rowTops As New List(Of Integer)

        Public Event SelectionChanged As Events.SelectionEventHandler

        Public Property ColumnModel As ColumnModel
        Public Property DataMember As String
        Public Property DataSourceColumnBinder As DataSourceColumnBinder
        Public Property DragDropRenderer As Renderers.DragDropRenderer
        Public Property GridLinesContrainedToData As Boolean
        Public Property HeaderFont As Font
        Public Property BorderColor As Color
        Public Property UnfocusedBorderColor As Color

        Public Sub New()
            DoubleBuffered = True
            AutoScroll = True
            SetStyle(ControlStyles.Selectable, True)
            TableModel = New TableModel()
        End Sub

        Public Property TableModel As TableModel
            Get
                Return _tableModel
            End Get
            Set(value As TableModel)
                _tableModel = value
                If value IsNot Nothing Then value.Table = Me
                Relayout()
            End Set
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return If(_tableModel Is Nothing, 0, _tableModel.Rows.Count)
            End Get
        End Property

        ' Rows are neither laid out nor painted from BeginUpdate to EndUpdate.
        Public Sub BeginUpdate()
            _updating = True
        End Sub

        Public Sub EndUpdate()
            _updating = False
            Relayout()
        End Sub

        Public Sub Clear()
            If _tableModel IsNot Nothing Then _tableModel.Rows.Clear()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend Sub OnSelectionChanged(e As Events.SelectionEventArgs)
            EnsureVisible(e.NewSelectedIndicies(0))
            RaiseEvent SelectionChanged(Me, e)
        End Sub

        ' Left edge and width of each column; a row with fewer cells than columns lets its
        ' last cell span the columns that are left.
        Private Function CellBounds(row As Row, index As Integer, top As Integer, height As Integer) As Rectangle
            Dim widths As New List(Of Integer)
            If ColumnModel IsNot Nothing Then widths.AddRange(ColumnModel.Columns.Select(Function(c) c.Width))
            Dim left As Integer = 0
            For i = 0 To index - 1
                left += If(i < widths.Count, widths(i), 0)
            Next
            Dim width As Integer = If(index < widths.Count, widths(index), ClientSize.Width - left)
            If index = row.Cells.Count - 1 Then width = ClientSize.Width - left
            Return New Rectangle(left, top, Math.Max(width, 1), height)
        End Function

        Private Function CellFont(cell As Cell) As Font
            Return If(cell.Font, Font)
        End Function

        Private Function RowHeight(g As Graphics, row As Row) As Integer
            Dim height As Integer = 18
            For i = 0 To row.Cells.Count - 1
                Dim cell As Cell = row.Cells(i)
                If cell Is Nothing Then Continue For
                Dim width As Integer = CellBounds(row, i, 0, 0).Width - 4
                Dim size As SizeF = If(cell.WordWrap, g.MeasureString(cell.Text, CellFont(cell), Math.Max(width, 1)), g.MeasureString(cell.Text, CellFont(cell)))
                height = Math.Max(height, CInt(Math.Ceiling(size.Height)) + 6)
                If cell.Image IsNot Nothing Then height = Math.Max(height, cell.Image.Height + 4)
            Next
            Return height
        End Function

        Friend Sub Relayout()
            If _updating Then Return
            _rowTops.Clear()
            Dim top As Integer = 0
            If _tableModel IsNot Nothing Then
                Using g As Graphics = CreateGraphics()
                    For Each row As Row In _tableModel.Rows
                        _rowTops.Add(top)
                        top += RowHeight(g, row)
                    Next
                End Using
            End If
            _rowTops.Add(top)
            AutoScrollMinSize = New Size(0, top)
            Invalidate()
        End Sub

        Private Sub EnsureVisible(index As Integer)
            If index < 0 OrElse index + 1 >= _rowTops.Count Then Return
            Dim offset As Integer = -AutoScrollPosition.Y
            If _rowTops(index) < offset Then
                AutoScrollPosition = New Point(0, _rowTops(index))
            ElseIf _rowTops(index + 1) > offset + ClientSize.Height Then
                AutoScrollPosition = New Point(0, _rowTops(index + 1) - ClientSize.Height)
            End If
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Relayout()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _tableModel Is Nothing OrElse _updating Then Return
            Dim offset As Integer = AutoScrollPosition.Y
            For r = 0 To Math.Min(_tableModel.Rows.Count, _rowTops.Count - 1) - 1
                Dim row As Row = _tableModel.Rows(r)
                Dim top As Integer = _rowTops(r) + offset
                Dim height As Integer = _rowTops(r + 1) - _rowTops(r)
                If top > ClientSize.Height OrElse top + height < 0 Then Continue For
                For i = 0 To row.Cells.Count - 1
                    Dim cell As Cell = row.Cells(i)
                    If cell Is Nothing Then Continue For
                    Dim bounds As Rectangle = CellBounds(row, i, top, height)
                    Dim selected As Boolean = _tableModel.Selections.Position.Row = r AndAlso _tableModel.Selections.Position.Column = i
                    Dim back As Color = If(selected, SystemColors.Highlight, If(cell.BackColor.IsEmpty, BackColor, cell.BackColor))
                    Using b As New SolidBrush(back)
                        e.Graphics.FillRectangle(b, bounds)
                    End Using
                    Dim textLeft As Integer = bounds.Left + 2
                    If cell.Image IsNot Nothing Then
                        e.Graphics.DrawImage(cell.Image, bounds.Left + 2, bounds.Top + 2, cell.Image.Width, cell.Image.Height)
                        textLeft += cell.Image.Width + 2
                    End If
                    Using format As New StringFormat()
                        If Not cell.WordWrap Then format.FormatFlags = StringFormatFlags.NoWrap
                        Using b As New SolidBrush(If(selected, SystemColors.HighlightText, ForeColor))
                            e.Graphics.DrawString(cell.Text, CellFont(cell), b, New RectangleF(textLeft, bounds.Top + 3, bounds.Right - textLeft - 2, bounds.Height - 3), format)
                        End Using
                    End Using
                Next
                e.Graphics.DrawLine(Pens.LightGray, 0, top + height - 1, ClientSize.Width, top + height - 1)
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim y As Integer = e.Y - AutoScrollPosition.Y
            For r = 0 To _rowTops.Count - 2
                If y >= _rowTops(r) AndAlso y < _rowTops(r + 1) Then
                    ' A click selects the row's last cell whatever column was hit, unlike the real
                    ' table, which selects the clicked cell.
                    _tableModel.Selections.SelectCell(New CellPos With {.Row = r, .Column = Math.Max(0, _tableModel.Rows(r).Cells.Count - 1)})
                    Return
                End If
            Next
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return keyData = Keys.Up OrElse keyData = Keys.Down OrElse MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Only Up and Down move the selection here; the real table also moves between cells
            ' with Left and Right.
            If _tableModel Is Nothing OrElse (e.KeyCode <> Keys.Up AndAlso e.KeyCode <> Keys.Down) Then Return
            Dim target As Integer = _tableModel.Selections.Position.Row + If(e.KeyCode = Keys.Up, -1, 1)
            If target < 0 OrElse target >= _tableModel.Rows.Count Then Return
            _tableModel.Selections.SelectCell(New CellPos With {.Row = target, .Column = Math.Max(0, _tableModel.Rows(target).Cells.Count - 1)})
        End Sub
    End Class
End Namespace
