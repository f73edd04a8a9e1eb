' Stand-in for ComponentOne C1.C1Excel: C1XLBook and its sheets and cells, reading and writing .xls/.xlsx
' workbooks through NPOI. A cell past the last row or column reads as an empty cell.

Namespace C1.C1Excel

    Public Class C1XLBook
        Implements IDisposable

        Private _workbook As NpoiSS.IWorkbook
        Private ReadOnly _sheets As New XLSheetCollection(Me)

        ''' <summary>
        ''' A new book has no workbook and no sheets until Load is called, so Sheets(0) fails on a
        ''' book that was never loaded. C1Excel's C1XLBook starts with one empty sheet.
        ''' </summary>
        Public Sub New()
        End Sub

        Public ReadOnly Property Sheets As XLSheetCollection
            Get
                Return _sheets
            End Get
        End Property

        Friend ReadOnly Property Workbook As NpoiSS.IWorkbook
            Get
                Return _workbook
            End Get
        End Property

        ''' <summary>Reads a workbook (.xls or .xlsx, told apart by content).</summary>
        Public Sub Load(fileName As String)
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Load(fs)
            End Using
        End Sub

        Public Sub Load(stream As IO.Stream)
            _workbook = NpoiSS.WorkbookFactory.Create(stream)
            _sheets.Reload()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _workbook IsNot Nothing Then
                Try
                    _workbook.Close()
                Catch
                End Try
            End If
            _workbook = Nothing
        End Sub
    End Class

    Public Class XLSheetCollection
        Implements IEnumerable

        Private ReadOnly _book As C1XLBook
        Private ReadOnly _list As New List(Of XLSheet)

        Friend Sub New(book As C1XLBook)
            _book = book
        End Sub

        Friend Sub Reload()
            _list.Clear()
            If _book.Workbook Is Nothing Then Return
            For i As Integer = 0 To _book.Workbook.NumberOfSheets - 1
                _list.Add(New XLSheet(_book.Workbook.GetSheetAt(i)))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As XLSheet
            Get
                Return _list(index)
            End Get
        End Property

        ''' <summary>The sheet of that name, or Nothing.</summary>
        Default Public ReadOnly Property Item(name As String) As XLSheet
            Get
                For Each s As XLSheet In _list
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class XLSheet
        Private ReadOnly _sheet As NpoiSS.ISheet
        Private ReadOnly _rows As XLRowCollection
        Private ReadOnly _cols As XLColumnCollection
        Private _merged As List(Of XLCellRange)

        Friend Sub New(sheet As NpoiSS.ISheet)
            _sheet = sheet
            _rows = New XLRowCollection(Me)
            _cols = New XLColumnCollection(Me)
        End Sub

        Friend ReadOnly Property NpoiSheet As NpoiSS.ISheet
            Get
                Return _sheet
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _sheet.SheetName
            End Get
        End Property

        Public ReadOnly Property Rows As XLRowCollection
            Get
                Return _rows
            End Get
        End Property

        Public ReadOnly Property Columns As XLColumnCollection
            Get
                Return _cols
            End Get
        End Property

        ''' <summary>The cell at (row, col), 0-based; past the used area it is an empty cell.</summary>
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As XLCell
            Get
                ' Reading a cell never adds its row or cell to the workbook; only setting Value
                ' creates them. C1Excel's indexer creates the cell as soon as it is accessed.
                Return New XLCell(Me, row, col)
            End Get
        End Property

        Public ReadOnly Property MergedCells As IList(Of XLCellRange)
            Get
                If _merged Is Nothing Then
                    _merged = New List(Of XLCellRange)
                    For i As Integer = 0 To _sheet.NumMergedRegions - 1
                        Dim a As NPOI.SS.Util.CellRangeAddress = _sheet.GetMergedRegion(i)
                        _merged.Add(New XLCellRange(a.FirstRow, a.LastRow, a.FirstColumn, a.LastColumn))
                    Next
                End If
                Return _merged
            End Get
        End Property

        Friend Function RowCount() As Integer
            If _sheet.PhysicalNumberOfRows = 0 Then Return 0
            Return _sheet.LastRowNum + 1
        End Function

        Private _colCount As Integer = -1

        Friend Sub CellsChanged()
            _colCount = -1
        End Sub

        Friend Function ColCount() As Integer
            If _colCount >= 0 Then Return _colCount
            Dim n As Integer = 0
            Dim e As IEnumerator = _sheet.GetRowEnumerator()
            While e.MoveNext()
                Dim r As NpoiSS.IRow = CType(e.Current, NpoiSS.IRow)
                If r.LastCellNum > n Then n = r.LastCellNum
            End While
            _colCount = n
            Return n
        End Function
    End Class

    Public Class XLRowCollection
        Private ReadOnly _sheet As XLSheet

        Friend Sub New(sheet As XLSheet)
            _sheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _sheet.RowCount()
            End Get
        End Property
    End Class

    Public Class XLColumnCollection
        Private ReadOnly _sheet As XLSheet

        Friend Sub New(sheet As XLSheet)
            _sheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _sheet.ColCount()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' XLRow has no members here, while C1Excel's XLRow carries the row's height and style.
    ''' </summary>
    Public Class XLRow
    End Class

    ''' <summary>A block of cells: rows rowFrom..rowTo and columns colFrom..colTo.</summary>
    Public Class XLCellRange
        Public ReadOnly RowFrom As Integer
        Public ReadOnly RowTo As Integer
        Public ReadOnly ColumnFrom As Integer
        Public ReadOnly ColumnTo As Integer

        Public Sub New(rowFrom As Integer, rowTo As Integer, colFrom As Integer, colTo As Integer)
            Me.RowFrom = Math.Min(rowFrom, rowTo) : Me.RowTo = Math.Max(rowFrom, rowTo)
            ColumnFrom = Math.Min(colFrom, colTo) : ColumnTo = Math.Max(colFrom, colTo)
        End Sub

        Public Function Contains(rg As XLCellRange) As Boolean
            Return rg.RowFrom >= RowFrom AndAlso rg.RowTo <= RowTo AndAlso rg.ColumnFrom >= ColumnFrom AndAlso rg.ColumnTo <= ColumnTo
        End Function

        Public Function Contains(row As Integer, col As Integer) As Boolean
            Return row >= RowFrom AndAlso row <= RowTo AndAlso col >= ColumnFrom AndAlso col <= ColumnTo
        End Function
    End Class

    ''' <summary>A cell: its value (Double, String, Boolean, DateTime or Nothing) and its text as formatted.</summary>
    Public Class XLCell
        Private ReadOnly _sheet As XLSheet
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer
        Private Shared ReadOnly _formatter As New NpoiSS.DataFormatter(Globalization.CultureInfo.CurrentCulture)

        Friend Sub New(sheet As XLSheet, row As Integer, col As Integer)
            _sheet = sheet : _row = row : _col = col
        End Sub

        Private Function NpoiCell(create As Boolean) As NpoiSS.ICell
            If _row < 0 OrElse _col < 0 Then
                If create Then Throw New ArgumentOutOfRangeException("row")
                Return Nothing
            End If
            Dim r As NpoiSS.IRow = _sheet.NpoiSheet.GetRow(_row)
            If r Is Nothing Then
                If Not create Then Return Nothing
                r = _sheet.NpoiSheet.CreateRow(_row)
            End If
            Dim c As NpoiSS.ICell = r.GetCell(_col)
            If c Is Nothing AndAlso create Then c = r.CreateCell(_col) : _sheet.CellsChanged()
            Return c
        End Function

        Public Property Value As Object
            Get
                Dim c As NpoiSS.ICell = NpoiCell(False)
                If c Is Nothing Then Return Nothing
                Dim t As NpoiSS.CellType = c.CellType
                If t = NpoiSS.CellType.Formula Then t = c.CachedFormulaResultType
                Select Case t
                    Case NpoiSS.CellType.Numeric
                        If NpoiSS.DateUtil.IsCellDateFormatted(c) OrElse JapaneseEra.IsEraFormat(c.CellStyle.GetDataFormatString()) Then
                            Try
                                Return c.DateCellValue
                            Catch
                            End Try
                        End If
                        Return c.NumericCellValue
                    Case NpoiSS.CellType.String
                        Dim s As String = c.StringCellValue
                        If s Is Nothing OrElse s = "" Then Return Nothing
                        Return s
                    Case NpoiSS.CellType.Boolean
                        Return c.BooleanCellValue
                    Case NpoiSS.CellType.Error
                        Return NpoiSS.FormulaError.ForInt(c.ErrorCellValue).String
                End Select
                Return Nothing
            End Get
            Set(value As Object)
                Dim c As NpoiSS.ICell = NpoiCell(True)
                If value Is Nothing OrElse value Is DBNull.Value Then
                    c.SetBlank()
                ElseIf TypeOf value Is String Then
                    c.SetCellValue(CStr(value))
                ElseIf TypeOf value Is Boolean Then
                    c.SetCellValue(CBool(value))
                ElseIf TypeOf value Is DateTime Then
                    c.SetCellValue(CDate(value))
                ElseIf IsNumeric(value) Then
                    c.SetCellValue(CDbl(value))
                Else
                    c.SetCellValue(value.ToString())
                End If
            End Set
        End Property

        ''' <summary>The value as the workbook shows it (number format applied).</summary>
        Public ReadOnly Property Text As String
            Get
                Dim c As NpoiSS.ICell = NpoiCell(False)
                If c Is Nothing Then Return ""
                Dim t As NpoiSS.CellType = c.CellType
                If t = NpoiSS.CellType.Formula Then t = c.CachedFormulaResultType
                Try
                    Select Case t
                        Case NpoiSS.CellType.Numeric
                            Dim fmt As String = c.CellStyle.GetDataFormatString()
                            If JapaneseEra.IsEraFormat(fmt) Then Return JapaneseEra.Format(c.DateCellValue, fmt)
                            Return _formatter.FormatRawCellContents(c.NumericCellValue, c.CellStyle.DataFormat, fmt)
                        Case NpoiSS.CellType.String
                            Return If(c.StringCellValue, "")
                        Case NpoiSS.CellType.Boolean
                            Return If(c.BooleanCellValue, "TRUE", "FALSE")
                        Case NpoiSS.CellType.Error
                            Return NpoiSS.FormulaError.ForInt(c.ErrorCellValue).String
                    End Select
                Catch
                    Dim v As Object = Value
                    Return If(v Is Nothing, "", v.ToString())
                End Try
                Return ""
            End Get
        End Property
    End Class

    ''' <summary>Japanese-calendar date formats (g/gg/ggg era, e/ee era year), which NPOI leaves as plain numbers.</summary>
    Friend Module JapaneseEra
        Private ReadOnly Eras As (Start As DateTime, Letter As String, Name As String)() = {
            (New DateTime(2019, 5, 1), "R", "令和"), (New DateTime(1989, 1, 8), "H", "平成"),
            (New DateTime(1926, 12, 25), "S", "昭和"), (New DateTime(1912, 7, 30), "T", "大正"),
            (New DateTime(1868, 10, 23), "M", "明治")}

        ''' <summary>Whether the number format holds an era part (g or e outside quotes and brackets).</summary>
        Friend Function IsEraFormat(fmt As String) As Boolean
            If String.IsNullOrEmpty(fmt) Then Return False
            fmt = fmt.Replace("General", "").Replace("general", "").Replace("GENERAL", "")
            Dim inQuote As Boolean = False, inBracket As Boolean = False
            Dim hasG As Boolean = False, hasE As Boolean = False, hasDate As Boolean = False
            For i As Integer = 0 To fmt.Length - 1
                Dim ch As Char = fmt(i)
                If ch = """"c Then inQuote = Not inQuote : Continue For
                If inQuote Then Continue For
                If ch = "\"c Then i += 1 : Continue For
                If ch = "["c Then inBracket = True
                If ch = "]"c Then inBracket = False : Continue For
                If inBracket Then Continue For
                Select Case ch
                    Case "g"c : hasG = True
                    Case "e"c
                        ' e+00 / e-00 is a scientific number format.
                        If i + 1 >= fmt.Length OrElse (fmt(i + 1) <> "+"c AndAlso fmt(i + 1) <> "-"c) Then hasE = True
                    Case "m"c, "M"c, "d"c, "D"c : hasDate = True
                End Select
            Next
            Return hasG OrElse (hasE AndAlso hasDate)
        End Function

        Friend Function Format(d As DateTime, fmt As String) As String
            Dim era = Eras.FirstOrDefault(Function(e) d >= e.Start)
            If era.Name Is Nothing Then era = Eras(Eras.Length - 1)
            Dim eraYear As Integer = d.Year - era.Start.Year + 1
            Dim section As String = fmt.Split(";"c)(0)
            Dim sb As New System.Text.StringBuilder()
            Dim i As Integer = 0
            While i < section.Length
                Dim ch As Char = section(i)
                Dim run As Integer = 1
                While i + run < section.Length AndAlso Char.ToLowerInvariant(section(i + run)) = Char.ToLowerInvariant(ch) AndAlso "gemdyhs".IndexOf(Char.ToLowerInvariant(ch)) >= 0
                    run += 1
                End While
                Select Case Char.ToLowerInvariant(ch)
                    Case """"c
                        Dim q As Integer = section.IndexOf(""""c, i + 1)
                        If q < 0 Then q = section.Length
                        sb.Append(section, i + 1, q - i - 1)
                        i = q + 1 : Continue While
                    Case "\"c
                        If i + 1 < section.Length Then sb.Append(section(i + 1))
                        i += 2 : Continue While
                    Case "["c
                        Dim q As Integer = section.IndexOf("]"c, i)
                        i = If(q < 0, section.Length, q + 1) : Continue While
                    Case "g"c
                        sb.Append(If(run = 1, era.Letter, If(run = 2, era.Name.Substring(0, 1), era.Name)))
                    Case "e"c
                        sb.Append(If(run >= 2, eraYear.ToString("00"), eraYear.ToString()))
                    Case "y"c
                        sb.Append(If(run <= 2, (d.Year Mod 100).ToString("00"), d.Year.ToString()))
                    Case "m"c
                        sb.Append(If(run >= 2, d.Month.ToString("00"), d.Month.ToString()))
                    Case "d"c
                        sb.Append(If(run >= 2, d.Day.ToString("00"), d.Day.ToString()))
                    Case "h"c
                        sb.Append(If(run >= 2, d.Hour.ToString("00"), d.Hour.ToString()))
                    Case "s"c
                        sb.Append(If(run >= 2, d.Second.ToString("00"), d.Second.ToString()))
                    Case "_"c, "*"c
                        i += 2 : Continue While
                    Case Else
                        sb.Append(section, i, run)
                End Select
                i += run
            End While
            Return sb.ToString()
        End Function
    End Module

End Namespace
