' Stand-in for ComponentOne C1.Win.C1FlexGrid.C1FlexGrid: layout, scrolling, merging and painting.

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

        Private _layoutDirty As Boolean = True
        Private _rowTops As Integer() = New Integer() {}
        Private _rowShown As Boolean() = New Boolean() {}
        Private _colLefts As Integer() = New Integer() {}
        Private _totalHeight As Integer
        Private _totalWidth As Integer
        Private _scrollX As Integer
        Private _scrollY As Integer
        Private _vScroll As VScrollBar
        Private _hScroll As HScrollBar
        Private _inLayout As Boolean
        Private _scrollBarsDirty As Boolean = True

        Private Sub InitScrollBars()
            _vScroll = New VScrollBar() With {.Visible = False, .TabStop = False}
            _hScroll = New HScrollBar() With {.Visible = False, .TabStop = False}
            AddHandler _vScroll.Scroll, Sub(s, e) SetScroll(_scrollX, e.NewValue)
            AddHandler _hScroll.Scroll, Sub(s, e) SetScroll(e.NewValue, _scrollY)
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
        End Sub

        ''' <summary>Marks the row/column positions for recomputation and repaints.</summary>
        Friend Sub LayoutChanged()
            _layoutDirty = True
            _scrollBarsDirty = True
            If _updating = 0 Then Invalidate()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            LayoutChanged()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            LayoutChanged()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutChanged()
        End Sub

        Private Sub EnsureLayout()
            If Not _layoutDirty Then Return
            _layoutDirty = False
            Dim n As Integer = _rows.Count
            If _rowTops.Length <> n + 1 Then ReDim _rowTops(n) : ReDim _rowShown(Math.Max(0, n - 1))
            If _rowShown.Length <> n Then ReDim _rowShown(Math.Max(0, n - 1))
            ' Rows hidden under a collapsed node: every row after it until a node of the same or a lower level.
            Dim collapsedLevel As Integer = Integer.MaxValue
            Dim y As Integer = 0
            For i As Integer = 0 To n - 1
                Dim r As Global.C1.Win.C1FlexGrid.Row = _rows.List(i)
                Dim hidden As Boolean = False
                If r._isNode Then
                    If r._level <= collapsedLevel Then collapsedLevel = Integer.MaxValue
                    If collapsedLevel <> Integer.MaxValue Then hidden = True
                    If Not hidden AndAlso r._collapsed Then collapsedLevel = r._level
                ElseIf collapsedLevel <> Integer.MaxValue Then
                    hidden = True
                End If
                _rowShown(i) = r.Visible AndAlso Not hidden
                _rowTops(i) = y
                If _rowShown(i) Then y += r.HeightDisplay
            Next
            _rowTops(n) = y
            _totalHeight = y
            Dim m As Integer = _cols.Count
            If _colLefts.Length <> m + 1 Then ReDim _colLefts(m)
            Dim x As Integer = 0
            For i As Integer = 0 To m - 1
                _colLefts(i) = x
                If _cols.List(i).Visible Then x += _cols.List(i).WidthDisplay
            Next
            _colLefts(m) = x
            _totalWidth = x
        End Sub

        Friend Function RowTop(row As Integer) As Integer
            EnsureLayout()
            If row < 0 OrElse row >= _rowTops.Length Then Return 0
            Return _rowTops(row)
        End Function

        Friend Function ColLeft(col As Integer) As Integer
            EnsureLayout()
            If col < 0 OrElse col >= _colLefts.Length Then Return 0
            Return _colLefts(col)
        End Function

        Private Function RowIsShown(row As Integer) As Boolean
            EnsureLayout()
            Return row >= 0 AndAlso row < _rows.Count AndAlso _rowShown(row)
        End Function

        ''' <summary>Height of the fixed and frozen rows at the top.</summary>
        Private ReadOnly Property FixedHeight As Integer
            Get
                EnsureLayout()
                Return _rowTops(Math.Min(_rows.Count, _rows.Fixed + _rows.Frozen))
            End Get
        End Property

        Private ReadOnly Property FixedWidth As Integer
            Get
                EnsureLayout()
                Return _colLefts(Math.Min(_cols.Count, _cols.Fixed + _cols.Frozen))
            End Get
        End Property

        ''' <summary>The client area the cells are drawn in (without the scroll bars).</summary>
        Private Function CellArea() As Rectangle
            Dim w As Integer = ClientSize.Width
            Dim h As Integer = ClientSize.Height
            If _vScroll IsNot Nothing AndAlso _vScroll.Visible Then w -= _vScroll.Width
            If _hScroll IsNot Nothing AndAlso _hScroll.Visible Then h -= _hScroll.Height
            Return New Rectangle(0, 0, Math.Max(0, w), Math.Max(0, h))
        End Function

        Private Sub UpdateScrollBars()
            If _vScroll Is Nothing Then Return
            _inLayout = True
            _scrollBarsDirty = False
            Try
                EnsureLayout()
                Dim availW As Integer = ClientSize.Width
                Dim availH As Integer = ClientSize.Height
                Dim needV As Boolean = False, needH As Boolean = False
                For pass As Integer = 0 To 1
                    Dim w As Integer = availW - If(needV, SystemInformation.VerticalScrollBarWidth, 0)
                    Dim h As Integer = availH - If(needH, SystemInformation.HorizontalScrollBarHeight, 0)
                    needV = (_scrollBars And ScrollBars.Vertical) <> 0 AndAlso _totalHeight > h
                    needH = (_scrollBars And ScrollBars.Horizontal) <> 0 AndAlso _totalWidth > w AndAlso Not (_extendLastCol AndAlso _totalWidth <= w)
                Next
                Dim cw As Integer = availW - If(needV, SystemInformation.VerticalScrollBarWidth, 0)
                Dim ch As Integer = availH - If(needH, SystemInformation.HorizontalScrollBarHeight, 0)
                Dim scrollH As Integer = Math.Max(0, _totalHeight - FixedHeight)
                Dim viewH As Integer = Math.Max(1, ch - FixedHeight)
                Dim scrollW As Integer = Math.Max(0, _totalWidth - FixedWidth)
                Dim viewW As Integer = Math.Max(1, cw - FixedWidth)
                _vScroll.Visible = needV
                _hScroll.Visible = needH
                If needV Then
                    _vScroll.SetBounds(cw, 0, SystemInformation.VerticalScrollBarWidth, ch)
                    _vScroll.Minimum = 0
                    _vScroll.Maximum = Math.Max(0, scrollH - 1)
                    _vScroll.LargeChange = Math.Max(1, viewH)
                    _vScroll.SmallChange = Math.Max(1, _rows.DefaultSize)
                End If
                If needH Then
                    _hScroll.SetBounds(0, ch, cw, SystemInformation.HorizontalScrollBarHeight)
                    _hScroll.Minimum = 0
                    _hScroll.Maximum = Math.Max(0, scrollW - 1)
                    _hScroll.LargeChange = Math.Max(1, viewW)
                    _hScroll.SmallChange = Math.Max(1, _cols.DefaultSize \ 2)
                End If
                Dim maxY As Integer = Math.Max(0, scrollH - viewH)
                Dim maxX As Integer = Math.Max(0, scrollW - viewW)
                If Not needV Then maxY = 0
                If Not needH Then maxX = 0
                If _scrollY > maxY OrElse _scrollX > maxX Then SetScroll(Math.Min(_scrollX, maxX), Math.Min(_scrollY, maxY))
                If needV Then _vScroll.Value = Math.Min(_scrollY, _vScroll.Maximum)
                If needH Then _hScroll.Value = Math.Min(_scrollX, _hScroll.Maximum)
            Finally
                _inLayout = False
            End Try
        End Sub

        Private Sub SetScroll(x As Integer, y As Integer)
            x = Math.Max(0, x) : y = Math.Max(0, y)
            If x = _scrollX AndAlso y = _scrollY Then Return
            Dim oldRange As CellRange = GetCellRange(TopRow, LeftCol)
            _scrollX = x : _scrollY = y
            If _vScroll.Visible AndAlso _vScroll.Value <> Math.Min(y, _vScroll.Maximum) Then _vScroll.Value = Math.Min(y, _vScroll.Maximum)
            If _hScroll.Visible AndAlso _hScroll.Value <> Math.Min(x, _hScroll.Maximum) Then _hScroll.Value = Math.Min(x, _hScroll.Maximum)
            PositionEditor()
            Invalidate()
            OnAfterScroll(New RangeEventArgs(oldRange, GetCellRange(TopRow, LeftCol)))
        End Sub

        ''' <summary>Scroll offset, as the real grid gives it: zero or negative.</summary>
        <ComponentModel.Browsable(False)> Public Property ScrollPosition As Point
            Get
                Return New Point(-_scrollX, -_scrollY)
            End Get
            Set(value As Point)
                UpdateScrollBars()
                Dim maxX As Integer = If(_hScroll.Visible, Math.Max(0, _hScroll.Maximum - _hScroll.LargeChange + 1), 0)
                Dim maxY As Integer = If(_vScroll.Visible, Math.Max(0, _vScroll.Maximum - _vScroll.LargeChange + 1), 0)
                SetScroll(Math.Min(maxX, -value.X), Math.Min(maxY, -value.Y))
            End Set
        End Property

        ''' <summary>Cell rectangle in client coordinates (scrolled unless fixed or frozen).</summary>
        Public Function GetCellRect(row As Integer, col As Integer) As Rectangle
            Return GetCellRect(row, col, False)
        End Function

        Public Function GetCellRect(row As Integer, col As Integer, show As Boolean) As Rectangle
            If show Then ShowCell(row, col)
            EnsureLayout()
            Dim a As Rectangle = CellArea()
            Dim x As Integer = a.X + ColLeft(col)
            If col >= _cols.Fixed + _cols.Frozen Then x -= _scrollX
            Dim y As Integer = a.Y + RowTop(row)
            If row >= _rows.Fixed + _rows.Frozen Then y -= _scrollY
            Dim w As Integer = If(_cols(col).Visible, _cols(col).WidthDisplay, 0)
            If _extendLastCol AndAlso col = LastVisibleCol() Then w = Math.Max(w, a.Right - x)
            Dim h As Integer = If(RowIsShown(row), _rows(row).HeightDisplay, 0)
            Return New Rectangle(x, y, w, h)
        End Function

        Private Function LastVisibleCol() As Integer
            For c As Integer = _cols.Count - 1 To 0 Step -1
                If _cols(c).Visible AndAlso _cols(c).WidthDisplay > 0 Then Return c
            Next
            Return -1
        End Function

        ''' <summary>Scrolls so that the cell can be seen.</summary>
        Public Sub ShowCell(row As Integer, col As Integer)
            If _updating = 0 Then UpdateScrollBars() Else EnsureLayout()
            Dim a As Rectangle = CellArea()
            Dim x As Integer = _scrollX, y As Integer = _scrollY
            Dim viewH As Integer = a.Height - FixedHeight
            Dim viewW As Integer = a.Width - FixedWidth
            If row >= _rows.Fixed + _rows.Frozen AndAlso row < _rows.Count Then
                Dim top As Integer = RowTop(row) - FixedHeight
                Dim bottom As Integer = top + _rows(row).HeightDisplay
                If top < y Then
                    y = top
                ElseIf bottom > y + viewH Then
                    y = Math.Min(top, bottom - viewH)
                End If
            End If
            If col >= _cols.Fixed + _cols.Frozen AndAlso col < _cols.Count Then
                Dim left As Integer = ColLeft(col) - FixedWidth
                Dim right As Integer = left + _cols(col).WidthDisplay
                If left < x Then
                    x = left
                ElseIf right > x + viewW Then
                    x = Math.Min(left, right - viewW)
                End If
            End If
            If Not _vScroll.Visible Then y = 0
            If Not _hScroll.Visible Then x = 0
            SetScroll(x, y)
        End Sub

        ''' <summary>The first scrollable row at the top of the view.</summary>
        <ComponentModel.Browsable(False)> Public Property TopRow As Integer
            Get
                EnsureLayout()
                Dim first As Integer = _rows.Fixed + _rows.Frozen
                Dim target As Integer = FixedHeight + _scrollY
                For r As Integer = first To _rows.Count - 1
                    If _rowShown(r) AndAlso _rowTops(r) + _rows.List(r).HeightDisplay > target Then Return r
                Next
                Return Math.Min(first, _rows.Count - 1)
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= _rows.Count Then Return
                UpdateScrollBars()
                Dim y As Integer = RowTop(value) - FixedHeight
                If _vScroll.Visible Then y = Math.Min(y, Math.Max(0, _vScroll.Maximum - _vScroll.LargeChange + 1)) Else y = 0
                SetScroll(_scrollX, y)
            End Set
        End Property

        ''' <summary>The last row (even partly) in the view.</summary>
        <ComponentModel.Browsable(False)> Public ReadOnly Property BottomRow As Integer
            Get
                EnsureLayout()
                Dim a As Rectangle = CellArea()
                Dim limit As Integer = FixedHeight + _scrollY + (a.Height - FixedHeight)
                Dim last As Integer = TopRow
                For r As Integer = TopRow To _rows.Count - 1
                    If r < 0 Then Exit For
                    If _rowTops(r) >= limit Then Exit For
                    If _rowShown(r) Then last = r
                Next
                Return last
            End Get
        End Property

        <ComponentModel.Browsable(False)> Public Property LeftCol As Integer
            Get
                EnsureLayout()
                Dim first As Integer = _cols.Fixed + _cols.Frozen
                Dim target As Integer = FixedWidth + _scrollX
                For c As Integer = first To _cols.Count - 1
                    If _cols.List(c).Visible AndAlso _colLefts(c) + _cols.List(c).WidthDisplay > target Then Return c
                Next
                Return Math.Min(first, _cols.Count - 1)
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= _cols.Count Then Return
                UpdateScrollBars()
                Dim x As Integer = ColLeft(value) - FixedWidth
                If _hScroll.Visible Then x = Math.Min(x, Math.Max(0, _hScroll.Maximum - _hScroll.LargeChange + 1)) Else x = 0
                SetScroll(x, _scrollY)
            End Set
        End Property

        ''' <summary>Row under the point (client coordinates), or -1.</summary>
        Private Function RowAt(y As Integer) As Integer
            EnsureLayout()
            Dim a As Rectangle = CellArea()
            If y < a.Top OrElse y >= a.Bottom Then Return -1
            Dim cy As Integer = y - a.Top
            Dim fixedN As Integer = Math.Min(_rows.Count, _rows.Fixed + _rows.Frozen)
            If cy >= FixedHeight Then cy += _scrollY
            For r As Integer = 0 To _rows.Count - 1
                If r >= fixedN AndAlso cy < FixedHeight + _scrollY Then Continue For
                If _rowShown(r) AndAlso cy >= _rowTops(r) AndAlso cy < _rowTops(r) + _rows.List(r).HeightDisplay Then Return r
            Next
            Return -1
        End Function

        Private Function ColAt(x As Integer) As Integer
            EnsureLayout()
            Dim a As Rectangle = CellArea()
            If x < a.Left OrElse x >= a.Right Then Return -1
            Dim cx As Integer = x - a.Left
            Dim fixedN As Integer = Math.Min(_cols.Count, _cols.Fixed + _cols.Frozen)
            If cx >= FixedWidth Then cx += _scrollX
            Dim lastC As Integer = LastVisibleCol()
            For c As Integer = 0 To _cols.Count - 1
                If c >= fixedN AndAlso cx < FixedWidth + _scrollX Then Continue For
                If Not _cols.List(c).Visible Then Continue For
                If cx >= _colLefts(c) AndAlso (cx < _colLefts(c) + _cols.List(c).WidthDisplay OrElse (_extendLastCol AndAlso c = lastC)) Then Return c
            Next
            Return -1
        End Function

#Region "merging"
        ''' <summary>The merged range that holds the cell (the cell alone when it is not merged).</summary>
        Public Function GetMergedRange(row As Integer, col As Integer) As CellRange
            Return GetMergedRange(row, col, True)
        End Function

        ''' <summary>
        ''' The clip argument is ignored in this stub, so the range is never trimmed to the visible
        ''' area, while the library's clip option trims the merged range to the part of the grid on
        ''' screen.
        ''' </summary>
        Public Function GetMergedRange(row As Integer, col As Integer, clip As Boolean) As CellRange
            Dim fixedCell As Boolean = row < _rows.Fixed OrElse col < _cols.Fixed
            Dim mode As AllowMergingEnum = If(fixedCell, If(_allowMergingFixed = AllowMergingEnum.None, _allowMerging, _allowMergingFixed), _allowMerging)
            If _allowMerging = AllowMergingEnum.Custom OrElse mode = AllowMergingEnum.Custom Then
                Dim i As Integer = _merged.IndexOf(row, col)
                If i >= 0 Then
                    Dim m As CellRange = _merged(i)
                    Return New CellRange(Me, m.TopRow, m.LeftCol, Math.Min(m.BottomRow, _rows.Count - 1), Math.Min(m.RightCol, _cols.Count - 1))
                End If
                If mode = AllowMergingEnum.Custom Then Return GetCellRange(row, col)
            End If
            Select Case mode
                Case AllowMergingEnum.None, AllowMergingEnum.Spill, AllowMergingEnum.Nodes
                    Return GetCellRange(row, col)
                Case AllowMergingEnum.Fixed
                    If Not fixedCell Then Return GetCellRange(row, col)
            End Select
            Dim text As String = GetDataDisplay(row, col)
            If text = "" Then Return GetCellRange(row, col)
            Dim r1 As Integer = row, r2 As Integer = row, c1 As Integer = col, c2 As Integer = col
            ' Along the row (the row allows merging).
            If _rows(row).AllowMerging Then
                While c1 - 1 >= 0 AndAlso SameCell(row, c1 - 1, text, fixedCell) AndAlso RestrictOk(mode, row, c1 - 1, row, c1, True) : c1 -= 1 : End While
                While c2 + 1 < _cols.Count AndAlso SameCell(row, c2 + 1, text, fixedCell) AndAlso RestrictOk(mode, row, c2 + 1, row, c2, True) : c2 += 1 : End While
            End If
            If c1 = c2 AndAlso _cols(col).AllowMerging Then
                While r1 - 1 >= 0 AndAlso SameCell(r1 - 1, col, text, fixedCell) AndAlso RestrictOk(mode, r1 - 1, col, r1, col, False) : r1 -= 1 : End While
                While r2 + 1 < _rows.Count AndAlso SameCell(r2 + 1, col, text, fixedCell) AndAlso RestrictOk(mode, r2 + 1, col, r2, col, False) : r2 += 1 : End While
            End If
            Return New CellRange(Me, r1, c1, r2, c2)
        End Function

        Private Function SameCell(r As Integer, c As Integer, text As String, fixedCell As Boolean) As Boolean
            If (r < _rows.Fixed OrElse c < _cols.Fixed) <> fixedCell Then Return False
            Return GetDataDisplay(r, c) = text
        End Function

        ''' <summary>RestrictRows/Cols/All: a cell merges with its neighbour only where the cells before it (above or to the left) merge too.</summary>
        Private Function RestrictOk(mode As AllowMergingEnum, r As Integer, c As Integer, rOther As Integer, cOther As Integer, horizontal As Boolean) As Boolean
            Select Case mode
                Case AllowMergingEnum.RestrictCols, AllowMergingEnum.RestrictAll
                    If Not horizontal AndAlso c > 0 AndAlso c - 1 >= _cols.Fixed Then
                        If GetDataDisplay(r, c - 1) <> GetDataDisplay(rOther, c - 1) Then Return False
                    End If
                    If mode = AllowMergingEnum.RestrictAll AndAlso horizontal AndAlso r > 0 AndAlso r - 1 >= _rows.Fixed Then
                        If GetDataDisplay(r - 1, c) <> GetDataDisplay(r - 1, cOther) Then Return False
                    End If
                Case AllowMergingEnum.RestrictRows
                    If horizontal AndAlso r > 0 AndAlso r - 1 >= _rows.Fixed Then
                        If GetDataDisplay(r - 1, c) <> GetDataDisplay(r - 1, cOther) Then Return False
                    End If
            End Select
            Return True
        End Function
