' Defines the in-memory table layouts the program works with. The "StreamTj" table holds rows with
' page, report and order numbers, an operator string, text, two coordinate pairs and a decimal Tfs
' value. The "StreamHead" table holds per-report line data: level texts, quantities, prices,
' totals and sixteen free text columns. InitWorkDataSet replaces both module-wide tables with new,
' empty ones carrying these columns, so any rows held before are dropped. InitWorkDataSetTj gives
' a caller its own table with the StreamTj columns, separate from gdtTj.
Option Strict On

Friend Module ModuleDataBase
    ''' <summary>
    ''' Shared StreamTj table; it is Nothing until InitWorkDataSet runs.
    ''' </summary>
    Friend gdtTj As DataTable
    ''' <summary>
    ''' Shared StreamHead table; InitWorkDBStreamHead writes to this field directly, so it must be
    ''' assigned first.
    ''' </summary>
    Friend gdtHead As DataTable

    Friend Sub InitWorkDataSet()
        gdtTj = New DataTable
        gdtTj.Clear()
        InitWorkDBStreamTj(gdtTj)

        ' The new table has to be stored in gdtHead before the next call, because
        ' InitWorkDBStreamHead adds columns to gdtHead rather than to a parameter.
        gdtHead = New DataTable
        gdtHead.Clear()
        InitWorkDBStreamHead()

    End Sub

    ''' <summary>
    ''' Because targetDt is ByRef, the caller's variable ends up pointing at the new table, and
    ''' whatever table it referred to before is left unchanged.
    ''' </summary>
    Friend Sub InitWorkDataSetTj(ByRef targetDt As DataTable)
        targetDt = New DataTable
        targetDt.Clear()
        InitWorkDBStreamTj(targetDt)

    End Sub

    ''' <summary>
    ''' Columns are added without checking for existing ones, so running this on a table that
    ''' already has them raises a duplicate-name error.
    ''' </summary>
    Private Sub InitWorkDBStreamTj(ByRef targetDt As DataTable)
        targetDt.TableName = "StreamTj"
        targetDt.Columns.Add("PageNo", Type.GetType("System.Int32"))
        targetDt.Columns.Add("ReportId", Type.GetType("System.Int32"))
        targetDt.Columns.Add("ObjOrder", Type.GetType("System.Int32"))
        ' MaxLength caps stored strings, so assigning an Operator longer than 64 characters raises
        ' an ArgumentException.
        targetDt.Columns.Add("Operator", Type.GetType("System.String")).MaxLength = 64
        targetDt.Columns.Add("Text", Type.GetType("System.String")).MaxLength = 255
        targetDt.Columns.Add("X1", Type.GetType("System.Decimal"))
        targetDt.Columns.Add("Y1", Type.GetType("System.Decimal"))
        targetDt.Columns.Add("X2", Type.GetType("System.Decimal"))
        targetDt.Columns.Add("Y2", Type.GetType("System.Decimal"))
        ' Columns sit in the order added, so index-based access sees PageNo at 0 and Tfs at 9.
        targetDt.Columns.Add("Tfs", Type.GetType("System.Decimal"))

    End Sub

    Private Sub InitWorkDBStreamHead()
        gdtHead.TableName = "StreamHead"
        gdtHead.Columns.Add("ReportId", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("ReportNo", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("LineNo", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("PageNo", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("Musi", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("BodyDelimiter", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("Level0", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("Level1", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("Level2", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("Level3", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("hName", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("hStand", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("hUnit", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("Quantity1", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Quantity2", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Price1", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Price2", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Total1", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Total2", Type.GetType("System.Decimal"))
        gdtHead.Columns.Add("Outline1", Type.GetType("System.String")).MaxLength = 255
        gdtHead.Columns.Add("UserCode", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("UserCodeType", Type.GetType("System.Int32"))
        gdtHead.Columns.Add("KanriCode", Type.GetType("System.String")).MaxLength = 255
        ' Temp1 to Temp16 set no MaxLength, so unlike the other string columns their length is not
        ' capped.
        gdtHead.Columns.Add("Temp1", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp2", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp3", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp4", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp5", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp6", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp7", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp8", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp9", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp10", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp11", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp12", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp13", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp14", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp15", Type.GetType("System.String"))
        gdtHead.Columns.Add("Temp16", Type.GetType("System.String"))
        ' A Byte column, so stored values must fit 0 to 255.
        gdtHead.Columns.Add("IsPackage", Type.GetType("System.Byte"))

    End Sub

End Module
