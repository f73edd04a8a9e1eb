' Stand-in for ComponentOne C1.Win.C1FlexGrid: RowCol, Row, Column, Node, GridTree and the Rows/Cols collections.
' Each Row keeps its own cells (keyed by Column), so moving, inserting and removing rows or columns keeps the data.
Namespace C1.Win.C1FlexGrid

    ''' <summary>What one cell holds.</summary>
    Friend Class CellData
        Public Data As Object
        Public Style As CellStyle
        Public Image As Image
        Public Check As CheckEnum
        Public UserData As Object
    End Class

    ''' <summary>Common part of Row and Column.</summary>
    Public MustInherit Class RowCol
        ''' <summary>
        ''' Unlike the real RowCol, this stub has no DataMap, ImageMap or ImageAlign properties.
        ''' </summary>
        Friend Grid As C1FlexGrid
        Private _visible As Boolean = True
        Private _userData As Object
        Private _allowMerging As Boolean
        Private _allowEditing As Boolean = True
        Private _style As CellStyle
        Private _selected As Boolean
        Private _textAlign As TextAlignEnum?
        Private _dataType As Type
        Private _format As String
        Private _comboList As String
        Private _editMask As String
        Private _caption As String
        Private _name As String

        Friend Sub New(grid As C1FlexGrid)
            Me.Grid = grid
        End Sub

        Public MustOverride ReadOnly Property Index As Integer
        Public MustOverride Sub Move(indexNew As Integer)

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.LayoutChanged()
        End Sub

        Public Overridable Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible <> value Then _visible = value : Changed()
            End Set
        End Property

        Public Property UserData As Object
            Get
                Return _userData
            End Get
            Set(value As Object)
                _userData = value
            End Set
        End Property

        Public Property AllowMerging As Boolean
            Get
                Return _allowMerging
            End Get
            Set(value As Boolean)
                _allowMerging = value : Changed()
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
            End Set
        End Property

        Public Property Style As CellStyle
            Get
                Return _style
            End Get
            Set(value As CellStyle)
                _style = value : Changed()
            End Set
        End Property

        ''' <summary>The row's or column's own style, created when first asked for.</summary>
        Public ReadOnly Property StyleNew As CellStyle
            Get
                If _style Is Nothing Then _style = New CellStyle(Grid, "", Grid.Styles.Normal)
                Return _style
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value : Changed()
            End Set
        End Property

        Friend ReadOnly Property HasTextAlign As Boolean
            Get
                Return _textAlign.HasValue
            End Get
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                Return If(_textAlign, TextAlignEnum.GeneralCenter)
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value : Changed()
            End Set
        End Property

        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(value As Type)
                _dataType = value : Changed()
            End Set
        End Property

        Public Property Format As String
            Get
                Return If(_format, "")
            End Get
            Set(value As String)
                _format = value : Changed()
            End Set
        End Property

        Public Property ComboList As String
            Get
                Return If(_comboList, "")
            End Get
            Set(value As String)
                _comboList = value
            End Set
        End Property

        Public Property EditMask As String
            Get
                Return If(_editMask, "")
            End Get
            Set(value As String)
                _editMask = value
            End Set
        End Property

        ''' <summary>The text of the first fixed row (of a column) or first fixed column (of a row), as in the real grid.</summary>
        Public Property Caption As String
            Get
                Dim v As Object = CaptionCell(False)
                If v IsNot Nothing Then Return Convert.ToString(v)
                Return If(_caption, "")
            End Get
            Set(value As String)
                _caption = value
                CaptionCell(True, value)
                Changed()
            End Set
        End Property

        Private Function CaptionCell(write As Boolean, Optional value As String = Nothing) As Object
            If Grid Is Nothing OrElse Index < 0 Then Return Nothing
            If TypeOf Me Is Column Then
                If Grid.Rows.Count = 0 OrElse Grid.Rows.Fixed = 0 Then Return Nothing
                If write Then Grid.SetData(0, Index, value) : Return Nothing
                Return Grid.GetData(0, Index)
            Else
                If Grid.Cols.Count = 0 OrElse Grid.Cols.Fixed = 0 Then Return Nothing
                If write Then Grid.SetData(Index, 0, value) : Return Nothing
                Return Grid.GetData(Index, 0)
            End If
        End Function

        Public Property Name As String
            Get
                Return If(_name, "")
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Friend ReadOnly Property HasCaption As Boolean
            Get
                Return _caption IsNot Nothing
            End Get
        End Property
    End Class

    Public Class Row
        Inherits RowCol

        Friend ReadOnly Cells As New Dictionary(Of Column, CellData)
        Private _height As Integer = -1
        Friend _isNode As Boolean
        Friend _level As Integer
        Friend _collapsed As Boolean
        Private _node As Node

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid)
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return Grid.Rows.IndexOf(Me)
            End Get
        End Property

        Public Property Height As Integer
            Get
                Return _height
            End Get
            Set(value As Integer)
                _height = value : Changed()
            End Set
        End Property

        Public Property HeightDisplay As Integer
            Get
                If _height < 0 Then Return Grid.Rows.DefaultSize
                Return _height
            End Get
            Set(value As Integer)
                Height = value
            End Set
        End Property

        ''' <summary>Offset of the row from the top of the grid's contents (unscrolled).</summary>
        Public ReadOnly Property Top As Integer
            Get
                Return Grid.RowTop(Index)
            End Get
        End Property

        Public Property IsNode As Boolean
            Get
                Return _isNode
            End Get
            Set(value As Boolean)
                _isNode = value : Changed()
            End Set
        End Property

        ''' <summary>The row's node; for a row that is not a node, the node that holds it (the nearest node above).</summary>
        Public ReadOnly Property Node As Node
            Get
                If Not _isNode Then
                    For i As Integer = Index - 1 To 0 Step -1
                        If Grid.Rows(i).IsNode Then Return Grid.Rows(i).Node
                    Next
                    Return Nothing
                End If
                If _node Is Nothing Then _node = New Node(Me)
                Return _node
            End Get
        End Property

        Default Public Property Item(col As Integer) As Object
            Get
                Return Grid(Index, col)
            End Get
            Set(value As Object)
                Grid(Index, col) = value
            End Set
        End Property

        Default Public Property Item(colName As String) As Object
            Get
                Return Grid(Index, colName)
            End Get
            Set(value As Object)
                Grid(Index, colName) = value
            End Set
        End Property

        Public Overrides Sub Move(indexNew As Integer)
            Grid.Rows.Move(Index, indexNew)
        End Sub

        Friend Function GetCell(col As Column, create As Boolean) As CellData
            Dim d As CellData = Nothing
            If Not Cells.TryGetValue(col, d) AndAlso create Then
                d = New CellData()
                Cells(col) = d
            End If
            Return d
        End Function
    End Class

    Public Class Column
        Inherits RowCol

        Private _width As Integer = -1
        Private _textAlignFixed As TextAlignEnum?
        Private _sort As SortFlags = SortFlags.None
        Private _allowSorting As Boolean = True
        Private _allowResizing As Boolean = True

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid)
        End Sub

        Public Overrides ReadOnly Property Index As Integer
            Get
                Return Grid.Cols.IndexOf(Me)
            End Get
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value : Changed()
            End Set
        End Property

        Public Property WidthDisplay As Integer
            Get
                If _width < 0 Then Return Grid.Cols.DefaultSize
                Return _width
            End Get
            Set(value As Integer)
                Width = value
            End Set
        End Property

        ''' <summary>Offset of the column from the left of the grid's contents (unscrolled).</summary>
        Public ReadOnly Property Left As Integer
            Get
                Return Grid.ColLeft(Index)
            End Get
        End Property

        Friend ReadOnly Property HasTextAlignFixed As Boolean
            Get
                Return _textAlignFixed.HasValue
            End Get
        End Property

        Public Property TextAlignFixed As TextAlignEnum
            Get
                Return If(_textAlignFixed, TextAlignEnum.GeneralCenter)
            End Get
            Set(value As TextAlignEnum)
                _textAlignFixed = value : Changed()
            End Set
        End Property

        Public Property Sort As SortFlags
            Get
                Return _sort
            End Get
            Set(value As SortFlags)
                _sort = value
            End Set
        End Property

        Public Property AllowSorting As Boolean
            Get
                Return _allowSorting
            End Get
            Set(value As Boolean)
                _allowSorting = value
            End Set
        End Property

        Public Property AllowResizing As Boolean
            Get
                Return _allowResizing
            End Get
            Set(value As Boolean)
                _allowResizing = value
            End Set
        End Property

        Public Overrides Sub Move(indexNew As Integer)
            Grid.Cols.Move(Index, indexNew)
        End Sub
    End Class

    ''' <summary>Outline node of a row (Row.IsNode = True).</summary>
    Public Class Node
        ''' <summary>
        ''' This stub's Node exposes only Level, Collapsed and Expanded; the real Node also has
        ''' members such as Parent, Children, Key, Data and Move.
        ''' </summary>
        Private ReadOnly _row As Row

        Friend Sub New(row As Row)
            _row = row
        End Sub

        Public Property Level As Integer
            Get
                Return _row._level
            End Get
            Set(value As Integer)
                _row._level = value : _row.Changed()
            End Set
        End Property

        Public Property Collapsed As Boolean
            Get
                Return _row._collapsed
            End Get
            Set(value As Boolean)
                If _row._collapsed = value Then Return
                _row._collapsed = value
                _row.Changed()
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return Not Collapsed
            End Get
            Set(value As Boolean)
                Collapsed = Not value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The real GridTree also has Show(level) and LineStyle, which this stub leaves out.
    ''' </summary>
    Public Class GridTree
        Private ReadOnly _grid As C1FlexGrid
        Private _column As Integer = -1
        Private _style As TreeStyleFlags = TreeStyleFlags.Complete
        Private _indent As Integer = 16
        Private _lineColor As Color = Color.DarkGray

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Public Property Column As Integer
            Get
                Return _column
            End Get
            Set(value As Integer)
                _column = value : _grid.Invalidate()
            End Set
        End Property

        Public Property Style As TreeStyleFlags
            Get
                Return _style
            End Get
            Set(value As TreeStyleFlags)
                _style = value : _grid.Invalidate()
            End Set
        End Property

        Public Property Indent As Integer
            Get
                Return _indent
            End Get
            Set(value As Integer)
                _indent = value : _grid.Invalidate()
            End Set
        End Property

        Public Property LineColor As Color
            Get
                Return _lineColor
            End Get
            Set(value As Color)
                _lineColor = value : _grid.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The real collections also have InsertRange and MoveRange; this stub offers only single-item
    ''' Add, Insert, Remove and Move plus RemoveRange.
    ''' </summary>
    Public MustInherit Class RowColCollection(Of T As RowCol)
        Implements IEnumerable

        Friend ReadOnly Grid As C1FlexGrid
        Friend ReadOnly List As New List(Of T)
        Private _fixed As Integer
        Private _frozen As Integer
        Private _defaultSize As Integer
        Private _minSize As Integer
        Private _maxSize As Integer

        Friend Sub New(grid As C1FlexGrid, defaultSize As Integer)
            Me.Grid = grid
            _defaultSize = defaultSize
        End Sub

        Protected MustOverride Function CreateItem() As T
        Protected Overridable Sub OnRemoved(item As T)
        End Sub

        Protected Overridable Sub OnAdded(countBefore As Integer)
        End Sub

        Public Property Count As Integer
            Get
                Return List.Count
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                Dim before As Integer = List.Count
                While List.Count < value
                    List.Add(CreateItem())
                End While
                While List.Count > value
                    Dim it As T = List(List.Count - 1)
                    List.RemoveAt(List.Count - 1)
                    OnRemoved(it)
                End While
                If _fixed > List.Count Then _fixed = List.Count
                If List.Count > before Then OnAdded(before)
                Grid.LayoutChanged()
            End Set
        End Property

        Public Property Fixed As Integer
            Get
                Return _fixed
            End Get
            Set(value As Integer)
                If value < 0 Then value = 0
                _fixed = value
                If List.Count < value Then Count = value
                Grid.LayoutChanged()
            End Set
        End Property

        Public Property Frozen As Integer
            Get
                Return _frozen
            End Get
            Set(value As Integer)
                _frozen = value : Grid.LayoutChanged()
            End Set
        End Property

        Public Property DefaultSize As Integer
            Get
                Return _defaultSize
            End Get
            Set(value As Integer)
                _defaultSize = value : Grid.LayoutChanged()
            End Set
        End Property

        Public Property MinSize As Integer
            Get
                Return _minSize
            End Get
            Set(value As Integer)
                _minSize = value
            End Set
        End Property

        Public Property MaxSize As Integer
            Get
                Return _maxSize
            End Get
            Set(value As Integer)
                _maxSize = value
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return List(index)
            End Get
        End Property

        Public Function IndexOf(item As T) As Integer
            Return List.IndexOf(item)
        End Function

        Public Function Add() As T
            Dim it As T = CreateItem()
            List.Add(it)
            OnAdded(List.Count - 1)
            Grid.LayoutChanged()
            Return it
        End Function

        Public Function Insert(index As Integer) As T
            Dim it As T = CreateItem()
            List.Insert(Math.Max(0, Math.Min(index, List.Count)), it)
            OnAdded(List.Count - 1)
            Grid.LayoutChanged()
            Return it
        End Function

        Public Sub Remove(index As Integer)
            Dim it As T = List(index)
            List.RemoveAt(index)
            OnRemoved(it)
            Grid.LayoutChanged()
        End Sub

        Public Sub RemoveRange(index As Integer, count As Integer)
            For k As Integer = 1 To count
                Remove(index)
            Next
        End Sub

        Public Sub Move(indexOld As Integer, indexNew As Integer)
            If indexOld = indexNew Then Return
            Dim it As T = List(indexOld)
            List.RemoveAt(indexOld)
            List.Insert(Math.Max(0, Math.Min(indexNew, List.Count)), it)
            Grid.LayoutChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' The real row collection also has InsertNode, which this stub does not define.
    ''' </summary>
    Public Class RowCollection
        Inherits RowColCollection(Of Row)

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid, 18)
        End Sub

        Protected Overrides Function CreateItem() As Row
            Return New Row(Grid)
        End Function

        Protected Overrides Sub OnRemoved(item As Row)
            Grid.OnRowRemoved(item)
        End Sub

        Protected Overrides Sub OnAdded(countBefore As Integer)
            Grid.OnRowAdded(countBefore)
        End Sub
    End Class

    Public Class ColumnCollection
        Inherits RowColCollection(Of Column)

        Friend Sub New(grid As C1FlexGrid)
            MyBase.New(grid, 64)
        End Sub

        Protected Overrides Function CreateItem() As Column
            Return New Column(Grid)
        End Function

        Protected Overrides Sub OnRemoved(item As Column)
            Grid.OnColRemoved(item)
        End Sub

        ''' <summary>The column of that name, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As Column
            Get
                Dim i As Integer = IndexOf(name)
                If i < 0 Then Return Nothing
                Return List(i)
            End Get
        End Property

        Public Overloads Function IndexOf(name As String) As Integer
            For i As Integer = 0 To List.Count - 1
                If String.Equals(List(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
    End Class

End Namespace
