' Stand-in for ComponentOne C1.C1Preview: the render objects (RenderText, RenderTable, RenderArea) and their
' layout into pages.
Namespace C1.C1Preview

    Public Class RenderObject
        Friend Document As C1PrintDocument
        Private ReadOnly _style As New Style()

        Public Property Height As Unit = Unit.Auto
        Public Property Width As Unit = Unit.Auto
        Public Property Name As String = ""
        Public Property Visibility As Boolean = True

        Public ReadOnly Property Style As Style
            Get
                Return _style
            End Get
        End Property

        ''' <summary>Height in points for a given width (own Height, or what the content needs).</summary>
        Friend Overridable Function MeasureHeight(ctx As LayoutContext, widthPt As Single) As Single
            If Not Height.IsAuto Then Return CSng(Height.Points)
            Return 0
        End Function

        Friend Function WidthPt(availablePt As Single) As Single
            If Width.IsAuto Then Return availablePt
            Return CSng(Width.PointsOf(availablePt))
        End Function

        ''' <summary>Places the object at the flow position, going on to new pages where needed.</summary>
        Friend Overridable Sub LayoutInto(ctx As LayoutContext)
            Dim w As Single = WidthPt(ctx.BodyWidth)
            Dim h As Single = MeasureHeight(ctx, w)
            If h > ctx.Remaining AndAlso Not ctx.AtPageTop Then ctx.NewPage()
            Draw(ctx, New RectangleF(ctx.BodyLeft, ctx.Y, w, h))
            ctx.Y += h
        End Sub

        ''' <summary>Draws the object into a rectangle of the current page.</summary>
        Friend Overridable Sub Draw(ctx As LayoutContext, rect As RectangleF)
            If _style.HasBackColor Then ctx.Page.Items.Add(New FillItem With {.Rect = rect, .Color = _style.BackColor})
        End Sub
    End Class

    Public Class RenderObjectCollection
        Implements IEnumerable(Of RenderObject)
        Private ReadOnly _owner As RenderObject
        Private ReadOnly _list As New List(Of RenderObject)

        Friend Sub New(owner As RenderObject)
            _owner = owner
        End Sub

        Public Function Add(ro As RenderObject) As Integer
            _list.Add(ro)
            If _owner IsNot Nothing AndAlso _owner.Document IsNot Nothing Then _owner.Document.Dirty = True
            If _owner IsNot Nothing Then ro.Style.Parent = _owner.Style
            Return _list.Count - 1
        End Function

        Public Sub Clear()
            _list.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of RenderObject) Implements IEnumerable(Of RenderObject).GetEnumerator
            Return _list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A container: its children are laid out one below the other.</summary>
    Public Class RenderArea
        Inherits RenderObject
        Private ReadOnly _children As RenderObjectCollection

        Public Sub New()
            _children = New RenderObjectCollection(Me)
        End Sub

        Public Sub New(doc As C1PrintDocument)
            Me.New()
            Document = doc
        End Sub

        Public ReadOnly Property Children As RenderObjectCollection
            Get
                Return _children
            End Get
        End Property

        Friend Overrides Sub LayoutInto(ctx As LayoutContext)
            For Each ro As RenderObject In _children
                If ro.Style.Parent Is Nothing Then ro.Style.Parent = Style
                If ro.Visibility Then ro.LayoutInto(ctx)
            Next
        End Sub

        Friend Overrides Function MeasureHeight(ctx As LayoutContext, widthPt As Single) As Single
            If Not Height.IsAuto Then Return CSng(Height.Points)
            Dim h As Single = 0
            For Each ro As RenderObject In _children
                If ro.Style.Parent Is Nothing Then ro.Style.Parent = Style
                h += ro.MeasureHeight(ctx, ro.WidthPt(widthPt))
            Next
            Return h
        End Function

        Friend Overrides Sub Draw(ctx As LayoutContext, rect As RectangleF)
            MyBase.Draw(ctx, rect)
            Dim y As Single = rect.Y
            For Each ro As RenderObject In _children
                Dim w As Single = ro.WidthPt(rect.Width)
                Dim h As Single = ro.MeasureHeight(ctx, w)
                ro.Draw(ctx, New RectangleF(rect.X, y, w, h))
                y += h
            Next
        End Sub
    End Class

    ''' <summary>A paragraph of text (page headers and footers may hold [PageNo] and [PageCount]).</summary>
    Public Class RenderText
        Inherits RenderObject

        Public Property Text As String = ""

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Sub New(doc As C1PrintDocument)
            Document = doc
        End Sub

        Public Sub New(doc As C1PrintDocument, text As String)
            Document = doc : Me.Text = text
        End Sub

        Public Sub New(doc As C1PrintDocument, text As String, textAlignHorz As AlignHorzEnum)
            Document = doc : Me.Text = text
            Style.TextAlignHorz = textAlignHorz
        End Sub

        Public Sub New(text As String, textAlignHorz As AlignHorzEnum)
            Me.Text = text
            Style.TextAlignHorz = textAlignHorz
        End Sub

        Public Sub New(text As String, style As Style)
            Me.Text = text
            Me.Style.Overlay(style)
        End Sub

        Friend Overrides Function MeasureHeight(ctx As LayoutContext, widthPt As Single) As Single
            If Not Height.IsAuto Then Return CSng(Height.Points)
            Dim pad As Single = CSng(Style.Padding.Top.Points + Style.Padding.Bottom.Points)
            Dim padW As Single = CSng(Style.Padding.Left.Points + Style.Padding.Right.Points)
            Return ctx.MeasureText(If(Text, ""), Style.Font, widthPt - padW, Style.WordWrap).Height + pad
        End Function

        Friend Overrides Sub Draw(ctx As LayoutContext, rect As RectangleF)
            MyBase.Draw(ctx, rect)
            Dim r As New RectangleF(rect.X + CSng(Style.Padding.Left.Points), rect.Y + CSng(Style.Padding.Top.Points),
                                    rect.Width - CSng(Style.Padding.Left.Points + Style.Padding.Right.Points),
                                    rect.Height - CSng(Style.Padding.Top.Points + Style.Padding.Bottom.Points))
            ctx.Page.Items.Add(New TextItem With {.Text = If(Text, ""), .Font = Style.Font, .Color = Style.TextColor, .Rect = r,
                               .AlignH = Style.TextAlignHorz, .AlignV = Style.TextAlignVert, .Wrap = Style.WordWrap})
        End Sub
    End Class

