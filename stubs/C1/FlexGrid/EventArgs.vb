' Stand-in for ComponentOne C1.Win.C1FlexGrid: the event argument classes and delegates of the grid's events.
Namespace C1.Win.C1FlexGrid

    Public Class RowColEventArgs
        Inherits EventArgs
        Public Row As Integer
        Public Col As Integer
        Public Cancel As Boolean

        Public Sub New(row As Integer, col As Integer)
            Me.Row = row : Me.Col = col
        End Sub
    End Class

    Public Class ValidateEditEventArgs
        Inherits RowColEventArgs
        Public Checkbox As CheckEnum

        Public Sub New(row As Integer, col As Integer)
            MyBase.New(row, col)
        End Sub

        Public Sub New(row As Integer, col As Integer, check As CheckEnum)
            MyBase.New(row, col)
            Checkbox = check
        End Sub
    End Class

    Public Class KeyEditEventArgs
        Inherits KeyEventArgs
        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer

        Public Sub New(row As Integer, col As Integer, e As KeyEventArgs)
            MyBase.New(e.KeyData)
            Me.Row = row : Me.Col = col
        End Sub
    End Class

    Public Class RangeEventArgs
        Inherits EventArgs
        Public ReadOnly OldRange As CellRange
        Public ReadOnly NewRange As CellRange
        Public Cancel As Boolean

        Public Sub New(oldRange As CellRange, newRange As CellRange)
            Me.OldRange = If(oldRange, New CellRange())
            Me.NewRange = If(newRange, New CellRange())
        End Sub
    End Class

    Public Class SortColEventArgs
        Inherits EventArgs
        Public ReadOnly Col As Integer
        Public Order As SortFlags
        Public Cancel As Boolean
        Public Handled As Boolean

        Public Sub New(col As Integer, order As SortFlags)
            Me.Col = col : Me.Order = order
        End Sub
    End Class

    Public Class OwnerDrawCellEventArgs
        Inherits EventArgs
        Private ReadOnly _grid As C1FlexGrid
        Public ReadOnly Row As Integer
        Public ReadOnly Col As Integer
        Public ReadOnly Graphics As Graphics
        Public ReadOnly Bounds As Rectangle
        Public Text As String
        Public Image As Image
        Public Style As CellStyle
        Public Handled As Boolean
        Private _drawn As DrawCellFlags

        Friend Sub New(grid As C1FlexGrid, g As Graphics, row As Integer, col As Integer, bounds As Rectangle, style As CellStyle, text As String, image As Image)
            _grid = grid : Me.Graphics = g : Me.Row = row : Me.Col = col : Me.Bounds = bounds
            Me.Style = style : Me.Text = text : Me.Image = image
        End Sub

        ''' <summary>Draws the cell as the grid would (all of it).</summary>
        Public Sub DrawCell()
            DrawCell(DrawCellFlags.All)
        End Sub

        Public Sub DrawCell(flags As DrawCellFlags)
            _grid.DrawCellContent(Graphics, Row, Col, Bounds, Style, Text, Image, flags And Not _drawn)
            _drawn = _drawn Or flags
        End Sub
    End Class

    <Flags()> Public Enum DrawCellFlags
        Background = 1
        Border = 2
        Content = 4
        All = 7
    End Enum

    Public Delegate Sub RowColEventHandler(sender As Object, e As RowColEventArgs)
    Public Delegate Sub ValidateEditEventHandler(sender As Object, e As ValidateEditEventArgs)
    Public Delegate Sub KeyEditEventHandler(sender As Object, e As KeyEditEventArgs)
    Public Delegate Sub RangeEventHandler(sender As Object, e As RangeEventArgs)
    Public Delegate Sub SortColEventHandler(sender As Object, e As SortColEventArgs)
    Public Delegate Sub OwnerDrawCellEventHandler(sender As Object, e As OwnerDrawCellEventArgs)

End Namespace