#End Region

#Region "painting"
        Friend Sub InvalidateCell(row As Integer, col As Integer)
            If _updating > 0 OrElse Not IsHandleCreated Then Return
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If _updating > 0 AndAlso Not _initializing Then
                ' Painting is held back between BeginUpdate and EndUpdate: keep the last picture.
                Return
            End If
            If _layoutDirty OrElse _scrollBarsDirty Then UpdateScrollBars()
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            Dim a As Rectangle = CellArea()
            Using bg As New SolidBrush(_styles.EmptyArea.BackColor)
                g.FillRectangle(bg, ClientRectangle)
            End Using
            If _vScroll.Visible AndAlso _hScroll.Visible Then
                g.FillRectangle(SystemBrushes.Control, _vScroll.Left, _hScroll.Top, _vScroll.Width, _hScroll.Height)
            End If
            Dim fixedRowsN As Integer = Math.Min(_rows.Count, _rows.Fixed + _rows.Frozen)
            Dim fixedColsN As Integer = Math.Min(_cols.Count, _cols.Fixed + _cols.Frozen)
            Dim fh As Integer = FixedHeight, fw As Integer = FixedWidth
            ' Scrollable part, then the fixed rows, the fixed columns and the corner, each clipped to its area.
            PaintArea(g, New Rectangle(a.X + fw, a.Y + fh, a.Width - fw, a.Height - fh), VisibleRows(fixedRowsN, _rows.Count - 1, a), VisibleCols(fixedColsN, _cols.Count - 1, a))
            PaintArea(g, New Rectangle(a.X + fw, a.Y, a.Width - fw, Math.Min(fh, a.Height)), Enumerable.Range(0, fixedRowsN), VisibleCols(fixedColsN, _cols.Count - 1, a))
            PaintArea(g, New Rectangle(a.X, a.Y + fh, Math.Min(fw, a.Width), a.Height - fh), VisibleRows(fixedRowsN, _rows.Count - 1, a), Enumerable.Range(0, fixedColsN))
            PaintArea(g, New Rectangle(a.X, a.Y, Math.Min(fw, a.Width), Math.Min(fh, a.Height)), Enumerable.Range(0, fixedRowsN), Enumerable.Range(0, fixedColsN))
            MyBase.OnPaint(e)
        End Sub

        Private Function VisibleRows(first As Integer, last As Integer, a As Rectangle) As IEnumerable(Of Integer)
            Dim list As New List(Of Integer)
            Dim top As Integer = FixedHeight + _scrollY
            Dim bottom As Integer = top + a.Height - FixedHeight
            For r As Integer = first To last
                If Not _rowShown(r) Then Continue For
                Dim t As Integer = _rowTops(r)
                If t >= bottom Then Exit For
                If t + _rows.List(r).HeightDisplay > top Then list.Add(r)
            Next
            Return list
        End Function

        Private Function VisibleCols(first As Integer, last As Integer, a As Rectangle) As IEnumerable(Of Integer)
            Dim list As New List(Of Integer)
            Dim left As Integer = FixedWidth + _scrollX
            Dim right As Integer = left + a.Width - FixedWidth
            Dim lastC As Integer = LastVisibleCol()
            For c As Integer = first To last
                If Not _cols.List(c).Visible Then Continue For
                Dim l As Integer = _colLefts(c)
                If l >= right Then Exit For
                If l + _cols.List(c).WidthDisplay > left OrElse (_extendLastCol AndAlso c = lastC) Then list.Add(c)
            Next
            Return list
        End Function

        Private Sub PaintArea(g As Graphics, clip As Rectangle, rows As IEnumerable(Of Integer), cols As IEnumerable(Of Integer))
            If clip.Width <= 0 OrElse clip.Height <= 0 Then Return
            Dim state As GraphicsState = g.Save()
            g.SetClip(clip)
            Dim done As New HashSet(Of String)
            Dim colList As List(Of Integer) = cols.ToList()
            For Each r As Integer In rows
                For Each c As Integer In colList
                    Dim rg As CellRange = GetMergedRange(r, c)
                    Dim rect As Rectangle
                    Dim r0 As Integer = r, c0 As Integer = c
                    If rg.IsSingleCell Then
                        rect = GetCellRect(r, c)
                    Else
                        Dim key As String = rg.ToString()
                        If done.Contains(key) Then Continue For
                        done.Add(key)
                        rect = Rectangle.Union(GetCellRect(rg.TopRow, rg.LeftCol), GetCellRect(rg.BottomRow, rg.RightCol))
                        r0 = rg.TopRow : c0 = rg.LeftCol
                    End If
                    If rect.Width <= 0 OrElse rect.Height <= 0 Then Continue For
                    PaintCell(g, r0, c0, rect, rg)
                Next
            Next
            g.Restore(state)
        End Sub

        Private Function IsHighlighted(row As Integer, col As Integer, rg As CellRange) As Boolean
            If row < _rows.Fixed OrElse col < _cols.Fixed Then Return False
            Select Case _highLight
                Case HighLightEnum.Never : Return False
                Case HighLightEnum.WithFocus : If Not ContainsFocus Then Return False
            End Select
            If _selectionMode = SelectionModeEnum.ListBox Then
                If _rows(row).Selected Then Return True
            End If
            If _row < 0 OrElse _col < 0 Then Return False
            Dim sel As CellRange = Selection
            For rr As Integer = rg.TopRow To rg.BottomRow
                For cc As Integer = rg.LeftCol To rg.RightCol
                    If sel.Contains(rr, cc) Then
                        ' The cursor cell of a cell range keeps its own colours (it shows the focus rectangle).
                        If (_selectionMode = SelectionModeEnum.Default OrElse _selectionMode = SelectionModeEnum.CellRange) AndAlso rr = _row AndAlso cc = _col AndAlso Not sel.IsSingleCell Then Continue For
                        Return True
                    End If
                Next
            Next
            Return False
        End Function

        Private Sub PaintCell(g As Graphics, row As Integer, col As Integer, rect As Rectangle, rg As CellRange)
            Dim st As CellStyle = GetCellStyleDisplay(row, col)
            If IsHighlighted(row, col, rg) Then
                st._backColor = _styles.Highlight.BackColor
                st._foreColor = _styles.Highlight.ForeColor
            End If
            Dim text As String = GetDataDisplay(row, col)
            If row < _rows.Fixed AndAlso text = "" AndAlso row = 0 AndAlso _cols(col).HasCaption Then text = _cols(col).Caption
            Dim img As Image = GetCellImage(row, col)
            If _drawMode = DrawModeEnum.OwnerDraw Then
                Dim e As New OwnerDrawCellEventArgs(Me, g, row, col, rect, st, text, img)
                OnOwnerDrawCell(e)
                If e.Handled Then Return
                st = If(e.Style, st) : text = e.Text : img = e.Image
            End If
            Try
                DrawCellContent(g, row, col, rect, st, text, img, DrawCellFlags.All)
            Catch ex As ArgumentException
                ' An image or font that can no longer be drawn (disposed) leaves the cell as far as it got.
            End Try
            If rg.Contains(_row, _col) AndAlso _focusRect <> FocusRectEnum.None AndAlso Focused AndAlso Not IsEditing AndAlso row >= _rows.Fixed AndAlso col >= _cols.Fixed Then
                Dim fr As Rectangle = rect : fr.Width -= 2 : fr.Height -= 2
                If fr.Width > 0 AndAlso fr.Height > 0 Then
                    If _focusRect = FocusRectEnum.Light Then
                        ControlPaint.DrawFocusRectangle(g, fr)
                    Else
                        Using p As New Pen(st.ForeColor, If(_focusRect = FocusRectEnum.Heavy, 2, 1))
                            g.DrawRectangle(p, fr)
                        End Using
                    End If
                End If
            End If
        End Sub

        ''' <summary>Draws a cell: background, border, tree glyph, check box, image and text.</summary>
        Friend Sub DrawCellContent(g As Graphics, row As Integer, col As Integer, rect As Rectangle, st As CellStyle, text As String, img As Image, flags As DrawCellFlags)
            If st Is Nothing Then st = GetCellStyleDisplay(row, col)
            Dim fixedCell As Boolean = row < _rows.Fixed OrElse col < _cols.Fixed
            If (flags And DrawCellFlags.Background) <> 0 Then
                Using b As New SolidBrush(st.BackColor)
                    g.FillRectangle(b, rect)
                End Using
            End If
            If (flags And DrawCellFlags.Border) <> 0 Then
                If fixedCell Then
                    ControlPaint.DrawBorder3D(g, rect, Border3DStyle.RaisedInner)
                    Using p As New Pen(st.Border.Color)
                        g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                        g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                    End Using
                ElseIf st.Border.Style <> BorderStyleEnum.None Then
                    Using p As New Pen(st.Border.Color, Math.Max(1, st.Border.Width))
                        If st.Border.Style = BorderStyleEnum.Dotted Then p.DashStyle = DashStyle.Dot
                        If st.Border.Direction <> BorderDirEnum.Horizontal Then g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                        If st.Border.Direction <> BorderDirEnum.Vertical Then g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                    End Using
                End If
            End If
            If (flags And DrawCellFlags.Content) = 0 Then Return
            Dim inner As Rectangle = Rectangle.Inflate(rect, -2, -1)
            inner.Width -= 1
            ' Tree: indent and node button.
            If row >= _rows.Fixed AndAlso col = TreeColumn() AndAlso _tree.Style <> TreeStyleFlags.None Then
                Dim level As Integer = NodeLevelOf(row)
                Dim indent As Integer = (level + 1) * _tree.Indent
                If (_tree.Style And TreeStyleFlags.Lines) <> 0 Then DrawTreeLines(g, row, level, rect)
                If (_tree.Style And TreeStyleFlags.Symbols) <> 0 AndAlso _rows(row)._isNode AndAlso HasChildren(row) Then
                    Dim br As Rectangle = NodeButtonRect(row, col, rect)
                    g.FillRectangle(Brushes.White, br)
                    g.DrawRectangle(Pens.Gray, br)
                    g.DrawLine(Pens.Black, br.Left + 2, br.Top + br.Height \ 2, br.Right - 2, br.Top + br.Height \ 2)
                    If _rows(row)._collapsed Then g.DrawLine(Pens.Black, br.Left + br.Width \ 2, br.Top + 2, br.Left + br.Width \ 2, br.Bottom - 2)
                End If
                inner.X += indent : inner.Width -= indent
            End If
            ' Check box.
            Dim chk As CheckEnum = GetCellCheck(row, col)
            If chk <> CheckEnum.None Then
                Dim cb As Rectangle = CheckBoxRect(row, col, inner, st)
                Dim bs As ButtonState = ButtonState.Flat
                Select Case chk
                    Case CheckEnum.Checked, CheckEnum.TSChecked : bs = bs Or ButtonState.Checked
                    Case CheckEnum.Grayed, CheckEnum.TSGrayed : bs = bs Or ButtonState.Checked Or ButtonState.Inactive
                End Select
                ControlPaint.DrawCheckBox(g, cb, bs)
                If (st.TextAlign = TextAlignEnum.CenterCenter OrElse st.TextAlign = TextAlignEnum.CenterTop OrElse st.TextAlign = TextAlignEnum.CenterBottom) AndAlso text = "" Then
                    inner = Rectangle.Empty
                Else
                    inner.X = cb.Right + 2 : inner.Width = Math.Max(0, rect.Right - 3 - inner.X)
                End If
            End If
            ' Image.
            If img IsNot Nothing AndAlso inner.Width > 0 Then
                Dim ir As Rectangle = AlignImage(img, inner, st.ImageAlign)
                g.DrawImage(img, ir)
                If st.ImageAlign <> ImageAlignEnum.Stretch AndAlso st.ImageAlign <> ImageAlignEnum.Scale AndAlso st.ImageAlign <> ImageAlignEnum.Tile AndAlso text <> "" Then
                    Select Case st.ImageAlign
                        Case ImageAlignEnum.LeftTop, ImageAlignEnum.LeftCenter, ImageAlignEnum.LeftBottom
                            inner.X = ir.Right + 2 : inner.Width = Math.Max(0, rect.Right - 3 - inner.X)
                        Case ImageAlignEnum.RightTop, ImageAlignEnum.RightCenter, ImageAlignEnum.RightBottom
                            inner.Width = Math.Max(0, ir.Left - 2 - inner.X)
                    End Select
                End If
            End If
            ' Combo/ellipsis button.
            If row >= _rows.Fixed AndAlso col >= _cols.Fixed AndAlso row = _row AndAlso col = _col AndAlso Not IsEditing AndAlso ShowsButton(row, col) Then
                Dim bw As Integer = Math.Min(16, rect.Width \ 2)
                Dim br As New Rectangle(rect.Right - bw - 1, rect.Top, bw, rect.Height - 1)
                If ComboListOf(row, col).EndsWith("...") Then
                    ControlPaint.DrawButton(g, br, ButtonState.Normal)
                    Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                        g.DrawString("...", Font, SystemBrushes.ControlText, br, sf)
                    End Using
                Else
                    ControlPaint.DrawComboButton(g, br, ButtonState.Normal)
                End If
                inner.Width = Math.Max(0, br.Left - inner.X)
            End If
            If text <> "" AndAlso inner.Width > 0 AndAlso inner.Height > 0 Then
                Dim align As TextAlignEnum = st.TextAlign
                If align >= TextAlignEnum.GeneralTop Then
                    Dim v As Object = GetDataForAlign(row, col)
                    Dim numeric As Boolean = v IsNot Nothing AndAlso Not TypeOf v Is String AndAlso IsNumeric(v)
                    Dim baseAlign As Integer = If(numeric, TextAlignEnum.RightTop, TextAlignEnum.LeftTop)
                    align = CType(baseAlign + (align - TextAlignEnum.GeneralTop), TextAlignEnum)
                End If
                Using sf As New StringFormat()
                    sf.HotkeyPrefix = Drawing.Text.HotkeyPrefix.None
                    Select Case align
                        Case TextAlignEnum.LeftTop, TextAlignEnum.CenterTop, TextAlignEnum.RightTop : sf.LineAlignment = StringAlignment.Near
                        Case TextAlignEnum.LeftBottom, TextAlignEnum.CenterBottom, TextAlignEnum.RightBottom : sf.LineAlignment = StringAlignment.Far
                        Case Else : sf.LineAlignment = StringAlignment.Center
                    End Select
                    Select Case align
                        Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom : sf.Alignment = StringAlignment.Center
                        Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom : sf.Alignment = StringAlignment.Far
                        Case Else : sf.Alignment = StringAlignment.Near
                    End Select
                    If Not (st.WordWrap OrElse text.Contains(vbLf) OrElse text.Contains(vbCr)) Then
                        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
                        sf.Trimming = If(_allowMerging = AllowMergingEnum.Spill, StringTrimming.None, StringTrimming.EllipsisCharacter)
                    End If
                    Dim fore As Color = st.ForeColor
                    If Not Enabled Then fore = SystemColors.GrayText
                    If st.TextEffect <> TextEffectEnum.Flat Then
                        Dim off As Rectangle = inner : off.Offset(1, 1)
                        Using b As New SolidBrush(If(st.TextEffect = TextEffectEnum.Raised, Color.White, SystemColors.ControlDark))
                            g.DrawString(text, st.Font, b, off, sf)
                        End Using
                    End If
                    Using b As New SolidBrush(fore)
                        g.DrawString(text, st.Font, b, inner, sf)
                    End Using
                End Using
            End If
        End Sub

        Private Function GetDataForAlign(row As Integer, col As Integer) As Object
            Return GetData(row, col)
        End Function

        Private Shared Function AlignImage(img As Image, r As Rectangle, align As ImageAlignEnum) As Rectangle
            Dim w As Integer = img.Width, h As Integer = img.Height
            Select Case align
                Case ImageAlignEnum.Stretch, ImageAlignEnum.Tile
                    Return r
                Case ImageAlignEnum.Scale
                    Dim f As Double = Math.Min(r.Width / Math.Max(1, w), r.Height / Math.Max(1, h))
                    w = CInt(w * f) : h = CInt(h * f)
                    Return New Rectangle(r.X + (r.Width - w) \ 2, r.Y + (r.Height - h) \ 2, w, h)
            End Select
            If h > r.Height Then
                w = CInt(w * r.Height / h) : h = r.Height
            End If
            Dim x As Integer, y As Integer
            Select Case align
                Case ImageAlignEnum.LeftTop, ImageAlignEnum.LeftCenter, ImageAlignEnum.LeftBottom : x = r.X
                Case ImageAlignEnum.RightTop, ImageAlignEnum.RightCenter, ImageAlignEnum.RightBottom : x = r.Right - w
                Case Else : x = r.X + (r.Width - w) \ 2
            End Select
            Select Case align
                Case ImageAlignEnum.LeftTop, ImageAlignEnum.CenterTop, ImageAlignEnum.RightTop : y = r.Y
                Case ImageAlignEnum.LeftBottom, ImageAlignEnum.CenterBottom, ImageAlignEnum.RightBottom : y = r.Bottom - h
                Case Else : y = r.Y + (r.Height - h) \ 2
            End Select
            Return New Rectangle(x, y, w, h)
        End Function

        Private Function CheckBoxRect(row As Integer, col As Integer) As Rectangle
            If row < 0 OrElse col < 0 OrElse GetCellCheck(row, col) = CheckEnum.None Then Return Rectangle.Empty
            Dim rect As Rectangle = GetCellRect(row, col)
            Dim inner As Rectangle = Rectangle.Inflate(rect, -2, -1)
            If col = TreeColumn() AndAlso _tree.Style <> TreeStyleFlags.None Then
                Dim indent As Integer = (NodeLevelOf(row) + 1) * _tree.Indent
                inner.X += indent : inner.Width -= indent
            End If
            Return CheckBoxRect(row, col, inner, GetCellStyleDisplay(row, col))
        End Function

        Private Function CheckBoxRect(row As Integer, col As Integer, inner As Rectangle, st As CellStyle) As Rectangle
            Dim s As Integer = Math.Min(13, Math.Max(0, inner.Height - 2))
            Dim x As Integer = inner.X
            Select Case st.TextAlign
                Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom
                    If GetDataDisplay(row, col) = "" Then x = inner.X + (inner.Width - s) \ 2
                Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom
                    If GetDataDisplay(row, col) = "" Then x = inner.Right - s
            End Select
            Return New Rectangle(x, inner.Y + (inner.Height - s) \ 2, s, s)
        End Function

        ''' <summary>The column showing the outline tree (-2 when Tree.Column is not set: no tree is drawn).</summary>
        Friend Function TreeColumn() As Integer
            If _tree.Column >= 0 Then Return _tree.Column
            Return -2
        End Function

        ''' <summary>A node's own level, one deeper under the node above, -1 above every node (no indent).</summary>
        Private Function NodeLevelOf(row As Integer) As Integer
            For r As Integer = row To 0 Step -1
                If _rows.List(r)._isNode Then Return If(r = row, _rows.List(r)._level, _rows.List(r)._level + 1)
            Next
            Return -1
        End Function

        ''' <summary>Dotted outline lines: to the row's own button or text, and down past it where a sibling follows.</summary>
        Private Sub DrawTreeLines(g As Graphics, row As Integer, level As Integer, rect As Rectangle)
            Using p As New Pen(_tree.LineColor) With {.DashStyle = DashStyle.Dot}
                Dim midY As Integer = rect.Top + rect.Height \ 2
                For k As Integer = 0 To level
                    Dim x As Integer = rect.X + 2 + k * _tree.Indent + _tree.Indent \ 2
                    Dim following As Boolean = HasLaterAtLevel(row, k)
                    If k = level Then
                        If k > 0 OrElse row > _rows.Fixed Then g.DrawLine(p, x, rect.Top, x, midY)
                        If following Then g.DrawLine(p, x, midY, x, rect.Bottom)
                        g.DrawLine(p, x, midY, x + _tree.Indent \ 2, midY)
                    ElseIf following Then
                        g.DrawLine(p, x, rect.Top, x, rect.Bottom)
                    End If
                Next
            End Using
        End Sub

        ''' <summary>Whether a later row sits at the level before the outline climbs above it.</summary>
        Private Function HasLaterAtLevel(row As Integer, level As Integer) As Boolean
            For r As Integer = row + 1 To _rows.Count - 1
                Dim l As Integer = NodeLevelOf(r)
                If l < level Then Return False
                If l = level Then Return True
            Next
            Return False
        End Function

        Private Function HasChildren(row As Integer) As Boolean
            If row + 1 >= _rows.Count Then Return False
            Dim nxt As Global.C1.Win.C1FlexGrid.Row = _rows.List(row + 1)
            Return Not nxt._isNode OrElse nxt._level > _rows.List(row)._level
        End Function

        Private Function NodeButtonRect(row As Integer, col As Integer) As Rectangle
            If row < _rows.Fixed OrElse row >= _rows.Count OrElse col <> TreeColumn() OrElse Not _rows(row)._isNode Then Return Rectangle.Empty
            If (_tree.Style And TreeStyleFlags.Symbols) = 0 Then Return Rectangle.Empty
            Return NodeButtonRect(row, col, GetCellRect(row, col))
        End Function

        Private Function NodeButtonRect(row As Integer, col As Integer, rect As Rectangle) As Rectangle
            Dim level As Integer = _rows(row)._level
            Dim s As Integer = 9
            Return New Rectangle(rect.X + 2 + level * _tree.Indent + (_tree.Indent - s) \ 2, rect.Y + (rect.Height - s) \ 2, s, s)
        End Function

        ''' <summary>The border is the window's own, outside the client area, as the real grid's is.</summary>
        Protected Overrides ReadOnly Property CreateParams As CreateParams
            Get
                Dim cp As CreateParams = MyBase.CreateParams
                Select Case _borderStyle
                    Case Util.BaseControls.BorderStyleEnum.None
                    Case Util.BaseControls.BorderStyleEnum.Fixed3D : cp.ExStyle = cp.ExStyle Or &H200 ' WS_EX_CLIENTEDGE
                    Case Else : cp.Style = cp.Style Or &H800000 ' WS_BORDER
                End Select
                Return cp
            End Get
        End Property
