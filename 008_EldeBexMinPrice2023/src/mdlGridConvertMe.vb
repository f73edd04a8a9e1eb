Option Strict Off
Option Explicit On


''' <summary>
''' The members of mdlGridConvert that 010's ModuleGridConvert (brought in by the project's imports) does not
''' hold: a border round a cell range, the 3-argument DrawGridLine and the 2-argument GetGridCellForeColor.
''' A name declared here hides the imported one, so the overloads 010 has are handed on to it.
''' </summary>
Friend Module mdlGridConvertMe

    ''' <summary>
    ''' Draws borders of the given widths round the range r1,c1-r2,c2 (left, top, right, bottom, and the inner
    ''' vertical and horizontal lines). A grid draws a cell's border on its right and bottom edges, so a top line
    ''' is the bottom border of the row above and a left line the right border of the column before.
    ''' </summary>
    Friend Sub SetGridCellBorder(ByRef grid As C1FlexGrid, ByVal lineColor As Color,
                                 ByVal lineWidthLeft As Integer, ByVal lineWidthTop As Integer,
                                 ByVal lineWidthRight As Integer, ByVal lineWidthBottom As Integer,
                                 ByVal lineWidthInnerVert As Integer, ByVal lineWidthInnerHorz As Integer,
                                 ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        On Error Resume Next
        If lineWidthTop > 0 AndAlso r1 > 0 Then SetBorder(grid, r1 - 1, c1, r1 - 1, c2, lineColor, lineWidthTop, BorderDirEnum.Horizontal)
        If lineWidthBottom > 0 Then SetBorder(grid, r2, c1, r2, c2, lineColor, lineWidthBottom, BorderDirEnum.Horizontal)
        If lineWidthInnerHorz > 0 AndAlso r2 > r1 Then SetBorder(grid, r1, c1, r2 - 1, c2, lineColor, lineWidthInnerHorz, BorderDirEnum.Horizontal)
        If lineWidthLeft > 0 AndAlso c1 > 0 Then SetBorder(grid, r1, c1 - 1, r2, c1 - 1, lineColor, lineWidthLeft, BorderDirEnum.Vertical)
        If lineWidthRight > 0 Then SetBorder(grid, r1, c2, r2, c2, lineColor, lineWidthRight, BorderDirEnum.Vertical)
        If lineWidthInnerVert > 0 AndAlso c2 > c1 Then SetBorder(grid, r1, c1, r2, c2 - 1, lineColor, lineWidthInnerVert, BorderDirEnum.Vertical)
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub SetBorder(ByVal grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer,
                          ByVal lineColor As Color, ByVal lineWidth As Integer, ByVal eDir As BorderDirEnum)
        For r As Integer = r1 To r2
            For c As Integer = c1 To c2
                Dim cr As CellRange = grid.GetCellRange(r, c)
                With cr.StyleNew.Border
                    .Style = BorderStyleEnum.Flat
                    .Color = lineColor
                    .Width = lineWidth
                    .Direction = eDir
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the cell with a line of width 1 along its top edge.
    ''' </summary>
    Friend Sub DrawGridLine(ByVal gridTarget As C1FlexGrid, ByVal e As OwnerDrawCellEventArgs, ByVal lineColor As Color)
        DrawGridLine(gridTarget, e, lineColor, 1, 0, 0, 0)
    End Sub

    Friend Sub DrawGridLine(ByVal gridTarget As C1FlexGrid, ByVal e As OwnerDrawCellEventArgs, ByVal lineColor As Color,
                            ByVal lineWidthTop As Integer, ByVal lineWidthLeft As Integer, ByVal lineWidthBottom As Integer, ByVal lineWidthRight As Integer)
        mdlGridConvert.DrawGridLine(gridTarget, e, lineColor, lineWidthTop, lineWidthLeft, lineWidthBottom, lineWidthRight)
    End Sub

    ''' <summary>
    ''' Fore colour of a whole row (rows are coloured from column 0 to the last).
    ''' </summary>
    Friend Function GetGridCellForeColor(ByRef gridTarget As C1FlexGrid, ByVal lRow As Integer) As Color
        Return GetGridCellForeColor(gridTarget, lRow, 0)
    End Function

    Friend Function GetGridCellForeColor(ByRef gridTarget As C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As Color
        Return mdlGridConvert.GetGridCellForeColor(gridTarget, lRow, lCol)
    End Function

End Module
