' Stand-in for ComponentOne C1.Win.C1FlexGrid.C1FlexGrid: a grid control holding its own cells.
' This file: the cell data, styles, selection and the methods the parts call.
' C1FlexGrid.Layout.vb: layout, scrolling and painting. C1FlexGrid.Edit.vb: editing, keyboard and mouse.

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _rows As RowCollection
        Private ReadOnly _cols As ColumnCollection
        Private ReadOnly _styles As CellStyleCollection
        Private ReadOnly _merged As CellRangeCollection
        Private ReadOnly _tree As GridTree
        Private _row As Integer = -1
        Private _col As Integer = -1
        Private _rowSel As Integer = -1
        Private _colSel As Integer = -1
        Private _updating As Integer
        Private _initializing As Boolean

        Private _allowEditing As Boolean = True
        Private _allowMerging As AllowMergingEnum = AllowMergingEnum.None
        Private _allowMergingFixed As AllowMergingEnum = AllowMergingEnum.Free
        Private _allowResizing As AllowResizingEnum = AllowResizingEnum.Columns
        Private _allowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        Private _allowDragging As AllowDraggingEnum = AllowDraggingEnum.Columns
        Private _autoResize As Boolean
        Private _borderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.Fixed3D
        Private _extendLastCol As Boolean
        Private _focusRect As FocusRectEnum = FocusRectEnum.Light
        Private _highLight As HighLightEnum = HighLightEnum.Always
        Private _keyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        Private _scrollBars As ScrollBars = ScrollBars.Both
        Private _selectionMode As SelectionModeEnum = SelectionModeEnum.Default
        Private _showButtons As ShowButtonsEnum = ShowButtonsEnum.WithFocus
        Private _dropMode As DropModeEnum = DropModeEnum.None
        Private _drawMode As DrawModeEnum = DrawModeEnum.Normal
        Private _comboList As String = ""
        Private _styleInfo As String = ""

        Public Sub New()
            _styles = New CellStyleCollection(Me)
            _rows = New RowCollection(Me)
            _cols = New ColumnCollection(Me)
            _merged = New CellRangeCollection(Me)
            _tree = New GridTree(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            _rows.Count = 50
            _rows.Fixed = 1
            _cols.Count = 10
            _cols.Fixed = 1
            BackColor = SystemColors.Window
            InitScrollBars()
            _row = 1 : _col = 1 : _rowSel = 1 : _colSel = 1
        End Sub

        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(240, 150)
            End Get
        End Property

#Region "ISupportInitialize"
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
            _updating += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            If _updating > 0 Then _updating -= 1
            LayoutChanged()
        End Sub
#End Region

#Region "collections"
        <Browsable(False)> Public ReadOnly Property Rows As RowCollection
            Get
                Return _rows
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property Cols As ColumnCollection
            Get
                Return _cols
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return _styles
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property MergedRanges As CellRangeCollection
            Get
                Return _merged
            End Get
        End Property

        <Browsable(False)> Public ReadOnly Property Tree As GridTree
            Get
                Return _tree
            End Get
        End Property

        ''' <summary>The node rows of the grid, in row order.</summary>
        <Browsable(False)> Public ReadOnly Property Nodes As Node()
            Get
                Return (From r As Global.C1.Win.C1FlexGrid.Row In _rows.List Where r._isNode Select r.Node).ToArray()
            End Get
        End Property
#End Region

#Region "settings"
        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property AllowMerging As AllowMergingEnum
            Get
                Return _allowMerging
            End Get
            Set(value As AllowMergingEnum)
                _allowMerging = value : Invalidate()
            End Set
        End Property

        Public Property AllowMergingFixed As AllowMergingEnum
            Get
                Return _allowMergingFixed
            End Get
            Set(value As AllowMergingEnum)
                _allowMergingFixed = value : Invalidate()
            End Set
        End Property

        Public Property AllowResizing As AllowResizingEnum
            Get
                Return _allowResizing
            End Get
            Set(value As AllowResizingEnum)
                _allowResizing = value
            End Set
        End Property

        Public Property AllowSorting As AllowSortingEnum
            Get
                Return _allowSorting
            End Get
            Set(value As AllowSortingEnum)
                _allowSorting = value
            End Set
        End Property

        Public Property AllowDragging As AllowDraggingEnum
            Get
                Return _allowDragging
            End Get
            Set(value As AllowDraggingEnum)
                _allowDragging = value
            End Set
        End Property

        Public Property AutoResize As Boolean
            Get
                Return _autoResize
            End Get
            Set(value As Boolean)
                _autoResize = value
            End Set
        End Property

        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return _borderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                _borderStyle = value : UpdateStyles() : LayoutChanged()
            End Set
        End Property

        Public Property ExtendLastCol As Boolean
            Get
                Return _extendLastCol
            End Get
            Set(value As Boolean)
                _extendLastCol = value : LayoutChanged()
            End Set
        End Property

        Public Property FocusRect As FocusRectEnum
            Get
                Return _focusRect
            End Get
            Set(value As FocusRectEnum)
                _focusRect = value : Invalidate()
            End Set
        End Property

        Public Property HighLight As HighLightEnum
            Get
                Return _highLight
            End Get
            Set(value As HighLightEnum)
                _highLight = value : Invalidate()
            End Set
        End Property

        Public Property KeyActionEnter As KeyActionEnum
            Get
                Return _keyActionEnter
            End Get
            Set(value As KeyActionEnum)
                _keyActionEnter = value
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return _scrollBars
            End Get
            Set(value As ScrollBars)
                _scrollBars = value : LayoutChanged()
            End Set
        End Property

        Public Property SelectionMode As SelectionModeEnum
            Get
                Return _selectionMode
            End Get
            Set(value As SelectionModeEnum)
                _selectionMode = value : Invalidate()
            End Set
        End Property

        Public Property ShowButtons As ShowButtonsEnum
            Get
                Return _showButtons
            End Get
            Set(value As ShowButtonsEnum)
                _showButtons = value : Invalidate()
            End Set
        End Property

        ''' <summary>Manual lets the control take drops (the form handles DragEnter/DragOver/DragDrop).</summary>
        Public Property DropMode As DropModeEnum
            Get
                Return _dropMode
            End Get
            Set(value As DropModeEnum)
                _dropMode = value
                AllowDrop = value <> DropModeEnum.None
            End Set
        End Property

        Public Property DrawMode As DrawModeEnum
            Get
                Return _drawMode
            End Get
            Set(value As DrawModeEnum)
                _drawMode = value : Invalidate()
            End Set
        End Property

        ''' <summary>Drop-down list offered by the editor for every cell ("a|b" a list, "|a|b" editable, "..." a button).</summary>
        Public Property ComboList As String
            Get
                Return _comboList
            End Get
            Set(value As String)
                _comboList = If(value, "")
            End Set
        End Property

        ''' <summary>The styles as the designer writes them: Name{Key:Value;...} blocks separated by tabs.</summary>
        Public Property StyleInfo As String
            Get
                ' This returns the string last assigned, not one rebuilt from the collection.
                ' Styles changed later through Styles or SetCellStyle are therefore missing from
                ' what is read back here. The ComponentOne property serializes the current state
                ' of the style collection.
                Return _styleInfo
            End Get
            Set(value As String)
                _styleInfo = If(value, "")
                _styles.Parse(_styleInfo)
                Invalidate()
            End Set
        End Property

        ''' <summary>Columns as the designer writes them: "count,fixed,0,0,0,dpi,Columns:" then index{Key:Value;...} blocks.</summary>
        Public Property ColumnInfo As String
            Get
                Dim sb As New System.Text.StringBuilder()
                ' Each column block gets only Width, Name, Caption and Visible. Format, DataType,
                ' TextAlign, ComboList and the other keys that ParseColumnInfo reads are dropped
                ' when the string is read back and assigned again. The ComponentOne property
                ' writes those column settings into the string as well.
                sb.AppendFormat("{0},{1},0,0,0,90,Columns:", _cols.Count, _cols.Fixed)
                For i As Integer = 0 To _cols.Count - 1
                    Dim c As Column = _cols(i)
                    sb.Append(i).Append("{")
                    If c.Width >= 0 Then sb.Append("Width:").Append(c.Width).Append(";")
                    If c.Name <> "" Then sb.Append("Name:""").Append(c.Name).Append(""";")
                    If c.HasCaption Then sb.Append("Caption:""").Append(c.Caption).Append(""";")
                    If Not c.Visible Then sb.Append("Visible:False;")
                    sb.Append("}").Append(vbTab)
                Next
                Return sb.ToString()
            End Get
            Set(value As String)
                ParseColumnInfo(value)
            End Set
        End Property

        Private Sub ParseColumnInfo(text As String)
            If String.IsNullOrEmpty(text) Then Return
            Dim head As String = text
            Dim body As String = ""
            Dim k As Integer = text.IndexOf("Columns:", StringComparison.OrdinalIgnoreCase)
            If k >= 0 Then head = text.Substring(0, k) : body = text.Substring(k + 8)
            Dim nums As String() = head.Split(","c)
            Dim n As Integer
            If nums.Length > 0 AndAlso Integer.TryParse(nums(0).Trim(), n) Then _cols.Count = n
            If nums.Length > 1 AndAlso Integer.TryParse(nums(1).Trim(), n) Then _cols.Fixed = n
            Dim pos As Integer = 0
            Do
                Dim open As Integer = body.IndexOf("{"c, pos)
                If open < 0 Then Exit Do
                Dim close As Integer = FindClose(body, open)
                If close < 0 Then Exit Do
                Dim idx As Integer
                If Integer.TryParse(body.Substring(pos, open - pos).Trim(ControlChars.Tab, " "c, ControlChars.Cr, ControlChars.Lf), idx) AndAlso idx >= 0 AndAlso idx < _cols.Count Then
                    ApplyColumnSettings(_cols(idx), body.Substring(open + 1, close - open - 1))
                End If
                pos = close + 1
            Loop
        End Sub

        Private Shared Function FindClose(s As String, open As Integer) As Integer
            Dim inQuote As Boolean = False
            For i As Integer = open + 1 To s.Length - 1
                If s(i) = """"c Then inQuote = Not inQuote
                If s(i) = "}"c AndAlso Not inQuote Then Return i
            Next
            Return -1
        End Function

        Private Sub ApplyColumnSettings(c As Column, body As String)
            ' Key:Value; pairs, values may be quoted.
            Dim i As Integer = 0
            While i < body.Length
                Dim colon As Integer = body.IndexOf(":"c, i)
                If colon < 0 Then Exit While
                Dim key As String = body.Substring(i, colon - i).Trim()
                Dim value As String
                Dim j As Integer = colon + 1
                If j < body.Length AndAlso body(j) = """"c Then
                    Dim q As Integer = body.IndexOf(""""c, j + 1)
                    If q < 0 Then q = body.Length
                    value = body.Substring(j + 1, q - j - 1)
                    i = body.IndexOf(";"c, q)
                    If i < 0 Then i = body.Length
                Else
                    Dim semi As Integer = body.IndexOf(";"c, j)
                    If semi < 0 Then semi = body.Length
                    value = body.Substring(j, semi - j).Trim()
                    i = semi
                End If
                i += 1
                Try
                    Select Case key.ToLowerInvariant()
                        Case "width" : c.Width = CInt(value)
                        Case "name" : c.Name = value
                        Case "caption" : c.Caption = value
                        Case "visible" : c.Visible = CBool(value)
                        Case "allowediting" : c.AllowEditing = CBool(value)
                        Case "allowsorting" : c.AllowSorting = CBool(value)
                        Case "allowmerging" : c.AllowMerging = CBool(value)
                        Case "textalign" : c.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), value, True), TextAlignEnum)
                        Case "textalignfixed" : c.TextAlignFixed = CType([Enum].Parse(GetType(TextAlignEnum), value, True), TextAlignEnum)
                        Case "format" : c.Format = value
                        Case "combolist" : c.ComboList = value
                        Case "editmask" : c.EditMask = value
                        Case "datatype" : c.DataType = Type.GetType(value, False, True)
                        Case "style" : c.StyleNew.ParseString(value)
                    End Select
                Catch
                End Try
            End While
        End Sub
#End Region

#Region "cell data"
        Private Function CellOf(row As Integer, col As Integer, create As Boolean) As CellData
            Return _rows(row).GetCell(_cols(col), create)
        End Function

        ''' <summary>The value of a cell (Nothing when empty).</summary>
        Default Public Property Item(row As Integer, col As Integer) As Object
            Get
                Return GetData(row, col)
            End Get
            Set(value As Object)
                SetData(row, col, value)
            End Set
        End Property

        Default Public Property Item(row As Integer, colName As String) As Object
            Get
                Return GetData(row, colName)
            End Get
            Set(value As Object)
                SetData(row, colName, value)
            End Set
        End Property

        ''' <summary>Cell text by row and column (007 calls it late-bound on its grids).</summary>
        <Browsable(False)> Public Property TextMatrix(row As Integer, col As Integer) As String
            Get
                Return GetDataDisplay(row, col)
            End Get
            Set(value As String)
                SetData(row, col, value)
            End Set
        End Property

        ''' <summary>Index of the column of that name, -1 when none (007, late-bound).</summary>
        Public Function ColIndex(colName As String) As Integer
            Return _cols.IndexOf(colName)
        End Function

        ''' <summary>Whether the row lies in the part of the grid in view (007, late-bound).</summary>
        Public Function RowIsVisible(row As Integer) As Boolean
            If row < 0 OrElse row >= _rows.Count OrElse Not RowIsShown(row) Then Return False
            If row < _rows.Fixed + _rows.Frozen Then Return True
            Return row >= TopRow AndAlso row <= BottomRow
        End Function

        Public Function GetData(row As Integer, col As Integer) As Object
            Dim d As CellData = CellOf(row, col, False)
            If d Is Nothing Then Return Nothing
            Return d.Data
        End Function

        Public Function GetData(row As Integer, colName As String) As Object
            Return GetData(row, ColIndexOf(colName))
        End Function

        Public Function SetData(row As Integer, col As Integer, value As Object) As Boolean
            Return SetData(row, col, value, True)
        End Function

        Public Function SetData(row As Integer, colName As String, value As Object) As Boolean
            Return SetData(row, ColIndexOf(colName), value, True)
        End Function

        ''' <summary>Stores a value, converted to the column's DataType where one is set and the value fits it.</summary>
        Public Function SetData(row As Integer, col As Integer, value As Object, coerce As Boolean) As Boolean
            Dim rr As Global.C1.Win.C1FlexGrid.Row = _rows(row)
            Dim cc As Column = _cols(col)
            ' Conversion goes through CoerceValue, which hands back the original value when the
            ' change of type throws. That value is stored anyway, and the method returns True on
            ' every call. The ComponentOne SetData instead returns False when the value cannot be
            ' coerced into the cell's data type.
            If coerce Then value = CoerceValue(value, CellDataType(row, col))
            If value Is DBNull.Value Then value = Nothing
            Dim d As CellData = rr.GetCell(cc, True)
            d.Data = value
            InvalidateCell(row, col)
            Return True
        End Function

        Friend Function CellDataType(row As Integer, col As Integer) As Type
            Dim s As CellStyle = GetCellStyle(row, col)
            If s IsNot Nothing AndAlso s.DataType IsNot Nothing Then Return s.DataType
            If row >= _rows.Fixed AndAlso col >= 0 Then
                If _cols(col).DataType IsNot Nothing Then Return _cols(col).DataType
                If _rows(row).DataType IsNot Nothing Then Return _rows(row).DataType
            End If
            Return Nothing
        End Function

        Private Shared Function CoerceValue(value As Object, t As Type) As Object
            If t Is Nothing OrElse value Is Nothing OrElse value Is DBNull.Value Then Return value
            If t.IsInstanceOfType(value) Then Return value
            If TypeOf value Is String AndAlso CStr(value).Trim() = "" AndAlso t IsNot GetType(String) Then Return Nothing
            Try
                If t Is GetType(Boolean) AndAlso TypeOf value Is String Then Return CBool(value)
                Return Convert.ChangeType(value, t, Globalization.CultureInfo.CurrentCulture)
            Catch
                Return value
            End Try
        End Function

        Private Function ColIndexOf(colName As String) As Integer
            Dim i As Integer = _cols.IndexOf(colName)
            If i < 0 Then Throw New IndexOutOfRangeException("Column '" & colName & "' not found.")
            Return i
        End Function

        ''' <summary>The cell's value as it is shown (Format applied).</summary>
        Public Function GetDataDisplay(row As Integer, col As Integer) As String
            Dim v As Object = GetData(row, col)
            If v Is Nothing Then Return ""
            Dim fmt As String = ""
            Dim s As CellStyle = GetCellStyle(row, col)
            If s IsNot Nothing Then fmt = s.Format
            If fmt = "" AndAlso row >= _rows.Fixed Then fmt = _cols(col).Format
            If fmt <> "" AndAlso TypeOf v Is IFormattable Then
                Try
                    Return CType(v, IFormattable).ToString(fmt, Nothing)
                Catch
                End Try
            End If
            If TypeOf v Is Boolean AndAlso CellDataType(row, col) Is GetType(Boolean) Then Return ""
            Return Convert.ToString(v)
        End Function

        Public Function GetUserData(row As Integer, col As Integer) As Object
            Dim d As CellData = CellOf(row, col, False)
            If d Is Nothing Then Return Nothing
            Return d.UserData
        End Function

        Public Sub SetUserData(row As Integer, col As Integer, value As Object)
            CellOf(row, col, True).UserData = value
        End Sub

        Public Function GetCellImage(row As Integer, col As Integer) As Image
            Dim d As CellData = CellOf(row, col, False)
            If d Is Nothing Then Return Nothing
            Return d.Image
        End Function

        Public Sub SetCellImage(row As Integer, col As Integer, newImage As Image)
            CellOf(row, col, True).Image = newImage
            InvalidateCell(row, col)
        End Sub

        ''' <summary>The cell's check box: the one set on it, or one for a Boolean cell.</summary>
        Public Function GetCellCheck(row As Integer, col As Integer) As CheckEnum
            Dim d As CellData = CellOf(row, col, False)
            If d IsNot Nothing AndAlso d.Check <> CheckEnum.None Then Return d.Check
            If CellDataType(row, col) Is GetType(Boolean) Then
                If d IsNot Nothing AndAlso d.Data IsNot Nothing AndAlso CBool(d.Data) Then Return CheckEnum.Checked
                Return CheckEnum.Unchecked
            End If
            Return CheckEnum.None
        End Function

        Public Sub SetCellCheck(row As Integer, col As Integer, check As CheckEnum)
            If CellDataType(row, col) Is GetType(Boolean) AndAlso (check = CheckEnum.Checked OrElse check = CheckEnum.Unchecked) Then
                SetData(row, col, check = CheckEnum.Checked)
                Dim d0 As CellData = CellOf(row, col, False)
                If d0 IsNot Nothing Then d0.Check = CheckEnum.None
                Return
            End If
            CellOf(row, col, True).Check = check
            InvalidateCell(row, col)
        End Sub

        Public Function GetCellStyle(row As Integer, col As Integer) As CellStyle
            Dim d As CellData = CellOf(row, col, False)
            If d Is Nothing Then Return Nothing
            Return d.Style
        End Function

        Public Sub SetCellStyle(row As Integer, col As Integer, newStyle As CellStyle)
            CellOf(row, col, True).Style = newStyle
            InvalidateCell(row, col)
        End Sub

        Public Sub SetCellStyle(row As Integer, col As Integer, styleName As String)
            SetCellStyle(row, col, _styles(styleName))
        End Sub

        ''' <summary>The style a cell is drawn with, all elements resolved (a copy).</summary>
        Public Function GetCellStyleDisplay(row As Integer, col As Integer) As CellStyle
            Dim disp As New CellStyle(Me, "", Nothing)
            Dim chain As New List(Of CellStyle)
            For Each s As CellStyle In StyleChain(row, col)
                If s IsNot Nothing Then chain.Add(s)
            Next
            For i As Integer = chain.Count - 1 To 0 Step -1
                Dim s As CellStyle = chain(i)
                ' A style brings the styles it is based on, short of Normal (already the weakest in the chain).
                Dim stack As New Stack(Of CellStyle)
                Dim p As CellStyle = s
                Do
                    stack.Push(p) : p = p.Parent
                Loop While p IsNot Nothing AndAlso p IsNot _styles.Normal
                While stack.Count > 0
                    disp.MergeWith(stack.Pop())
                End While
            Next
            If disp._font Is Nothing Then disp._font = Font
            ' The display style bears the name of the strongest named style the cell uses.
            For Each s As CellStyle In chain
                Dim p As CellStyle = s
                While p IsNot Nothing AndAlso p.Name = ""
                    p = p.Parent
                End While
                If p IsNot Nothing Then disp._name = p.Name : Exit For
            Next
            If row >= 0 AndAlso col >= 0 AndAlso row < _rows.Count AndAlso col < _cols.Count Then
                Dim fixedCell As Boolean = row < _rows.Fixed OrElse col < _cols.Fixed
                If Not disp._textAlign.HasValue OrElse Not CellHasOwnAlign(row, col) Then
                    If fixedCell AndAlso _cols(col).HasTextAlignFixed Then
                        disp._textAlign = _cols(col).TextAlignFixed
                    ElseIf Not fixedCell AndAlso _rows(row).HasTextAlign Then
                        disp._textAlign = _rows(row).TextAlign
                    ElseIf Not fixedCell AndAlso _cols(col).HasTextAlign Then
                        disp._textAlign = _cols(col).TextAlign
                    ElseIf fixedCell AndAlso _cols(col).HasTextAlign AndAlso Not _styles.Fixed._textAlign.HasValue Then
                        disp._textAlign = _cols(col).TextAlign
                    End If
                End If
            End If
            Return disp
        End Function

        Private Function CellHasOwnAlign(row As Integer, col As Integer) As Boolean
            Dim s As CellStyle = GetCellStyle(row, col)
            While s IsNot Nothing AndAlso s.Name = ""
                If s._textAlign.HasValue Then Return True
                s = s.Parent
            End While
            Return s IsNot Nothing AndAlso s.Name <> "Normal" AndAlso s.Name <> "Fixed" AndAlso s._textAlign.HasValue
        End Function

        ''' <summary>Styles that apply to a cell, the strongest first.</summary>
        Private Iterator Function StyleChain(row As Integer, col As Integer) As IEnumerable(Of CellStyle)
            If row >= 0 AndAlso col >= 0 AndAlso row < _rows.Count AndAlso col < _cols.Count Then
                Yield GetCellStyle(row, col)
                Dim fixedCell As Boolean = row < _rows.Fixed OrElse col < _cols.Fixed
                If fixedCell Then
                    Yield _styles.Fixed
                Else
                    Yield _rows(row).Style
                    Yield _cols(col).Style
                    If _rows.Frozen > 0 AndAlso row < _rows.Fixed + _rows.Frozen Then Yield _styles.Frozen
                    If _cols.Frozen > 0 AndAlso col < _cols.Fixed + _cols.Frozen Then Yield _styles.Frozen
                    If ((row - _rows.Fixed) Mod 2) = 1 Then Yield _styles.Alternate
                End If
            End If
            Yield _styles.Normal
        End Function

        Public Function GetCellRange(row As Integer, col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function

        Public Function GetCellRange(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

        ''' <summary>Cells of a range as text (tabs between columns, CR between rows), or fills the selection.</summary>
        <Browsable(False)> Public Property Clip As String
            Get
                Return Selection.Clip
            End Get
            Set(value As String)
                Selection.Clip = value
            End Set
        End Property

        Public Sub Clear()
            Clear(ClearFlags.Content Or ClearFlags.Style)
        End Sub

        Public Sub Clear(flags As ClearFlags)
            Clear(flags, 0, 0, _rows.Count - 1, _cols.Count - 1)
        End Sub

        Public Sub Clear(flags As ClearFlags, rg As CellRange)
            Clear(flags, rg.TopRow, rg.LeftCol, rg.BottomRow, rg.RightCol)
        End Sub

        Public Sub Clear(flags As ClearFlags, row As Integer, col As Integer)
            Clear(flags, row, col, row, col)
        End Sub

        Public Sub Clear(flags As ClearFlags, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            For r As Integer = Math.Max(0, Math.Min(row1, row2)) To Math.Min(_rows.Count - 1, Math.Max(row1, row2))
                For c As Integer = Math.Max(0, Math.Min(col1, col2)) To Math.Min(_cols.Count - 1, Math.Max(col1, col2))
                    Dim d As CellData = CellOf(r, c, False)
                    If d Is Nothing Then Continue For
                    If (flags And ClearFlags.Content) <> 0 Then d.Data = Nothing : d.Image = Nothing : d.Check = CheckEnum.None
                    If (flags And ClearFlags.Style) <> 0 Then d.Style = Nothing
                    If (flags And ClearFlags.UserData) <> 0 Then d.UserData = Nothing
                Next
            Next
            Invalidate()
        End Sub
#End Region

#Region "rows"
        ''' <summary>Adds a row at the end, filling its cells from column 0 with the tab-separated items.</summary>
        Public Function AddItem(item As String) As Global.C1.Win.C1FlexGrid.Row
            Return AddItem(item, _rows.Count)
        End Function

        Public Function AddItem(item As String, index As Integer) As Global.C1.Win.C1FlexGrid.Row
            Dim r As Global.C1.Win.C1FlexGrid.Row = _rows.Insert(index)
            Dim ri As Integer = r.Index
            If Not String.IsNullOrEmpty(item) Then
                Dim parts As String() = item.Split(ControlChars.Tab)
                For c As Integer = 0 To Math.Min(parts.Length, _cols.Count) - 1
                    SetData(ri, c, parts(c))
                Next
            End If
            Return r
        End Function

        Public Function AddItem(items As Object()) As Global.C1.Win.C1FlexGrid.Row
            Dim r As Global.C1.Win.C1FlexGrid.Row = _rows.Add()
            For c As Integer = 0 To Math.Min(items.Length, _cols.Count) - 1
                SetData(r.Index, c, items(c))
            Next
            Return r
        End Function

        Public Sub RemoveItem(index As Integer)
            _rows.Remove(index)
        End Sub

        ''' <summary>First row at or after rowStart whose cell in col holds the text (-1 when none).</summary>
        Public Function FindRow(strFind As String, rowStart As Integer, col As Integer, wrap As Boolean) As Integer
            Return FindRow(strFind, rowStart, col, False, True, wrap)
        End Function

        Public Function FindRow(objFind As Object, rowStart As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
            If _rows.Count = 0 OrElse col < 0 OrElse col >= _cols.Count Then Return -1
            Dim target As String = If(objFind Is Nothing, "", Convert.ToString(objFind))
            Dim cmp As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim start As Integer = Math.Max(0, rowStart)
            Dim total As Integer = _rows.Count - start
            If wrap Then total = _rows.Count
            For k As Integer = 0 To total - 1
                Dim r As Integer = start + k
                If r >= _rows.Count Then
                    If Not wrap Then Exit For
                    r -= _rows.Count
                    If r < _rows.Fixed Then Continue For
                End If
                Dim v As Object = GetData(r, col)
                If objFind IsNot Nothing AndAlso Not TypeOf objFind Is String AndAlso v IsNot Nothing AndAlso v.Equals(objFind) Then Return r
                Dim s As String = If(v Is Nothing, "", Convert.ToString(v))
                If fullMatch Then
                    If String.Equals(s, target, cmp) Then Return r
                Else
                    If s.StartsWith(target, cmp) Then Return r
                End If
            Next
            Return -1
        End Function

        ''' <summary>Sorts the scrollable rows by one column.</summary>
        Public Sub Sort(order As SortFlags, col As Integer)
            Sort(order, col, col)
        End Sub

        Public Sub Sort(order As SortFlags, col1 As Integer, col2 As Integer)
            Dim first As Integer = _rows.Fixed
            If _rows.Count - first < 2 Then Return
            Dim keep As Global.C1.Win.C1FlexGrid.Row = If(_row >= 0 AndAlso _row < _rows.Count, _rows(_row), Nothing)
            Dim part As List(Of Global.C1.Win.C1FlexGrid.Row) = _rows.List.GetRange(first, _rows.Count - first)
            Dim cols As New List(Of Integer)
            For c As Integer = Math.Min(col1, col2) To Math.Max(col1, col2)
                cols.Add(c)
            Next
            Dim keyed = part.Select(Function(r, i) New With {.Row = r, .Pos = i}).ToList()
            keyed.Sort(Function(a, b)
                           For Each c As Integer In cols
                               Dim flags As SortFlags = order
                               If (order And SortFlags.UseColSort) <> 0 Then flags = _cols(c).Sort
                               Dim res As Integer = CompareValues(a.Row.GetCell(_cols(c), False), b.Row.GetCell(_cols(c), False), flags)
                               If (flags And SortFlags.Descending) <> 0 Then res = -res
                               If res <> 0 Then Return res
                           Next
                           Return a.Pos.CompareTo(b.Pos)
                       End Function)
            For i As Integer = 0 To keyed.Count - 1
                _rows.List(first + i) = keyed(i).Row
            Next
            If keep IsNot Nothing Then _row = _rows.IndexOf(keep) : _rowSel = _row
            LayoutChanged()
        End Sub

        Private Shared Function CompareValues(a As CellData, b As CellData, flags As SortFlags) As Integer
            Dim va As Object = If(a Is Nothing, Nothing, a.Data)
            Dim vb As Object = If(b Is Nothing, Nothing, b.Data)
            If va Is Nothing AndAlso vb Is Nothing Then Return 0
            If va Is Nothing Then Return -1
            If vb Is Nothing Then Return 1
            If (flags And SortFlags.AsDisplayed) = 0 AndAlso va.GetType() Is vb.GetType() AndAlso TypeOf va Is IComparable Then
                Return CType(va, IComparable).CompareTo(vb)
            End If
            If IsNumeric(va) AndAlso IsNumeric(vb) AndAlso Not (TypeOf va Is String AndAlso TypeOf vb Is String) Then
                Return CDbl(va).CompareTo(CDbl(vb))
            End If
            Return String.Compare(CStr(va), CStr(vb), (flags And SortFlags.IgnoreCase) <> 0)
        End Function

        ''' <summary>A cursor past the last row moves onto it, or to -1 when no scrollable row is left.</summary>
        Friend Sub OnRowRemoved(r As Global.C1.Win.C1FlexGrid.Row)
            If _row >= _rows.Count Then _row = If(_rows.Count > _rows.Fixed, _rows.Count - 1, -1)
            If _rowSel >= _rows.Count Then _rowSel = If(_rows.Count > _rows.Fixed, _rows.Count - 1, -1)
        End Sub

        ''' <summary>The first scrollable rows a grid gets put the cursor on the first of them.</summary>
        Friend Sub OnRowAdded(countBefore As Integer)
            If countBefore <= _rows.Fixed AndAlso _rows.Count > _rows.Fixed Then _row = _rows.Fixed : _rowSel = _row
        End Sub

        Friend Sub OnColRemoved(c As Column)
            For Each r As Global.C1.Win.C1FlexGrid.Row In _rows.List
                r.Cells.Remove(c)
            Next
            If _col >= _cols.Count Then _col = If(_cols.Count > _cols.Fixed, _cols.Count - 1, -1)
            If _colSel >= _cols.Count Then _colSel = If(_cols.Count > _cols.Fixed, _cols.Count - 1, -1)
        End Sub
#End Region

#Region "selection"
        <Browsable(False)> Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                [Select](value, _col, value, _col, False)
            End Set
        End Property

        <Browsable(False)> Public Property Col As Integer
            Get
                Return _col
            End Get
            Set(value As Integer)
                [Select](_row, value, _row, value, False)
            End Set
        End Property

        <Browsable(False)> Public Property RowSel As Integer
            Get
                Return _rowSel
            End Get
            Set(value As Integer)
                [Select](_row, _col, value, _colSel, False)
            End Set
        End Property

        <Browsable(False)> Public Property ColSel As Integer
            Get
                Return _colSel
            End Get
            Set(value As Integer)
                [Select](_row, _col, _rowSel, value, False)
            End Set
        End Property

        <Browsable(False)> Public ReadOnly Property Selection As CellRange
            Get
                Dim r As Integer = _row, c As Integer = _col, r2 As Integer = _rowSel, c2 As Integer = _colSel
                If _selectionMode = SelectionModeEnum.Row OrElse _selectionMode = SelectionModeEnum.RowRange OrElse _selectionMode = SelectionModeEnum.ListBox Then
                    c = _cols.Fixed : c2 = _cols.Count - 1
                ElseIf _selectionMode = SelectionModeEnum.Column OrElse _selectionMode = SelectionModeEnum.ColumnRange Then
                    r = _rows.Fixed : r2 = _rows.Count - 1
                End If
                Return New CellRange(Me, r, c, r2, c2)
            End Get
        End Property

        Public Overloads Sub [Select](row As Integer, col As Integer)
            [Select](row, col, row, col, True)
        End Sub

        Public Overloads Sub [Select](row As Integer, col As Integer, show As Boolean)
            [Select](row, col, row, col, show)
        End Sub

        ''' <summary>Moves the cursor and selection, raising BeforeRowColChange (cancelable), then AfterRowColChange and RowColChange.</summary>
        Public Overloads Sub [Select](row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, show As Boolean)
            If row1 >= _rows.Count OrElse col1 >= _cols.Count Then Throw New ArgumentOutOfRangeException("row", "Row or column out of range.")
            row2 = Math.Min(row2, _rows.Count - 1) : col2 = Math.Min(col2, _cols.Count - 1)
            Dim cursorMoves As Boolean = row1 <> _row OrElse col1 <> _col
            Dim selMoves As Boolean = row2 <> _rowSel OrElse col2 <> _colSel
            If cursorMoves Then
                If IsEditing Then
                    If Not FinishEditing(False) Then Return
                End If
                Dim oldRange As CellRange = GetCellRange(_row, _col)
                Dim newRange As CellRange = GetCellRange(row1, col1)
                Dim e As New RangeEventArgs(oldRange, newRange)
                RaiseEvent BeforeRowColChange(Me, e)
                If e.Cancel Then Return
                _row = row1 : _col = col1 : _rowSel = row2 : _colSel = col2
                If show AndAlso _row >= 0 AndAlso _col >= 0 Then ShowCell(_row, _col)
                Invalidate()
                RaiseEvent AfterRowColChange(Me, New RangeEventArgs(oldRange, newRange))
                RaiseEvent RowColChange(Me, EventArgs.Empty)
            ElseIf selMoves Then
                _rowSel = row2 : _colSel = col2
                If show AndAlso _rowSel >= 0 AndAlso _colSel >= 0 Then ShowCell(_rowSel, _colSel)
                Invalidate()
            ElseIf show AndAlso _row >= 0 AndAlso _col >= 0 Then
                ShowCell(_row, _col)
            End If
        End Sub
#End Region

#Region "update"
        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
            If _updating = 0 Then LayoutChanged()
        End Sub
#End Region

#Region "events"
        Public Event StartEdit As RowColEventHandler
        Public Event SetupEditor As RowColEventHandler
        Public Event ValidateEdit As ValidateEditEventHandler
        Public Event AfterEdit As RowColEventHandler
        Public Event ChangeEdit As EventHandler
        Public Event KeyDownEdit As KeyEditEventHandler
        Public Event BeforeRowColChange As RangeEventHandler
        Public Event AfterRowColChange As RangeEventHandler
        Public Event RowColChange As EventHandler
        Public Event AfterScroll As RangeEventHandler
        Public Event BeforeSort As SortColEventHandler
        Public Event AfterSort As SortColEventHandler
        Public Event AfterResizeColumn As RowColEventHandler
        Public Event CellButtonClick As RowColEventHandler
        Public Event ComboDropDown As RowColEventHandler
        Public Event ComboCloseUp As RowColEventHandler
        Public Event OwnerDrawCell As OwnerDrawCellEventHandler

        Protected Overridable Sub OnStartEdit(e As RowColEventArgs)
            RaiseEvent StartEdit(Me, e)
        End Sub
        Protected Overridable Sub OnSetupEditor(e As RowColEventArgs)
            RaiseEvent SetupEditor(Me, e)
        End Sub
        Protected Overridable Sub OnValidateEdit(e As ValidateEditEventArgs)
            RaiseEvent ValidateEdit(Me, e)
        End Sub
        Protected Overridable Sub OnAfterEdit(e As RowColEventArgs)
            RaiseEvent AfterEdit(Me, e)
        End Sub
        Protected Overridable Sub OnChangeEdit(e As EventArgs)
            RaiseEvent ChangeEdit(Me, e)
        End Sub
        Protected Overridable Sub OnKeyDownEdit(e As KeyEditEventArgs)
            RaiseEvent KeyDownEdit(Me, e)
        End Sub
        Protected Overridable Sub OnAfterScroll(e As RangeEventArgs)
            RaiseEvent AfterScroll(Me, e)
        End Sub
        Protected Overridable Sub OnBeforeSort(e As SortColEventArgs)
            RaiseEvent BeforeSort(Me, e)
        End Sub
        Protected Overridable Sub OnAfterSort(e As SortColEventArgs)
            RaiseEvent AfterSort(Me, e)
        End Sub
        Protected Overridable Sub OnAfterResizeColumn(e As RowColEventArgs)
            RaiseEvent AfterResizeColumn(Me, e)
        End Sub
        Protected Overridable Sub OnCellButtonClick(e As RowColEventArgs)
            RaiseEvent CellButtonClick(Me, e)
        End Sub
        Protected Overridable Sub OnComboDropDown(e As RowColEventArgs)
            RaiseEvent ComboDropDown(Me, e)
        End Sub
        Protected Overridable Sub OnComboCloseUp(e As RowColEventArgs)
            RaiseEvent ComboCloseUp(Me, e)
        End Sub
        Protected Overridable Sub OnOwnerDrawCell(e As OwnerDrawCellEventArgs)
            RaiseEvent OwnerDrawCell(Me, e)
        End Sub
#End Region

    End Class

End Namespace
