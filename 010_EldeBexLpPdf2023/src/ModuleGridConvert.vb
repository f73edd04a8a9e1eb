' Formats, fills, measures and owner-draws C1FlexGrid controls, and handles clipboard keys for
' them. Formatting uses token-named styles: each setter builds a token such as "_FC:255" and
' passes it to SetGridStyle. SetGridStyle merges the token with the cell's current style name and
' lets SortStyleName put the tokens in a fixed order. It then builds the CellStyle with
' MakeGridStyle if grid.Styles has none by that name, and assigns it. Cells whose token sets match
' therefore share one CellStyle in grid.Styles, and the clear methods take altered styles out of
' that collection so they are rebuilt on next use.
Option Strict On
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Globalization

Public Module ModuleGridConvert
    ''' <summary>
    ''' Returns True at the first column whose Name equals sName; if the loop ends without a match
    ''' the function falls through and returns Boolean's default, False.
    ''' </summary>
    Public Function CheckExistColName(ByVal colsTarget As ColumnCollection, ByVal sName As String) As Boolean
        Dim c As Column
        For Each c In colsTarget
            If c.Name = sName Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Tells whether (lRow, lCol) lies in the grid's scrollable area, between the fixed
    ''' rows/columns and the last index. For example, with 1 fixed row and 10 rows, rows 1 to 9 pass
    ''' and row 0 fails.
    ''' </summary>
    Public Function CheckGridEnablePos(ByVal gridTarget As C1.Win.C1FlexGrid.C1FlexGrid,
                            ByVal lRow As Integer, ByVal lCol As Integer) As Boolean
        Try
            ' And is not short-circuiting, so all four comparisons run; that is harmless here
            ' because each one only reads counts.
            Return lRow >= gridTarget.Rows.Fixed And lRow <= gridTarget.Rows.Count - 1 And lCol >= gridTarget.Cols.Fixed And lCol <= gridTarget.Cols.Count - 1
        Catch
            ' Any exception, such as gridTarget being Nothing, is swallowed and reported as an
            ' invalid position.
            Err.Clear()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' OLE-color overloads convert the Integer with ColorTranslator.FromOle; SetGridForeColor turns
    ''' it back into an OLE number for the style token, so the token carries the same integer the
    ''' caller gave.
    ''' </summary>
    Public Sub SetGridForeColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        SetGridForeColor(grid, r1, c1, r2, c2, ColorTranslator.FromOle(oleColor))
    End Sub
    Public Sub SetGridForeColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal oleColor As Integer)
        SetGridForeColor(grid, r1, c1, r1, c1, ColorTranslator.FromOle(oleColor))
    End Sub
    ''' <summary>
    ''' Applies a foreground color to every cell in the range by adding an "FC:" token to each
    ''' cell's style name, keeping the cell's other tokens such as back color or alignment.
    ''' </summary>
    Public Sub SetGridForeColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As Color)
        Dim r As Integer
        Dim c As Integer
        ' An end row or column of 0 means "same as the start", so (r1=3, c1=4, r2=0, c2=0) targets
        ' only cell 3,4; a range can therefore never end at row or column 0 unless it also starts
        ' there.
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        ' Reversed bounds are swapped through the loop variable, so r1=5, r2=2 becomes rows 2 to
        ' 5; the loop variable is reassigned by the For right after.
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        For r = r1 To r2
            For c = c1 To c2
                ' The leading underscore is part of the token passed on; SetGridStyle splits names
                ' on "_", so the empty piece before it is ignored.
                SetGridStyle(grid, r, c, "_FC:" & ColorTranslator.ToOle(systemColor))
            Next
        Next
    End Sub
    Public Sub SetGridForeColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal systemColor As Color)
        SetGridForeColor(grid, r1, c1, r1, c1, systemColor)
    End Sub
    ''' <summary>
    ''' Removes only the foreground color from each cell's current style; cells with no style are
    ''' skipped, and any exception ends the loop without reaching the caller.
    ''' </summary>
    Public Sub SetGridForeColorClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                               ByVal r2 As Integer, ByVal c2 As Integer)
        Dim r As Integer
        Dim c As Integer
        Dim crColor As CellRange
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        Try
            For r = r1 To r2
                For c = c1 To c2
                    crColor = grid.GetCellRange(r, c)
                    If crColor.Style IsNot Nothing Then
                        ' The cleared style is the named object that other cells with the same
                        ' name also reference. Taking it out of grid.Styles makes a later
                        ' SetGridStyle for that name build a fresh style from its tokens instead
                        ' of reusing this altered one.
                        crColor.Style.Clear(StyleElementFlags.ForeColor)
                        RemoveGridStyle(grid, crColor.Style)
                    End If
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Same conversion as the foreground OLE overloads: FromOle here, ToOle again inside
    ''' SetGridBackColor.
    ''' </summary>
    Public Sub SetGridBackColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal oleColor As Integer)
        SetGridBackColor(grid, r1, c1, r2, c2, ColorTranslator.FromOle(oleColor))
    End Sub
    Public Sub SetGridBackColorOLE(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal oleColor As Integer)
        SetGridBackColor(grid, r1, c1, r1, c1, ColorTranslator.FromOle(oleColor))
    End Sub
    ''' <summary>
    ''' Builds a "BC:" token per cell like SetGridForeColor, with the same 0-means-start and swap
    ''' rules. SetGridStyle also catches its own errors, so the Try here only guards the loop
    ''' itself.
    ''' </summary>
    Public Sub SetGridBackColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal systemColor As Color)
        Dim r As Integer
        Dim c As Integer
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        Try
            For r = r1 To r2
                For c = c1 To c2
                    SetGridStyle(grid, r, c, "_BC:" & ColorTranslator.ToOle(systemColor))
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridBackColor(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal systemColor As Color)
        SetGridBackColor(grid, r1, c1, r1, c1, systemColor)
    End Sub
    ''' <summary>
    ''' Background counterpart of SetGridForeColorClear: clears BackColor on each cell's style and
    ''' drops that style from grid.Styles.
    ''' </summary>
    Public Sub SetGridBackColorClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                               ByVal r2 As Integer, ByVal c2 As Integer)
        Dim r As Integer
        Dim c As Integer
        Dim crBack As CellRange
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        Try
            For r = r1 To r2
                For c = c1 To c2
                    crBack = grid.GetCellRange(r, c)
                    If crBack.Style IsNot Nothing Then
                        crBack.Style.Clear(StyleElementFlags.BackColor)
                        RemoveGridStyle(grid, crBack.Style)
                    End If
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridBackColorClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer)
        SetGridBackColorClear(grid, r1, c1, r1, c1)
    End Sub
    ''' <summary>
    ''' Writes the Decimal value c into every cell of the normalized range. There is no Try, so an
    ''' index outside the grid throws to the caller; cells written before that keep their new value.
    ''' </summary>
    Public Sub SetGridNumeric(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                        ByVal r2 As Integer, ByVal c2 As Integer, ByVal c As Decimal)
        Dim r As Integer
        Dim i As Integer
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then i = c1 : c1 = c2 : c2 = i
        For r = r1 To r2
            For i = c1 To c2
                grid(r, i) = c
            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds a "TYPE:" token; MakeGridStyle acts only on DECIMAL (Decimal data type) and
    ''' DECIMALCOMMA (Decimal with format "#,##0"), and other type names give a style without a data
    ''' type.
    ''' </summary>
    Public Sub SetGridDataType(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                         ByVal r2 As Integer, ByVal c2 As Integer, ByVal sType As String)
        Dim r As Integer
        Dim c As Integer
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        Try
            For r = r1 To r2
                For c = c1 To c2
                    SetGridStyle(grid, r, c, "_TYPE:" & sType)
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridDataType(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal sType As String)
        SetGridDataType(grid, r1, c1, r1, c1, sType)
    End Sub
    ''' <summary>
    ''' Writes the same string s into every cell of the normalized range, with no error handling.
    ''' </summary>
    Public Sub SetGridText(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                     ByVal r2 As Integer, ByVal c2 As Integer, ByVal s As String)
        Dim r As Integer
        Dim c As Integer
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        For r = r1 To r2
            For c = c1 To c2
                grid(r, c) = s
            Next
        Next
    End Sub
    Public Sub SetGridTextAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                         ByVal textAlignValue As TextAlignEnum)
        SetGridTextAlign(grid, r1, c1, r1, c1, textAlignValue)
    End Sub
    ''' <summary>
    ''' Maps the enum to a two-letter code that MakeGridStyle maps back, e.g. RightCenter becomes
    ''' token "TA:RC" and then TextAlign = RightCenter on the built style.
    ''' </summary>
    Public Sub SetGridTextAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer,
                         ByVal textAlignValue As TextAlignEnum)
        Dim sAlign As String = ""
        Dim r As Integer
        Dim c As Integer
        Select Case textAlignValue
            Case TextAlignEnum.CenterBottom
                sAlign = "CB"
            Case TextAlignEnum.CenterCenter
                sAlign = "CC"
            Case TextAlignEnum.CenterTop
                sAlign = "CT"
            Case TextAlignEnum.GeneralBottom
                sAlign = "GB"
            Case TextAlignEnum.GeneralCenter
                sAlign = "GC"
            Case TextAlignEnum.GeneralTop
                sAlign = "GT"
            Case TextAlignEnum.LeftBottom
                sAlign = "LB"
            Case TextAlignEnum.LeftCenter
                sAlign = "LC"
            Case TextAlignEnum.LeftTop
                sAlign = "LT"
            Case TextAlignEnum.RightBottom
                sAlign = "RB"
            Case TextAlignEnum.RightCenter
                sAlign = "RC"
            Case TextAlignEnum.RightTop
                sAlign = "RT"
            ' Enum values with no code leave the cells untouched instead of writing an empty
            ' token.
            Case Else
                Exit Sub
        End Select
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        For r = r1 To r2
            For c = c1 To c2
                ' LeftTop yields "TA:LT", but MakeGridStyle treats LeftTop as "not set", so that
                ' style keeps the default alignment rather than forcing LeftTop.
                SetGridStyle(grid, r, c, "_TA:" & sAlign)
            Next
        Next
    End Sub
    Public Sub SetGridTextEffect(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal textEffectValue As TextEffectEnum)
        SetGridTextEffect(grid, r1, c1, r1, c1, textEffectValue)
    End Sub
    ''' <summary>
    ''' Same pattern for text effect: FLAT, INSET or RAISED tokens. Because MakeGridStyle skips
    ''' Flat, a "TE:FLAT" style leaves TextEffect at its default.
    ''' </summary>
    Public Sub SetGridTextEffect(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer,
                          ByVal textEffectValue As TextEffectEnum)
        Dim sEffect As String = ""
        Dim r As Integer
        Dim c As Integer
        Select Case textEffectValue
            Case TextEffectEnum.Flat
                sEffect = "FLAT"
            Case TextEffectEnum.Inset
                sEffect = "INSET"
            Case TextEffectEnum.Raised
                sEffect = "RAISED"
            Case Else
                Exit Sub
        End Select
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        For r = r1 To r2
            For c = c1 To c2
                SetGridStyle(grid, r, c, "_TE:" & sEffect)
            Next
        Next
    End Sub
    Public Sub SetGridImageAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal ImageAlignValue As ImageAlignEnum)
        SetGridImageAlign(grid, r1, c1, r1, c1, ImageAlignValue)
    End Sub
    ''' <summary>
    ''' Same pattern for image alignment with "IA:" tokens. There are no General values, and LeftTop
    ''' again leaves ImageAlign unset on the built style.
    ''' </summary>
    Public Sub SetGridImageAlign(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal ImageAlignValue As ImageAlignEnum)
        Dim sAlign As String = ""
        Dim r As Integer
        Dim c As Integer
        Select Case ImageAlignValue
            Case ImageAlignEnum.CenterBottom
                sAlign = "CB"
            Case ImageAlignEnum.CenterCenter
                sAlign = "CC"
            Case ImageAlignEnum.CenterTop
                sAlign = "CT"
            Case ImageAlignEnum.LeftBottom
                sAlign = "LB"
            Case ImageAlignEnum.LeftCenter
                sAlign = "LC"
            Case ImageAlignEnum.LeftTop
                sAlign = "LT"
            Case ImageAlignEnum.RightBottom
                sAlign = "RB"
            Case ImageAlignEnum.RightCenter
                sAlign = "RC"
            Case ImageAlignEnum.RightTop
                sAlign = "RT"
            Case Else
                Exit Sub
        End Select
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        Try
            For r = r1 To r2
                For c = c1 To c2
                    SetGridStyle(grid, r, c, "_IA:" & sAlign)
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridFont(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                Optional ByVal sFontName As String = "", Optional ByVal wFontSize As Single = -1, Optional ByVal nFontStyle As Integer = -1)
        SetGridFont(grid, r1, c1, r1, c1, sFontName, wFontSize, nFontStyle)
    End Sub
    ''' <summary>
    ''' Sets one font on every cell of the range, filling each omitted argument (empty name, size
    ''' -1, style -1) from the font the start cell currently displays.
    ''' </summary>
    Public Sub SetGridFont(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer,
                        Optional ByVal sFontName As String = "", Optional ByVal wFontSize As Single = -1, Optional ByVal nFontStyle As Integer = -1)
        Dim r As Integer
        Dim c As Integer
        Dim cr As CellRange
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        ' The defaults and the Font construction run before the Try, so a bad start cell or font
        ' argument throws to the caller, while errors in the loop are swallowed.
        cr = grid.GetCellRange(r1, c1)
        If sFontName = "" Then sFontName = cr.StyleDisplay.Font.Name
        If wFontSize = -1 Then wFontSize = cr.StyleDisplay.Font.Size
        Dim objFontStyle As FontStyle
        If nFontStyle = -1 Then
            objFontStyle = cr.StyleDisplay.Font.Style
        Else
            ' nFontStyle is cast to FontStyle flags, so 1 gives Bold and 3 gives Bold Or Italic.
            objFontStyle = CType(nFontStyle, FontStyle)
        End If
        ' A single Font instance is created and assigned to every cell in the loop.
        Dim newFont As New Font(sFontName, wFontSize, objFontStyle)
        Try
            For r = r1 To r2
                For c = c1 To c2
                    cr = grid.GetCellRange(r, c)
                    ' Unlike the token setters, the font goes through the cell's StyleNew rather
                    ' than through a named token style.
                    cr.StyleNew.Font = newFont
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    ''' <summary>
    ''' Passes the range to GetCellRange as given, with 0 ends replaced but no swap of reversed
    ''' bounds.
    ''' </summary>
    Public Sub SetGridUserData(ByVal grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                          ByVal r2 As Integer, ByVal c2 As Integer, ByVal sUserData As String)
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        Dim cr As CellRange = grid.GetCellRange(r1, c1, r2, c2)
        cr.UserData = sUserData
    End Sub
    Public Sub SetGridUserData(ByVal grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal sUserData As String)
        SetGridUserData(grid, r1, c1, r1, c1, sUserData)
    End Sub
    ''' <summary>
    ''' Reads a single cell's UserData as text through ThatsNull; unlike GetGridCellUserData it has
    ''' no Try, so a bad index throws.
    ''' </summary>
    Public Function GetGridUserData(ByVal grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer) As String
        Return ThatsNull(grid.GetCellRange(r1, c1, r1, c1).UserData)
    End Function
    ''' <summary>
    ''' Searches rows from rowStart downward for a row whose UserData matches strFind and returns
    ''' that row index, or -1 if none does.
    ''' </summary>
    Public Function FindRowUserData(ByVal grid As C1FlexGrid, ByVal strFind As String, ByVal rowStart As Integer,
                              ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean,
                              ByVal wrap As Boolean) As Integer
        ' Wrapping is not implemented: the message box appears and the search still runs only
        ' forward to the last row.
        If wrap Then MsgBox("wrap未作成")
        If rowStart < 0 Then rowStart = 0
        Dim i As Integer
        Dim strUserData As String
        For i = rowStart To grid.Rows.Count - 1
            strUserData = ThatsNull(grid.Rows(i).UserData)
            If Not caseSensitive Then
                ' Both sides are uppercased with the current culture on each row, so "abc" matches
                ' "ABC" when caseSensitive is False.
                strUserData = strUserData.ToUpper(CultureInfo.CurrentCulture)
                strFind = strFind.ToUpper(CultureInfo.CurrentCulture)
            End If
            If Not fullMatch Then
                ' Prefix match: with strFind "AB", UserData "ABCD" is cut to "AB" and matches;
                ' UserData "A" stays "A" and does not. An empty strFind matches the first row
                ' examined.
                If strUserData.Length > strFind.Length Then
                    strUserData = Left(strUserData, strFind.Length)
                End If
            End If
            If strUserData = strFind Then Exit For
        Next
        ' When no row matches, the For leaves i at Rows.Count, one past the last index, which
        ' becomes -1.
        If i > grid.Rows.Count - 1 Then i = -1
        Return i
    End Function
    ''' <summary>
    ''' The SetGridAll* methods apply one value to every column or row in the collection, fixed ones
    ''' included, and do nothing for Nothing.
    ''' </summary>
    Public Sub SetGridAllColAllowMerging(ByVal colCollection As ColumnCollection, ByVal bColAllowMerging As Boolean)
        If colCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To colCollection.Count - 1
            colCollection(i).AllowMerging = bColAllowMerging
        Next
    End Sub
    Public Sub SetGridAllColSort(ByVal colCollection As ColumnCollection, ByVal e As SortFlags)
        If colCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To colCollection.Count - 1
            colCollection(i).Sort = e
        Next
    End Sub
    Public Sub SetGridAllColTextAlignFixed(ByVal colCollection As ColumnCollection, ByVal e As TextAlignEnum)
        If colCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To colCollection.Count - 1
            colCollection(i).TextAlignFixed = e
        Next
    End Sub
    Public Sub SetGridAllColTextAlign(ByVal colCollection As ColumnCollection, ByVal e As TextAlignEnum)
        If colCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To colCollection.Count - 1
            colCollection(i).TextAlign = e
        Next
    End Sub
    Public Sub SetGridAllColWidth(ByVal colCollection As ColumnCollection, ByVal lColWidth As Integer)
        If colCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To colCollection.Count - 1
            colCollection(i).Width = lColWidth
        Next
    End Sub
    Public Sub SetGridAllColVisible(ByVal colCollection As ColumnCollection, ByVal bColVisible As Boolean)
        If colCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To colCollection.Count - 1
            colCollection(i).Visible = bColVisible
        Next
    End Sub
    Public Sub SetGridAllRowAllowMerging(ByVal rowCollection As RowCollection, ByVal bRowAllowMerging As Boolean)
        If rowCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To rowCollection.Count - 1
            rowCollection(i).AllowMerging = bRowAllowMerging
        Next
    End Sub
    Public Sub SetGridAllRowHeight(ByVal rowCollection As RowCollection, ByVal lRowHeight As Integer)
        If rowCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To rowCollection.Count - 1
            rowCollection(i).Height = lRowHeight
        Next
    End Sub
    Public Sub SetGridAllRowIsNode(ByVal rowCollection As RowCollection, ByVal bRowIsNode As Boolean)
        If rowCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To rowCollection.Count - 1
            rowCollection(i).IsNode = bRowIsNode
        Next
    End Sub
    Public Sub SetGridAllRowVisible(ByVal rowCollection As RowCollection, ByVal bRowVisible As Boolean)
        If rowCollection Is Nothing Then Exit Sub
        For i As Integer = 0 To rowCollection.Count - 1
            rowCollection(i).Visible = bRowVisible
        Next
    End Sub
    ''' <summary>
    ''' Returns the displayed back color of a cell that has its own style; a cell with no style gets
    ''' the grid's Normal style color directly. Errors give SystemColors.Window.
    ''' </summary>
    Public Function GetGridCellBackColor(ByRef gridTarget As C1FlexGrid, ByVal lRow As Integer,
                        ByVal lCol As Integer) As Color
        Dim cr As CellRange
        Try
            cr = gridTarget.GetCellRange(lRow, lCol)
            If cr.Style IsNot Nothing Then
                Return cr.StyleDisplay.BackColor
            Else
                Return gridTarget.Styles.Normal.BackColor
            End If
        Catch
            Err.Clear()
            Return SystemColors.Window
        End Try
    End Function
    ''' <summary>
    ''' Foreground counterpart of GetGridCellBackColor; errors give SystemColors.ControlText.
    ''' </summary>
    Public Function GetGridCellForeColor(ByRef gridTarget As C1FlexGrid, ByVal lRow As Integer,
                            ByVal lCol As Integer) As Color
        Dim cr As CellRange
        Try
            cr = gridTarget.GetCellRange(lRow, lCol)
            If cr.Style IsNot Nothing Then
                Return cr.StyleDisplay.ForeColor
            Else
                Return gridTarget.Styles.Normal.ForeColor
            End If
        Catch
            Err.Clear()
            Return SystemColors.ControlText
        End Try
    End Function
    ''' <summary>
    ''' Like GetGridUserData, but an invalid cell returns "" instead of throwing.
    ''' </summary>
    Public Function GetGridCellUserData(ByRef grid As C1FlexGrid, ByVal lRow As Integer, ByVal lCol As Integer) As String
        Dim str As String = ""
        Try
            str = ThatsNull(grid.GetCellRange(lRow, lCol).UserData)
        Catch
            str = ""
        End Try
        Return str
    End Function
    ''' <summary>
    ''' Border thickness in pixels per side: 0 for None, 2 for Fixed3D, 1 for every other border
    ''' style. GetGridHeight and GetGridTotalColWidth double it for both sides.
    ''' </summary>
    Public Function GetGridEdgeWidth(ByRef gridTarget As C1FlexGrid) As Integer
        On Error Resume Next
        Select Case gridTarget.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                GetGridEdgeWidth = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                GetGridEdgeWidth = 2
            Case Else
                GetGridEdgeWidth = 1
        End Select
    End Function
    Public Function GetGridEdgeHeight(ByRef gridTarget As C1FlexGrid) As Integer
        On Error Resume Next
        Select Case gridTarget.BorderStyle
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
                GetGridEdgeHeight = 0
            Case C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                GetGridEdgeHeight = 2
            Case Else
                GetGridEdgeHeight = 1
        End Select
    End Function
    ''' <summary>
    ''' Height the grid needs to show all visible rows: for example, 3 visible rows of 20 with a
    ''' Fixed3D border give 60 + 2*2 = 64. Hidden rows add nothing.
    ''' </summary>
    Public Function GetGridHeight(ByRef gridTarget As C1FlexGrid) As Integer
        On Error Resume Next
        Dim R As Integer
        Dim lHeight As Integer
        With gridTarget
            For R = 0 To .Rows.Count - 1
                If .Rows(R).Visible Then
                    lHeight += .Rows(R).HeightDisplay
                End If
            Next
        End With
        GetGridHeight = lHeight + GetGridEdgeHeight(gridTarget) * 2
    End Function
    ''' <summary>
    ''' Width counterpart of GetGridHeight: the WidthDisplay of each visible column plus the border
    ''' on both sides.
    ''' </summary>
    Public Function GetGridTotalColWidth(ByRef gridTarget As C1FlexGrid) As Integer
        On Error Resume Next
        Dim C As Integer
        Dim totalColWidth As Integer
        With gridTarget
            For C = 0 To .Cols.Count - 1
                If .Cols(C).Visible Then
                    totalColWidth += .Cols(C).WidthDisplay
                End If
            Next
        End With
        GetGridTotalColWidth = totalColWidth + GetGridEdgeWidth(gridTarget) * 2
    End Function
    ''' <summary>
    ''' Key handler for an editable grid: Enter, Delete, Ctrl+C, Ctrl+V and Ctrl+X act on the
    ''' current cell. With bAllowTab, only the first tab-separated field of pasted text is kept.
    ''' </summary>
    Public Sub HandleGridClipBoard(ByVal gridTarget As C1FlexGrid, ByVal e As System.Windows.Forms.KeyEventArgs, Optional ByVal bAllowTab As Boolean = False)
        Dim clipText As String
        Dim clipBoolean As Boolean = False
        ' Nothing happens when editing is off or the cursor is on a fixed row or column or outside
        ' the grid.
        If Not gridTarget.AllowEditing Then
            clipBoolean = True
        ElseIf gridTarget.Row < gridTarget.Rows.Fixed OrElse gridTarget.Row >= gridTarget.Rows.Count Then
            clipBoolean = True
        ElseIf gridTarget.Col < gridTarget.Cols.Fixed OrElse gridTarget.Col >= gridTarget.Cols.Count Then
            clipBoolean = True
        End If
        If clipBoolean Then
            Exit Sub
        End If
        ' Enter on a cell with no combo list sends an End key press to the grid.
        If e.KeyCode = System.Windows.Forms.Keys.[Return] AndAlso ThatsNull(gridTarget.ComboList).Length = 0 Then
            System.Windows.Forms.SendKeys.[Send]("{END}")
            Return
        End If
        ' Shift+Delete is left alone; plain Delete opens the editor with empty text, so the cell
        ' is blanked only when that edit is committed.
        If e.KeyCode = System.Windows.Forms.Keys.Delete AndAlso Not e.Shift Then
            gridTarget.StartEditing()
            gridTarget.Editor.Text = ""
            Return
        End If
        ' The clipboard is cleared first, so copying an empty cell leaves the clipboard empty
        ' rather than holding older text.
        If e.KeyCode = System.Windows.Forms.Keys.C AndAlso e.Control Then
            System.Windows.Forms.Clipboard.Clear()
            If Len(ThatsNull(gridTarget(gridTarget.Row, gridTarget.Col))) > 0 Then System.Windows.Forms.Clipboard.SetText(ThatsNull(gridTarget(gridTarget.Row, gridTarget.Col)))
            Return
        ElseIf e.KeyCode = System.Windows.Forms.Keys.V AndAlso e.Control Then
            clipText = System.Windows.Forms.Clipboard.GetText()
            ' LastIndexOf > 0 means a tab at index 0 alone does not trigger the split; "a\tb"
            ' pastes as "a". When bAllowTab is False, tabs stay in the pasted text.
            If bAllowTab AndAlso clipText.LastIndexOf(vbTab) > 0 Then
                clipText = clipText.Split(ControlChars.Tab)(0)
            End If
            If Len(clipText) > 0 Then
                gridTarget.StartEditing()
                If TypeOf gridTarget.Editor Is System.Windows.Forms.TextBox Then
                    Dim textBox As System.Windows.Forms.TextBox = DirectCast(gridTarget.Editor, System.Windows.Forms.TextBox)
                    textBox.Text = clipText
                    textBox.SelectionStart = clipText.Length
                    Return
                ElseIf TypeOf gridTarget.Editor Is System.Windows.Forms.ComboBox Then
                    Dim combo As System.Windows.Forms.ComboBox = DirectCast(gridTarget.Editor, System.Windows.Forms.ComboBox)
                    Dim i As Integer
                    ' After a full pass without a match, i equals Items.Count, which the checks
                    ' below use as "not found".
                    For i = 0 To combo.Items.Count - 1
                        If combo.Items(i).ToString() = clipText Then
                            Exit For
                        End If
                    Next
                    ' A DropDownList combo accepts only an existing item, so unmatched text is
                    ' ignored.
                    If combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList Then
                        If i < combo.Items.Count Then
                            combo.SelectedIndex = i
                            Return
                        End If
                    Else
                        If i < combo.Items.Count Then
                            combo.SelectedIndex = i
                            Return
                        End If
                        ' An editable combo with no matching item gets the text itself, with the
                        ' caret at the end.
                        combo.SelectedIndex = -1
                        combo.Text = clipText
                        combo.SelectionStart = clipText.Length
                        Return
                    End If
                End If
            End If
        ElseIf e.KeyCode = System.Windows.Forms.Keys.X And e.Control Then
            ' Cut is built from the two handlers above: a synthetic Ctrl+C copies the value, then
            ' a synthetic Delete blanks the cell; both calls pass the same editing guard again.
            HandleGridClipBoard(gridTarget, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.C Or System.Windows.Forms.Keys.Control), False)
            HandleGridClipBoard(gridTarget, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Delete), False)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Owner-draw handler: draws every cell normally, then breaks the right edge of cells in column
    ''' lColTarget (non-fixed rows only) into dashes by painting segments in the cell's own back
    ''' color.
    ''' </summary>
    Public Sub DrawGridQuantDotedLine(ByVal gridTarget As C1FlexGrid, ByVal e As OwnerDrawCellEventArgs, ByVal lColTarget As Integer)
        e.DrawCell()
        If e.Col = lColTarget And e.Row >= gridTarget.Rows.Fixed Then
            Dim penColor As New Pen(gridTarget.GetCellRange(e.Row, e.Col).StyleDisplay.BackColor, 1)

            Dim vLine As Integer = ThatsNullInt(e.Bounds.Right - penColor.Width, 0)
            ' Dash length is one eighth of the cell height: a 24-pixel cell gives h = 3 and
            ' segments starting at top+3, +9, +15, +21, each 3 long with 3-pixel gaps.
            Dim h As Integer = ThatsNullInt(((e.Bounds.Bottom - e.Bounds.Top) / 8), 0)
            Dim i As Integer = e.Bounds.Top + h
            ' The h > 0 check keeps the loop from running when the cell is too short to give a
            ' positive dash length.
            Do While h > 0 AndAlso i < e.Bounds.Bottom
                e.Graphics.DrawLine(penColor, vLine, i, vLine, i + h)
                i += h * 2
            Loop
            penColor.Dispose()
        End If
        ' Handled is set for every cell, since DrawCell has already painted it.
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Owner-draw handler that paints the cell and then draws any of its four sides whose width is
    ''' above 0 in lineColor.
    ''' </summary>
    Public Sub DrawGridLine(ByVal gridTarget As C1FlexGrid, ByVal e As OwnerDrawCellEventArgs,
                      ByVal lineColor As Color, ByVal lineWidthTop As Integer, ByVal lineWidthLeft As Integer, ByVal lineWidthBottom As Integer, ByVal lineWidthRight As Integer)
        e.DrawCell()
        If e.Col >= 0 AndAlso e.Col <= gridTarget.Cols.Count - 1 AndAlso e.Row >= 0 AndAlso e.Row <= gridTarget.Rows.Count - 1 Then
            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single
            If lineWidthTop > 0 Then
                Dim penColor As New Pen(lineColor, lineWidthTop)
                x1 = e.Bounds.Left
                x2 = e.Bounds.Left + e.Bounds.Width
                y1 = e.Bounds.Top
                y2 = e.Bounds.Top
                e.Graphics.DrawLine(penColor, x1, y1, x2, y2)
                penColor.Dispose()
            End If
            If lineWidthLeft > 0 Then
                Dim penColor As New Pen(lineColor, lineWidthLeft)
                ' (左上→左下)
                x1 = e.Bounds.Left
                x2 = e.Bounds.Left
                y1 = e.Bounds.Top
                y2 = e.Bounds.Top + e.Bounds.Height
                e.Graphics.DrawLine(penColor, x1, y1, x2, y2)
                penColor.Dispose()
            End If
            If lineWidthBottom > 0 Then
                Dim penColor As New Pen(lineColor, lineWidthBottom)
                ' (左下→右下)
                x1 = e.Bounds.Left
                x2 = e.Bounds.Left + e.Bounds.Width
                ' The bottom and right lines are moved in by the pen width so they stay inside the
                ' cell: bounds top 0, height 20 and width 2 put the bottom line at y = 18.
                y1 = (e.Bounds.Top + e.Bounds.Height) - penColor.Width
                y2 = (e.Bounds.Top + e.Bounds.Height) - penColor.Width
                e.Graphics.DrawLine(penColor, x1, y1, x2, y2)
                penColor.Dispose()
            End If
            If lineWidthRight > 0 Then
                Dim penColor As New Pen(lineColor, lineWidthRight)
                ' (右上→右下)
                x1 = (e.Bounds.Left + e.Bounds.Width) - penColor.Width
                x2 = (e.Bounds.Left + e.Bounds.Width) - penColor.Width
                y1 = e.Bounds.Top
                y2 = e.Bounds.Top + e.Bounds.Height
                e.Graphics.DrawLine(penColor, x1, y1, x2, y2)
                penColor.Dispose()
            End If
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Central style setter: sStyleName is a token list such as "_BC:255". It is merged into each
    ''' cell's current named style and re-sorted, so equal token sets end up on one shared
    ''' CellStyle. An exception stops the remaining cells and is swallowed.
    ''' </summary>
    Public Sub SetGridStyle(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                        ByVal r2 As Integer, ByVal c2 As Integer, ByVal sStyleName As String)
        Dim r As Integer
        Dim cr As CellRange
        Dim sStyle As String
        Dim bInit As Boolean
        Dim bSortNormal As Boolean
        Dim bCountVisible As Boolean = False
        Dim c As Integer
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        If c2 - c1 + 1 > 1 Then
            For k As Integer = c1 To c2
                bCountVisible = grid.Cols(k).Visible
            Next
        End If
        ' Everything is uppercased so that MakeGridStyle's prefix tests and the INIT_/NORMAL_
        ' searches see one case.
        sStyleName = sStyleName.ToUpper(CultureInfo.CurrentCulture)
        '----- INIT指定チェック -----
        If sStyleName.ToUpper(CultureInfo.CurrentCulture).IndexOf("INIT_") > -1 Then
            bInit = True
            sStyleName = Replace(sStyleName, "INIT_", "")
        End If
        '----- NORMAL指定チェック -----
        If sStyleName.ToUpper(CultureInfo.CurrentCulture).IndexOf("NORMAL_") > -1 Then
            bSortNormal = True
            sStyleName = Replace(sStyleName, "NORMAL_", "")
        End If
        '----- スタイル名作成 -----
        sStyle = sStyleName
        Try
            For r = r1 To r2
                For c = c1 To c2
                    sStyleName = sStyle
                    cr = grid.GetCellRange(r, c)
                    If Not bInit Then
                        '----- 現在のスタイル名に追加 -----
                        If cr.Style IsNot Nothing Then
                            ' Merge example: token "_FC:255" on a cell styled "BC:5" gives
                            ' "_FC:255_BC:5", which sorting turns into "BC:5_FC:255". The new
                            ' token comes first, so it wins over an older token of the same kind.
                            sStyleName = sStyleName & "_" & GetStyleName(cr.Style)
                        End If
                        '----- スタイル名をソート -----
                        sStyleName = SortStyleName(sStyleName, bSortNormal, grid)
                    End If
                    '-----　指定スタイルがない場合には作成 -----
                    If grid.Styles(sStyleName) Is Nothing Then
                        ' Style names are built on demand and reused; the lookup by name keeps one
                        ' CellStyle per distinct token set.
                        MakeGridStyle(grid, sStyleName)
                    End If
                    '----- スタイル設定 -----
                    cr.Style = grid.Styles(sStyleName)
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridStyle(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer, ByVal sStyleName As String)
        SetGridStyle(grid, r1, c1, r1, c1, sStyleName)
    End Sub
    ''' <summary>
    ''' Unlike the per-element clear methods, this removes the whole style reference, so colors,
    ''' alignment, type and effect all revert at once.
    ''' </summary>
    Public Sub SetGridStyleClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer,
                           ByVal r2 As Integer, ByVal c2 As Integer)
        Dim r As Integer
        Dim c As Integer
        Dim crStyle As CellRange
        If r2 = 0 Then r2 = r1
        If c2 = 0 Then c2 = c1
        If r1 > r2 Then r = r1 : r1 = r2 : r2 = r
        If c1 > c2 Then c = c1 : c1 = c2 : c2 = c
        Try
            For r = r1 To r2
                For c = c1 To c2
                    crStyle = grid.GetCellRange(r, c)
                    ' Only this cell's style reference is removed; the shared named style is left
                    ' intact for the other cells using that style name.
                    If crStyle.Style IsNot Nothing Then crStyle.Style = Nothing
                Next
            Next
        Catch
            Err.Clear()
        End Try
    End Sub
    Public Sub SetGridStyleClear(ByRef grid As C1FlexGrid, ByVal r1 As Integer, ByVal c1 As Integer)
        SetGridStyleClear(grid, r1, c1, r1, c1)
    End Sub
#Region "グリッドマトリックスのスタイルを変更する"
    ''' <summary>
    ''' Builds a CellStyle named after its own tokens: "BC:255_TA:RC_TYPE:DECIMALCOMMA" gives
    ''' BackColor FromOle(255), which is red, RightCenter alignment, and Decimal data shown as
    ''' "#,##0". Token values cannot contain "_", since that is the separator.
    ''' </summary>
    Private Function MakeGridStyle(ByRef gridTarget As C1FlexGrid, ByVal sStyleName As String) As CellStyle
        Dim cs As CellStyle = Nothing
        Dim sTmp() As String
        '-----スタイルの重複チェック-----
        For i As Integer = 0 To gridTarget.Styles.Count - 1
            If gridTarget.Styles(i).Name.ToUpper(CultureInfo.CurrentCulture) = sStyleName.ToUpper(CultureInfo.CurrentCulture) Then
                ' A style with the same name in any case is removed first, so Add does not meet an
                ' existing name.
                gridTarget.Styles.Remove(i)
                Exit For
            End If
        Next
        '----- スタイル名設定 -----
        cs = gridTarget.Styles.Add(sStyleName)
        '----- スタイル設定 -----
        sTmp = Split(sStyleName, "_")
        ' Empty pieces and NORMAL are skipped, and tokens with no recognized prefix, such as the
        ' LEVEL or NIDAN tokens, add nothing to the style.
        For i As Integer = 0 To sTmp.Length - 1
            Select Case sTmp(i).ToUpper(CultureInfo.CurrentCulture)
                Case "NORMAL", ""
                Case Else
                    If Left(sTmp(i), 3) = "FC:" Then
                        ' The text after "FC:" is turned into an OLE color number through
                        ' ThatsNullInt with 0 as the fallback, and FromOle converts it.
                        cs.ForeColor = ColorTranslator.FromOle(ThatsNullInt(Mid(sTmp(i), 4), 0))
                    ElseIf Left(sTmp(i), 3) = "BC:" Then
                        cs.BackColor = ColorTranslator.FromOle(ThatsNullInt(Mid(sTmp(i), 4), 0))
                    ElseIf Left(sTmp(i), 3) = "TA:" Then
                        Dim textAlignValue As TextAlignEnum
                        Select Case Mid(sTmp(i), 4, 2)
                            Case "CB" : textAlignValue = TextAlignEnum.CenterBottom
                            Case "CC" : textAlignValue = TextAlignEnum.CenterCenter
                            Case "CT" : textAlignValue = TextAlignEnum.CenterTop
                            Case "GB" : textAlignValue = TextAlignEnum.GeneralBottom
                            Case "GC" : textAlignValue = TextAlignEnum.GeneralCenter
                            Case "GT" : textAlignValue = TextAlignEnum.GeneralTop
                            Case "LB" : textAlignValue = TextAlignEnum.LeftBottom
                            Case "LC" : textAlignValue = TextAlignEnum.LeftCenter
                            Case "LT" : textAlignValue = TextAlignEnum.LeftTop
                            Case "RB" : textAlignValue = TextAlignEnum.RightBottom
                            Case "RC" : textAlignValue = TextAlignEnum.RightCenter
                            Case "RT" : textAlignValue = TextAlignEnum.RightTop
                            Case Else : textAlignValue = TextAlignEnum.LeftTop
                        End Select
                        ' LeftTop doubles as the "unknown code" result, so "TA:LT" and
                        ' unrecognized codes both leave TextAlign unset.
                        If textAlignValue <> TextAlignEnum.LeftTop Then cs.TextAlign = textAlignValue
                    ElseIf Left(sTmp(i), 5) = "TYPE:" Then
                        ' The type name may be up to 100 characters after "TYPE:" and is compared
                        ' case-insensitively.
                        Select Case Mid(sTmp(i), 6, 100).ToUpper(CultureInfo.CurrentCulture)
                            Case "DECIMAL"
                                cs.DataType = Type.GetType("System.Decimal")
                            Case "DECIMALCOMMA"
                                cs.DataType = Type.GetType("System.Decimal")
                                cs.Format = "#,##0"
                        End Select
                    ElseIf Left(sTmp(i), 3) = "TE:" Then
                        Dim textEffectValue As TextEffectEnum
                        Select Case Mid(sTmp(i), 4)
                            Case "FLAT" : textEffectValue = TextEffectEnum.Flat
                            Case "INSET" : textEffectValue = TextEffectEnum.Inset
                            Case "RAISED" : textEffectValue = TextEffectEnum.Raised
                            Case Else : textEffectValue = TextEffectEnum.Flat
                        End Select
                        If textEffectValue <> TextEffectEnum.Flat Then cs.TextEffect = textEffectValue
                    ElseIf Left(sTmp(i), 3) = "IA:" Then
                        Dim imageAlignValue As ImageAlignEnum
                        Select Case Mid(sTmp(i), 4, 2)
                            Case "CB" : imageAlignValue = ImageAlignEnum.CenterBottom
                            Case "CC" : imageAlignValue = ImageAlignEnum.CenterCenter
                            Case "CT" : imageAlignValue = ImageAlignEnum.CenterTop
                            Case "LB" : imageAlignValue = ImageAlignEnum.LeftBottom
                            Case "LC" : imageAlignValue = ImageAlignEnum.LeftCenter
                            Case "LT" : imageAlignValue = ImageAlignEnum.LeftTop
                            Case "RB" : imageAlignValue = ImageAlignEnum.RightBottom
                            Case "RC" : imageAlignValue = ImageAlignEnum.RightCenter
                            Case "RT" : imageAlignValue = ImageAlignEnum.RightTop
                            Case Else : imageAlignValue = ImageAlignEnum.LeftTop
                        End Select
                        If imageAlignValue <> ImageAlignEnum.LeftTop Then cs.ImageAlign = imageAlignValue
                    End If
            End Select
        Next
        Return cs
    End Function
    ''' <summary>
    ''' Produces a canonical style name: at most one token per group, emitted in the fixed order
    ''' LEVEL1-4/NIDAN/BC, RED/FC, TA, TYPE, TE, IA. With this, "FC:1_BC:2" and "BC:2_FC:1" both
    ''' become "BC:2_FC:1" and share one style.
    ''' </summary>
    Private Function SortStyleName(ByVal sStyleName As String, ByVal bNormal As Boolean, ByRef gridTarget As C1FlexGrid) As String
        Dim sTmp() As String
        Dim sSearch As String = ""
        Dim sStyleNew As String = ""
        Dim kbn As Integer
        Dim bOK(5) As Boolean
        sTmp = Split(sStyleName, "_")
        bOK(0) = False
        bOK(1) = False
        bOK(2) = False
        bOK(3) = False
        bOK(4) = False
        bOK(5) = False

        ' bOK marks groups already filled. Pre-filling groups 0 and 1 makes the first pass reject
        ' every background and foreground token.
        If bNormal Then
            bOK(0) = True
            bOK(1) = True
        End If
        ' First pass: each token goes to the first search string it equals or starts with. Group 0
        ' is LEVEL1-4, NIDAN and BC:; group 1 is RED and FC:; groups 2-5 are TA:, TYPE:, TE: and
        ' IA:. Only the first token per group is kept, and unmatched tokens are dropped. For
        ' "_FC:1_FC:9_BC:2", "FC:9" loses to the earlier "FC:1".
        For i As Integer = 0 To sTmp.Length - 1
            For j As Integer = 0 To 100
                Select Case j
                    Case 0
                        sSearch = "LEVEL1"
                        kbn = 0
                    Case 1
                        sSearch = "LEVEL2"
                        kbn = 0
                    Case 2
                        sSearch = "LEVEL3"
                        kbn = 0
                    Case 3
                        sSearch = "LEVEL4"
                        kbn = 0
                    Case 4
                        sSearch = "NIDAN"
                        kbn = 0
                    Case 5
                        sSearch = "BC:"
                        kbn = 0
                    Case 6
                        sSearch = "RED"
                        kbn = 1
                    Case 7
                        sSearch = "FC:"
                        kbn = 1
                    Case 8
                        sSearch = "TA:"
                        kbn = 2
                    Case 9
                        sSearch = "TYPE:"
                        kbn = 3
                    Case 10
                        sSearch = "TE:"
                        kbn = 4
                    Case 11
                        sSearch = "IA:"
                        kbn = 5
                    Case Else
                        Exit For
                End Select
                ' A group already taken skips its search strings, so later tokens of that group
                ' cannot match and fall through to the next group or are dropped.
                If Not bOK(kbn) Then
                    If sTmp(i).ToUpper(CultureInfo.CurrentCulture) = sSearch Then
                        sStyleNew = sStyleNew & "_" & sSearch
                        bOK(kbn) = True
                        Exit For
                    ElseIf Left(sTmp(i).ToUpper(CultureInfo.CurrentCulture), sSearch.Length) = sSearch Then
                        ' A value of NORMAL is turned into a concrete color: "BC:NORMAL" uses the
                        ' Alternate style's back color and "FC:NORMAL" the Normal style's fore
                        ' color, both written as OLE numbers.
                        If sTmp(i).ToUpper(CultureInfo.CurrentCulture).Substring(sSearch.Length) = "NORMAL" Then
                            Select Case kbn
                                Case 0
                                    sTmp(i) = "BC:" & ColorTranslator.ToOle(gridTarget.Styles.Alternate.BackColor)
                                Case 1
                                    sTmp(i) = "FC:" & ColorTranslator.ToOle(gridTarget.Styles.Normal.ForeColor)
                            End Select
                        End If
                        sStyleNew = sStyleNew & "_" & sTmp(i).ToUpper(CultureInfo.CurrentCulture)
                        bOK(kbn) = True
                        Exit For
                    End If
                End If
            Next
        Next
        ' Second pass: for each search string in fixed order, it appends the first surviving token
        ' that equals it or starts with it, joined by "_", which gives the group order described
        ' above.
        sTmp = Split(sStyleNew, "_")
        sStyleNew = ""
        For j As Integer = 0 To 100
            Select Case j
                Case 0
                    sSearch = "LEVEL1"
                Case 1
                    sSearch = "LEVEL2"
                Case 2
                    sSearch = "LEVEL3"
                Case 3
                    sSearch = "LEVEL4"
                Case 4
                    sSearch = "NIDAN"
                Case 5
                    sSearch = "BC:"
                Case 6
                    sSearch = "RED"
                Case 7
                    sSearch = "FC:"
                Case 8
                    sSearch = "TA:"
                Case 9
                    sSearch = "TYPE:"
                Case 10
                    sSearch = "TE:"
                Case 11
                    sSearch = "IA:"
                Case Else
                    Exit For
            End Select
            For i As Integer = 0 To sTmp.Length - 1
                If sTmp(i).ToUpper(CultureInfo.CurrentCulture) = sSearch Then
                    sStyleNew = sStyleNew & sTmp(i) & "_"
                    Exit For
                ElseIf sTmp(i).Length > sSearch.Length Then
                    If Left(sTmp(i).ToUpper(CultureInfo.CurrentCulture), sSearch.Length) = sSearch Then
                        sStyleNew = sStyleNew & sTmp(i).ToUpper(CultureInfo.CurrentCulture) & "_"
                        Exit For
                    End If
                End If
            Next
        Next
        ' Drops the trailing "_"; an input with no kept tokens gives "".
        If sStyleNew.Length > 0 Then sStyleNew = sStyleNew.Substring(0, sStyleNew.Length - 1)
        Return sStyleNew
    End Function
    ''' <summary>
    ''' Name of a cell style, or "" when there is none.
    ''' </summary>
    Private Function GetStyleName(ByVal cs As CellStyle) As String
        Dim sStyleName As String
        If cs Is Nothing Then
            sStyleName = ""
        Else
            sStyleName = cs.Name
        End If
        Return sStyleName
    End Function
    ''' <summary>
    ''' Takes a style whose contents no longer match its name out of grid.Styles, so the next
    ''' request for that name builds a fresh style.
    ''' </summary>
    Private Sub RemoveGridStyle(ByRef grid As C1FlexGrid, ByVal cs As CellStyle)
        ' Matches by object identity rather than by name, so only that exact style object is
        ' removed.
        For i As Integer = 0 To grid.Styles.Count - 1
            If grid.Styles(i) Is cs Then
                grid.Styles.Remove(i)
                Exit For
            End If
        Next
    End Sub
#End Region
End Module
