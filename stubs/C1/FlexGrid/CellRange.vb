' Stand-in for ComponentOne C1.Win.C1FlexGrid: CellRange (a class here, so that its setters write through to the grid)
' and the grid's MergedRanges collection.
Namespace C1.Win.C1FlexGrid

    Public Class CellRange
        Public r1 As Integer
        Public c1 As Integer
        Public r2 As Integer
        Public c2 As Integer
        Friend Grid As C1FlexGrid

        Public Sub New()
        End Sub

        Friend Sub New(grid As C1FlexGrid, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Me.Grid = grid
            r1 = row1 : c1 = col1 : r2 = row2 : c2 = col2
        End Sub

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(r1, r2)
            End Get
        End Property
        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(r1, r2)
            End Get
        End Property
        Public ReadOnly Property LeftCol As Integer
            Get
                Return Math.Min(c1, c2)
            End Get
        End Property
        Public ReadOnly Property RightCol As Integer
            Get
                Return Math.Max(c1, c2)
            End Get
        End Property

        Public ReadOnly Property IsSingleCell As Boolean
            Get
                Return r1 = r2 AndAlso c1 = c2
            End Get
        End Property

        Public Sub Normalize()
            Dim t As Integer
            If r1 > r2 Then t = r1 : r1 = r2 : r2 = t
            If c1 > c2 Then t = c1 : c1 = c2 : c2 = t
        End Sub

        Public Function Contains(row As Integer, col As Integer) As Boolean
            Return row >= TopRow AndAlso row <= BottomRow AndAlso col >= LeftCol AndAlso col <= RightCol
        End Function

        Private Iterator Function Cells() As IEnumerable(Of Point)
            If Grid Is Nothing Then Return
            For r As Integer = Math.Max(0, TopRow) To Math.Min(BottomRow, Grid.Rows.Count - 1)
                For c As Integer = Math.Max(0, LeftCol) To Math.Min(RightCol, Grid.Cols.Count - 1)
                    Yield New Point(c, r)
                Next
            Next
        End Function

        ''' <summary>Value of the top-left cell; setting it sets every cell of the range.</summary>
        Public Property Data As Object
            Get
                If Grid Is Nothing Then Return Nothing
                Return Grid(r1, c1)
            End Get
            Set(value As Object)
                For Each p As Point In Cells()
                    Grid(p.Y, p.X) = value
                Next
            End Set
        End Property

        ''' <summary>Cells as text: columns by tabs, rows by carriage returns.</summary>
        Public Property Clip As String
            Get
                If Grid Is Nothing Then Return ""
                Dim sb As New System.Text.StringBuilder()
                For r As Integer = TopRow To BottomRow
                    If r > TopRow Then sb.Append(vbCr)
                    For c As Integer = LeftCol To RightCol
                        If c > LeftCol Then sb.Append(vbTab)
                        sb.Append(Grid.GetDataDisplay(r, c))
                    Next
                Next
                Return sb.ToString()
            End Get
            Set(value As String)
                If Grid Is Nothing Then Return
                Dim lines As String() = If(value, "").Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(ControlChars.Cr)
                For i As Integer = 0 To lines.Length - 1
                    Dim r As Integer = TopRow + i
                    If r > BottomRow OrElse r >= Grid.Rows.Count Then Exit For
                    Dim items As String() = lines(i).Split(ControlChars.Tab)
                    For j As Integer = 0 To items.Length - 1
                        Dim c As Integer = LeftCol + j
                        If c > RightCol OrElse c >= Grid.Cols.Count Then Exit For
                        Grid(r, c) = items(j)
                    Next
                Next
            End Set
        End Property

        ''' <summary>The style of the top-left cell; setting it sets every cell of the range.</summary>
        Public Property Style As CellStyle
            Get
                If Grid Is Nothing Then Return Nothing
                Return Grid.GetCellStyle(r1, c1)
            End Get
            Set(value As CellStyle)
                For Each p As Point In Cells()
                    Grid.SetCellStyle(p.Y, p.X, value)
                Next
            End Set
        End Property

        ''' <summary>The range's own style, created (from the top-left cell's) when the cells do not share one yet.</summary>
        Public ReadOnly Property StyleNew As CellStyle
            Get
                If Grid Is Nothing Then Return New CellStyle(Nothing, "", Nothing)
                Dim s As CellStyle = Grid.GetCellStyle(r1, c1)
                Dim isShared As Boolean = s IsNot Nothing AndAlso s.Name = ""
                If isShared Then
                    For Each p As Point In Cells()
                        If Grid.GetCellStyle(p.Y, p.X) IsNot s Then isShared = False : Exit For
                    Next
                End If
                If isShared Then Return s
                Dim ns As New CellStyle(Grid, "", Grid.Styles.Normal)
                If s IsNot Nothing Then
                    ns.Parent = s.Parent
                    ns.MergeWith(s)
                    If s.Name <> "" Then ns.Parent = s
                End If
                For Each p As Point In Cells()
                    Grid.SetCellStyle(p.Y, p.X, ns)
                Next
                Return ns
            End Get
        End Property

        ''' <summary>The style the top-left cell is drawn with (a copy).</summary>
        Public ReadOnly Property StyleDisplay As CellStyle
            Get
                If Grid Is Nothing Then Return New CellStyle(Nothing, "", Nothing)
                Return Grid.GetCellStyleDisplay(r1, c1)
            End Get
        End Property

        Public Property UserData As Object
            Get
                If Grid Is Nothing Then Return Nothing
                Return Grid.GetUserData(r1, c1)
            End Get
            Set(value As Object)
                For Each p As Point In Cells()
                    Grid.SetUserData(p.Y, p.X, value)
                Next
            End Set
        End Property

        Public Property Checkbox As CheckEnum
            Get
                If Grid Is Nothing Then Return CheckEnum.None
                Return Grid.GetCellCheck(r1, c1)
            End Get
            Set(value As CheckEnum)
                For Each p As Point In Cells()
                    Grid.SetCellCheck(p.Y, p.X, value)
                Next
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return String.Format("({0},{1})-({2},{3})", r1, c1, r2, c2)
        End Function
    End Class

    ''' <summary>The grid's MergedRanges (ranges merged when AllowMerging is Custom).</summary>
    Public Class CellRangeCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGrid
        Private ReadOnly _list As New List(Of CellRange)

        Friend Sub New(grid As C1FlexGrid)
            _grid = grid
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As CellRange
            Get
                Return _list(index)
            End Get
        End Property

        Public Function Add(rg As CellRange) As Integer
            ' The stored range is a new object tied to this grid, so changing the caller's range
            ' afterwards does not change the merge. Copying here gives the value behaviour that
            ' CellRange has in C1FlexGrid, where it is a structure.
            Dim c As New CellRange(_grid, rg.r1, rg.c1, rg.r2, rg.c2)
            c.Normalize()
            _list.Add(c)
            _grid.Invalidate()
            Return _list.Count - 1
        End Function

        Public Function Add(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer) As Integer
            Return Add(New CellRange(_grid, r1, c1, r2, c2))
        End Function

        Public Sub Clear()
            _list.Clear()
            _grid.Invalidate()
        End Sub

        Public Function IndexOf(row As Integer, col As Integer) As Integer
            For i As Integer = 0 To _list.Count - 1
                If _list(i).Contains(row, col) Then Return i
            Next
            Return -1
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

End Namespace