#End Region

#Region "auto size"
        Public Sub AutoSizeCol(col As Integer)
            AutoSizeCol(col, 0)
        End Sub

        Public Sub AutoSizeCol(col As Integer, extraSpace As Integer)
            AutoSizeCols(0, col, _rows.Count - 1, col, extraSpace, AutoSizeFlags.None)
        End Sub

        Public Sub AutoSizeCols(col1 As Integer, col2 As Integer, extraSpace As Integer)
            AutoSizeCols(0, col1, _rows.Count - 1, col2, extraSpace, AutoSizeFlags.None)
        End Sub

        ''' <summary>
        ''' Of the flags, only IgnoreHidden has any effect in this stub; the library also honours
        ''' its other AutoSizeFlags values, which are ignored here.
        ''' </summary>
        Public Sub AutoSizeCols(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, extraSpace As Integer, flags As AutoSizeFlags)
            Using g As Graphics = CreateGraphics()
                For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                    Dim w As Integer = 0
                    For r As Integer = Math.Max(0, row1) To Math.Min(row2, _rows.Count - 1)
                        If (flags And AutoSizeFlags.IgnoreHidden) <> 0 AndAlso Not _rows(r).Visible Then Continue For
                        Dim t As String = GetDataDisplay(r, c)
                        If t = "" AndAlso r = 0 AndAlso _cols(c).HasCaption Then t = _cols(c).Caption
                        If t = "" Then Continue For
                        Dim st As CellStyle = GetCellStyleDisplay(r, c)
                        Dim sz As Size = TextRenderer.MeasureText(g, t, st.Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPrefix)
                        Dim cw As Integer = sz.Width + 6
                        If GetCellImage(r, c) IsNot Nothing Then cw += GetCellImage(r, c).Width + 2
                        If GetCellCheck(r, c) <> CheckEnum.None Then cw += 15
                        w = Math.Max(w, cw)
                    Next
                    If w > 0 Then
                        w += extraSpace
                        If _cols.MaxSize > 0 Then w = Math.Min(w, _cols.MaxSize)
                        If _cols.MinSize > 0 Then w = Math.Max(w, _cols.MinSize)
                        _cols(c).Width = w
                    End If
                Next
            End Using
        End Sub

        Public Sub AutoSizeRow(row As Integer)
            AutoSizeRows(row, 0, row, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        Public Sub AutoSizeRows()
            AutoSizeRows(0, 0, _rows.Count - 1, _cols.Count - 1, 0, AutoSizeFlags.None)
        End Sub

        ''' <summary>
        ''' As with AutoSizeCols, only IgnoreHidden is looked at here; any other AutoSizeFlags value
        ''' passed in has no effect in this stub, unlike in the library.
        ''' </summary>
        Public Sub AutoSizeRows(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, extraSpace As Integer, flags As AutoSizeFlags)
            Using g As Graphics = CreateGraphics()
                For r As Integer = Math.Max(0, row1) To Math.Min(row2, _rows.Count - 1)
                    Dim h As Integer = 0
                    For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                        If (flags And AutoSizeFlags.IgnoreHidden) <> 0 AndAlso Not _cols(c).Visible Then Continue For
                        Dim t As String = GetDataDisplay(r, c)
                        If t = "" Then Continue For
                        Dim st As CellStyle = GetCellStyleDisplay(r, c)
                        Dim tf As TextFormatFlags = TextFormatFlags.NoPrefix
                        Dim width As Integer = Integer.MaxValue
                        If st.WordWrap Then tf = tf Or TextFormatFlags.WordBreak : width = Math.Max(1, _cols(c).WidthDisplay - 6)
                        Dim sz As Size = TextRenderer.MeasureText(g, t, st.Font, New Size(width, Integer.MaxValue), tf)
                        h = Math.Max(h, sz.Height + 4)
                    Next
                    If h > 0 Then _rows(r).Height = Math.Max(h + extraSpace, If(_rows.MinSize > 0, _rows.MinSize, 0))
                Next
            End Using
        End Sub
#End Region

    End Class

End Namespace