#Region "tables"
    Public Class TableVector
        Friend Table As RenderTable
        Private ReadOnly _style As New Style()

        Public Property Visible As Boolean = True

        Public ReadOnly Property Style As Style
            Get
                Return _style
            End Get
        End Property
    End Class

    Public Class TableRow
        Inherits TableVector
        Public Property Height As Unit = Unit.Auto
        ''' <summary>
        ''' CanSplit is only stored in this stub. A row is never divided between pages here: a row
        ''' taller than the space left is moved to a new page, and at a page top it is drawn whole.
        ''' In C1Preview a row that can split may continue on the next page.
        ''' </summary>
        Public Property CanSplit As Boolean = False
    End Class

    Public Class TableCol
        Inherits TableVector
        Public Property Width As Unit = Unit.Auto
    End Class

    Public Class TableRowCollection
        Private ReadOnly _table As RenderTable
        Friend ReadOnly List As New List(Of TableRow)

        Friend Sub New(table As RenderTable)
            _table = table
        End Sub

        Public Property Count As Integer
            Get
                Return List.Count
            End Get
            Set(value As Integer)
                While List.Count < value
                    List.Add(New TableRow With {.Table = _table})
                End While
                While List.Count > value
                    List.RemoveAt(List.Count - 1)
                    _table.RemoveRowCells(List.Count)
                End While
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As TableRow
            Get
                If index >= List.Count Then Count = index + 1
                Return List(index)
            End Get
        End Property

        ''' <summary>Inserts an empty row before the given one (the cells below move down).</summary>
        Public Sub Insert(index As Integer)
            Insert(index, 1)
        End Sub

        Public Sub Insert(index As Integer, count As Integer)
            For k As Integer = 1 To count
                List.Insert(Math.Min(index, List.Count), New TableRow With {.Table = _table})
                _table.ShiftRowCells(index, 1)
            Next
        End Sub
    End Class

    Public Class TableColCollection
        Private ReadOnly _table As RenderTable
        Friend ReadOnly List As New List(Of TableCol)

        Friend Sub New(table As RenderTable)
            _table = table
        End Sub

        Public Property Count As Integer
            Get
                Return List.Count
            End Get
            Set(value As Integer)
                While List.Count < value
                    List.Add(New TableCol With {.Table = _table})
                End While
                While List.Count > value
                    List.RemoveAt(List.Count - 1)
                End While
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As TableCol
            Get
                If index >= List.Count Then Count = index + 1
                Return List(index)
            End Get
        End Property
    End Class

    Public Class TableCell
        Friend Table As RenderTable
        Private ReadOnly _style As New Style()
        Private _spanRows As Integer = 1
        Private _spanCols As Integer = 1

        Public Property Text As String = ""

        Public ReadOnly Property Style As Style
            Get
                Return _style
            End Get
        End Property

        Public Property SpanRows As Integer
            Get
                Return _spanRows
            End Get
            Set(value As Integer)
                _spanRows = Math.Max(1, value)
            End Set
        End Property

        Public Property SpanCols As Integer
            Get
                Return _spanCols
            End Get
            Set(value As Integer)
                _spanCols = Math.Max(1, value)
            End Set
        End Property
    End Class

    Public Class TableCellCollection
        Private ReadOnly _table As RenderTable
        Friend ReadOnly Map As New Dictionary(Of Long, TableCell)

        Friend Sub New(table As RenderTable)
            _table = table
        End Sub

        Friend Shared Function Key(row As Integer, col As Integer) As Long
            Return CLng(row) * 100000L + col
        End Function

        ''' <summary>The cell; the table grows to hold it.</summary>
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As TableCell
            Get
                If row >= _table.Rows.Count Then _table.Rows.Count = row + 1
                If col >= _table.Cols.Count Then _table.Cols.Count = col + 1
                Dim c As TableCell = Nothing
                If Not Map.TryGetValue(Key(row, col), c) Then
                    c = New TableCell With {.Table = _table}
                    Map(Key(row, col)) = c
                End If
                Return c
            End Get
        End Property

        Friend Function Find(row As Integer, col As Integer) As TableCell
            Dim c As TableCell = Nothing
            Map.TryGetValue(Key(row, col), c)
            Return c
        End Function
    End Class

    Public Class TableVectorGroup
        Private ReadOnly _style As New Style()
        Friend ReadOnly Start As Integer
        Friend ReadOnly Count As Integer

        Friend Sub New(start As Integer, count As Integer)
            Me.Start = start : Me.Count = count
        End Sub

        Public Property PageHeader As Boolean
        ''' <summary>
        ''' This group CanSplit is likewise only stored in this stub, and layout does not read it.
        ''' In C1Preview it decides whether the group's rows may be spread over more than one page.
        ''' </summary>
        Public Property CanSplit As Boolean = True

        Public ReadOnly Property Style As Style
            Get
                Return _style
            End Get
        End Property

        Friend Function Contains(i As Integer) As Boolean
            Return i >= Start AndAlso i < Start + Count
        End Function
    End Class

    Public Class TableVectorGroupCollection
        Friend ReadOnly List As New List(Of TableVectorGroup)

        Default Public ReadOnly Property Item(start As Integer, count As Integer) As TableVectorGroup
            Get
                For Each g As TableVectorGroup In List
                    If g.Start = start AndAlso g.Count = count Then Return g
                Next
                Dim ng As New TableVectorGroup(start, count)
                List.Add(ng)
                Return ng
            End Get
        End Property
    End Class

    ''' <summary>A table: rows and columns of cells with spans, styles and grid lines; header rows repeat on each page.</summary>
    Public Class RenderTable
        Inherits RenderObject

        Private ReadOnly _rows As TableRowCollection
        Private ReadOnly _cols As TableColCollection
        Private ReadOnly _cells As TableCellCollection
        Private ReadOnly _rowGroups As New TableVectorGroupCollection()
        Private ReadOnly _cellStyle As New Style()

        ''' <summary>
        ''' SplitVertBehavior, SplitHorzBehavior and RowsSplitBehavior are only stored in this stub
        ''' and nothing reads them. LayoutInto always breaks between whole rows when the next row
        ''' does not fit, and never splits the table sideways, whatever these hold. In C1Preview
        ''' they decide how a table may be split over pages.
        ''' </summary>
        Public Property SplitVertBehavior As SplitBehaviorEnum = SplitBehaviorEnum.SplitIfNeeded
        Public Property SplitHorzBehavior As SplitBehaviorEnum = SplitBehaviorEnum.Never
        Public Property RowsSplitBehavior As SplitBehaviorEnum = SplitBehaviorEnum.Never
        Public Property RepeatGridLinesHorz As Boolean
        Public Property RowSizingMode As TableSizingModeEnum

        Public Sub New()
            _rows = New TableRowCollection(Me)
            _cols = New TableColCollection(Me)
            _cells = New TableCellCollection(Me)
        End Sub

        Public ReadOnly Property Rows As TableRowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Cols As TableColCollection
            Get
                Return _cols
            End Get
        End Property

        Public ReadOnly Property Cells As TableCellCollection
            Get
                Return _cells
            End Get
        End Property

        Public ReadOnly Property RowGroups As TableVectorGroupCollection
            Get
                Return _rowGroups
            End Get
        End Property

        ''' <summary>Style applied to every cell (padding, font, alignment).</summary>
        Public ReadOnly Property CellStyle As Style
            Get
                Return _cellStyle
            End Get
        End Property

        Friend Sub ShiftRowCells(fromRow As Integer, delta As Integer)
            Dim moved As New List(Of KeyValuePair(Of Long, TableCell))
            For Each kv As KeyValuePair(Of Long, TableCell) In _cells.Map.ToList()
                Dim r As Integer = CInt(kv.Key \ 100000L)
                If r >= fromRow Then
                    _cells.Map.Remove(kv.Key)
                    moved.Add(New KeyValuePair(Of Long, TableCell)(TableCellCollection.Key(r + delta, CInt(kv.Key Mod 100000L)), kv.Value))
                End If
            Next
            For Each kv As KeyValuePair(Of Long, TableCell) In moved
                _cells.Map(kv.Key) = kv.Value
            Next
        End Sub

        Friend Sub RemoveRowCells(row As Integer)
            For Each k As Long In _cells.Map.Keys.ToList()
                If k \ 100000L = row Then _cells.Map.Remove(k)
            Next
        End Sub

        ''' <summary>The style a cell is drawn with: table, cell style, column, groups, row and cell, the last strongest.</summary>
        Friend Function CellDisplayStyle(row As Integer, col As Integer) As Style
            Dim s As New Style(Style)
            s.Overlay(_cellStyle)
            If col < _cols.Count Then s.Overlay(_cols.List(col).Style)
            For Each g As TableVectorGroup In _rowGroups.List
                If g.Contains(row) Then s.Overlay(g.Style)
            Next
            If row < _rows.Count Then s.Overlay(_rows.List(row).Style)
            Dim c As TableCell = _cells.Find(row, col)
            If c IsNot Nothing Then s.Overlay(c.Style)
            Return s
        End Function

        Private Function ColWidths(availablePt As Single) As Single()
            Dim n As Integer = _cols.Count
            Dim w(n - 1) As Single
            Dim fixedSum As Single = 0
            Dim autoN As Integer = 0
            For i As Integer = 0 To n - 1
                Dim c As TableCol = _cols.List(i)
                If Not c.Visible Then
                    w(i) = 0
                ElseIf c.Width.IsAuto Then
                    w(i) = -1 : autoN += 1
                Else
                    w(i) = CSng(Math.Max(0, c.Width.PointsOf(availablePt)))
                    fixedSum += w(i)
                End If
            Next
            If autoN > 0 Then
                Dim eachW As Single = Math.Max(availablePt - fixedSum, 0) / autoN
                If eachW <= 0 Then eachW = availablePt / Math.Max(1, n)
                For i As Integer = 0 To n - 1
                    If w(i) < 0 Then w(i) = eachW
                Next
            End If
            ' Columns wider than the page in all are scaled down to fit it.
            Dim total As Single = w.Sum()
            If total > availablePt AndAlso total > 0 Then
                Dim f As Single = availablePt / total
                For i As Integer = 0 To n - 1
                    w(i) *= f
                Next
            End If
            Return w
        End Function

        Private Function CoveredBy(row As Integer, col As Integer) As Boolean
            For Each kv As KeyValuePair(Of Long, TableCell) In _cells.Map
                Dim c As TableCell = kv.Value
                If c.SpanRows = 1 AndAlso c.SpanCols = 1 Then Continue For
                Dim r0 As Integer = CInt(kv.Key \ 100000L), c0 As Integer = CInt(kv.Key Mod 100000L)
                If (r0 <> row OrElse c0 <> col) AndAlso row >= r0 AndAlso row < r0 + c.SpanRows AndAlso col >= c0 AndAlso col < c0 + c.SpanCols Then Return True
            Next
            Return False
        End Function

        Private Function RowHeights(ctx As LayoutContext, widths As Single()) As Single()
            Dim n As Integer = _rows.Count
            Dim h(n - 1) As Single
            For r As Integer = 0 To n - 1
                Dim row As TableRow = _rows.List(r)
                If Not row.Visible Then h(r) = 0 : Continue For
                If Not row.Height.IsAuto Then h(r) = CSng(Math.Max(0, row.Height.Points)) : Continue For
                Dim maxH As Single = 0
                For c As Integer = 0 To _cols.Count - 1
                    Dim cell As TableCell = _cells.Find(r, c)
                    Dim st As Style = CellDisplayStyle(r, c)
                    Dim padV As Single = CSng(st.Padding.Top.Points + st.Padding.Bottom.Points)
                    Dim text As String = If(cell Is Nothing, "", If(cell.Text, ""))
                    If cell IsNot Nothing AndAlso cell.SpanRows > 1 Then text = ""
                    Dim cw As Single = widths(c)
                    If cell IsNot Nothing Then
                        For k As Integer = 1 To cell.SpanCols - 1
                            If c + k < widths.Length Then cw += widths(c + k)
                        Next
                    End If
                    Dim th As Single = ctx.MeasureText(If(text = "", " ", text), st.Font, cw - CSng(st.Padding.Left.Points + st.Padding.Right.Points), st.WordWrap).Height
                    maxH = Math.Max(maxH, th + padV)
                Next
                h(r) = maxH
            Next
            ' Horizontal grid lines take room of their own below each row.
            Dim gl As LineDef = Style.GridLines.Horz
            If gl IsNot Nothing AndAlso gl.IsVisible Then
                For r As Integer = 0 To n - 1
                    If h(r) > 0 Then h(r) += CSng(gl.Width.Points)
                Next
            End If
            Return h
        End Function

        Friend Overrides Function MeasureHeight(ctx As LayoutContext, widthPt As Single) As Single
            If Not Height.IsAuto Then Return CSng(Height.Points)
            Return RowHeights(ctx, ColWidths(widthPt)).Sum()
        End Function

        Friend Overrides Sub LayoutInto(ctx As LayoutContext)
            Dim tableW As Single = WidthPt(ctx.BodyWidth)
            Dim widths As Single() = ColWidths(tableW)
            Dim heights As Single() = RowHeights(ctx, widths)
            Dim headerRows As New List(Of Integer)
            For Each g As TableVectorGroup In _rowGroups.List
                If g.PageHeader Then
                    For r As Integer = g.Start To Math.Min(_rows.Count - 1, g.Start + g.Count - 1)
                        If Not headerRows.Contains(r) Then headerRows.Add(r)
                    Next
                End If
            Next
            headerRows.Sort()
            Dim headerH As Single = headerRows.Sum(Function(r) heights(r))
            Dim firstOnPage As Boolean = True
            Dim bodyStart As Integer = 0
            ' Keep the header rows with at least one row below them.
            If headerRows.Count > 0 AndAlso Not ctx.AtPageTop Then
                Dim firstBody As Integer = Enumerable.Range(0, _rows.Count).FirstOrDefault(Function(r) Not headerRows.Contains(r) AndAlso heights(r) > 0)
                If headerH + If(firstBody < heights.Length, heights(firstBody), 0) > ctx.Remaining Then ctx.NewPage()
            End If
            Dim lastDrawn As Integer = -1
            For r As Integer = 0 To _rows.Count - 1
                Dim h As Single = heights(r)
                If h <= 0 Then Continue For
                Dim isHeader As Boolean = headerRows.Contains(r)
                If h > ctx.Remaining AndAlso Not ctx.AtPageTop Then
                    ctx.NewPage()
                    If Not isHeader AndAlso headerRows.Count > 0 AndAlso headerH + h <= ctx.Remaining Then
                        For Each hr As Integer In headerRows
                            If heights(hr) <= 0 Then Continue For
                            DrawRow(ctx, hr, widths, heights, True, False)
                            ctx.Y += heights(hr)
                        Next
                    End If
                End If
                DrawRow(ctx, r, widths, heights, ctx.AtPageTop OrElse r = 0, r = _rows.Count - 1)
                ctx.Y += h
                lastDrawn = r
            Next
        End Sub

        Private Sub DrawRow(ctx As LayoutContext, r As Integer, widths As Single(), heights As Single(), topOfPage As Boolean, lastRow As Boolean)
            Dim x As Single = ctx.BodyLeft
            Dim gl As GridLines = Style.GridLines
            For c As Integer = 0 To _cols.Count - 1
                Dim w As Single = widths(c)
                If CoveredBy(r, c) Then x += w : Continue For
                Dim cell As TableCell = _cells.Find(r, c)
                Dim cw As Single = w, ch As Single = heights(r)
                If cell IsNot Nothing Then
                    For k As Integer = 1 To cell.SpanCols - 1
                        If c + k < widths.Length Then cw += widths(c + k)
                    Next
                    For k As Integer = 1 To cell.SpanRows - 1
                        If r + k < heights.Length Then ch += heights(r + k)
                    Next
                End If
                If cw <= 0 Then Continue For
                Dim rect As New RectangleF(x, ctx.Y, cw, ch)
                Dim st As Style = CellDisplayStyle(r, c)
                If st.HasBackColor Then ctx.Page.Items.Add(New FillItem With {.Rect = rect, .Color = st.BackColor})
                If cell IsNot Nothing AndAlso Not String.IsNullOrEmpty(cell.Text) Then
                    Dim tr As New RectangleF(rect.X + CSng(st.Padding.Left.Points), rect.Y + CSng(st.Padding.Top.Points),
                                             rect.Width - CSng(st.Padding.Left.Points + st.Padding.Right.Points),
                                             rect.Height - CSng(st.Padding.Top.Points + st.Padding.Bottom.Points))
                    ctx.Page.Items.Add(New TextItem With {.Text = cell.Text, .Font = st.Font, .Color = st.TextColor, .Rect = tr,
                                       .AlignH = st.TextAlignHorz, .AlignV = st.TextAlignVert, .Wrap = st.WordWrap})
                End If
                ' Grid lines: outer edges use Top/Bottom/Left/Right, inner ones Horz/Vert.
                Dim lastCol As Boolean = c + If(cell Is Nothing, 1, cell.SpanCols) >= _cols.Count
                ctx.AddLine(If(topOfPage, gl.Top, gl.Horz), rect.Left, rect.Top, rect.Right, rect.Top)
                ctx.AddLine(If(lastRow OrElse r + If(cell Is Nothing, 1, cell.SpanRows) >= _rows.Count, gl.Bottom, gl.Horz), rect.Left, rect.Bottom, rect.Right, rect.Bottom)
                ctx.AddLine(If(c = 0, gl.Left, gl.Vert), rect.Left, rect.Top, rect.Left, rect.Bottom)
                ctx.AddLine(If(lastCol, gl.Right, gl.Vert), rect.Right, rect.Top, rect.Right, rect.Bottom)
                x += w
            Next
        End Sub

        Friend Overrides Sub Draw(ctx As LayoutContext, rect As RectangleF)
            ' Drawn in a fixed rectangle (inside an area): rows from the top, no page breaks.
            Dim save As Single = ctx.Y
            Dim saveLeft As Single = ctx.BodyLeftOverride
            ctx.Y = rect.Y
            ctx.BodyLeftOverride = rect.X
            Dim widths As Single() = ColWidths(rect.Width)
            Dim heights As Single() = RowHeights(ctx, widths)
            For r As Integer = 0 To _rows.Count - 1
                If heights(r) <= 0 Then Continue For
                DrawRow(ctx, r, widths, heights, r = 0, r = _rows.Count - 1)
                ctx.Y += heights(r)
            Next
            ctx.Y = save
            ctx.BodyLeftOverride = saveLeft
        End Sub
    End Class
#End Region

End Namespace
