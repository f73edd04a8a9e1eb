' Keeps a table of head records in an in-memory DataTable and exposes one row at a time through
' typed properties. The constructor builds the whole column schema but adds no rows. Each property
' then reads or writes the column of the same name on the row at index mlCurrentPos, but only
' after CheckCurrentPosition accepts that position. When the check fails, getters return a
' fallback (0 for Integer, the text "0" for String) and setters do nothing. Setting HeadNo or ID
' to a different value raises bNeedSort. No property moves mlCurrentPos, so it must already point
' at the intended row before any property is used.
Partial Public Class classDataHead
    ''' <summary>
    ''' The single backing table. Every property indexes its Rows collection directly, so rows are
    ''' reached in the order they were added, not in any sorted or filtered order.
    ''' </summary>
    Private dtHead As DataTable = New DataTable
    ''' <summary>
    ''' Set to dtHead.DefaultView in the constructor. A sort or filter applied through this view
    ''' does not reorder dtHead.Rows, and dtHead.Rows is what the properties use, so mlCurrentPos
    ''' keeps pointing at the same row whatever the view shows.
    ''' </summary>
    Private dvHead As DataView
    ''' <summary>
    ''' Zero-based row index that every property uses to pick its row. It starts at 0, so once a row
    ''' exists the first row is the one in use. The properties only read it and never change it.
    ''' </summary>
    Private mlCurrentPos As Long = 0
    Private mlRemainPos() As Long
    Private mlRemainPosCount As Long
    Private mbNoMatch As Boolean = True
    ''' <summary>
    ''' Becomes True when the HeadNo or ID setter writes a value different from the one stored.
    ''' Those setters only ever set it to True and never clear it.
    ''' </summary>
    Private bNeedSort As Boolean = False

    ''' <summary>
    ''' Builds the schema once. The order of the Add calls fixes each column's ordinal position, so
    ''' anything that reads columns by index depends on this exact order. The table has no rows when
    ''' the constructor finishes.
    ''' </summary>
    Public Sub New()
        ' The view is taken before any column exists. DefaultView stays bound to dtHead, so it
        ' follows the columns added below.
        dvHead = dtHead.DefaultView

        ' One variable is reused for every column, but each block assigns a new DataColumn before
        ' setting it up. That matters because a DataTable rejects adding the same column object
        ' twice.
        Dim col As DataColumn

        ' Create primitive column features.
        col = New DataColumn
        ' Looking the type up by name gives Int32. HeadNo and ID are the integer columns whose
        ' setters can raise bNeedSort.
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "HeadNo"
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "ID"
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Code"
        ' For string columns, MaxLength is checked when a value is assigned to a row. A Code
        ' longer than 200 characters makes the assignment throw, and the Code setter does not
        ' catch it.
        col.MaxLength = 200
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ReCode"
        col.MaxLength = 200
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "NowCode"
        col.MaxLength = 200
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Level0"
        ' The Level columns, hName and hStand share the 255-character limit. A 256-character value
        ' throws when it is written.
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Level1"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Level2"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Level3"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "hName"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "hStand"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "hUnit"
        ' hUnit has the tightest text limit. A 12-character value is stored, while a 13-character
        ' value throws when the hUnit setter writes it.
        col.MaxLength = 12
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        ' Quantities, prices and totals are stored as text of up to 50 characters, not as numbers.
        ' Any arithmetic on them must parse them first, and the string getters' fallback "0" is
        ' itself parseable.
        col.ColumnName = "Quantity1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Price1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Total1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Quantity2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Price2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Total2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Quantity3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Price3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Total3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Quantity4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Price4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Total4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        ' The FPrice/FTotal, SPrice/STotal, ZPrice/ZTotal and KPrice/KTotal groups repeat the
        ' Price/Total pattern for indexes 1 to 4, each as 50-character text.
        col.ColumnName = "FPrice1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FTotal1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FPrice2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FTotal2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FPrice3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FTotal3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FPrice4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "FTotal4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "SPrice1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "STotal1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "SPrice2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "STotal2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "SPrice3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "STotal3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "SPrice4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "STotal4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZPrice1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZTotal1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZPrice2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZTotal2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZPrice3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZTotal3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZPrice4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ZTotal4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        ' The eight Outline columns use the same 255-character limit as the Level and name
        ' columns.
        col.ColumnName = "Outline1"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline2"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline3"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline4"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline5"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline6"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline7"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Outline8"
        col.MaxLength = 255
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "hStand1"
        ' hStand1 and hStand2 are separate columns from hStand and allow only 127 characters each.
        ' A 128-character value throws on write.
        col.MaxLength = 127
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "hStand2"
        col.MaxLength = 127
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UserCode"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Reference"
        ' Reference has its own 64-character limit, so a value that fits UserCode's 50 may still
        ' fail here only above 64.
        col.MaxLength = 64
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Makeday"
        ' Makeday is text capped at 10 characters. Any longer string makes the row assignment
        ' throw.
        col.MaxLength = 10
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "NewReCode"
        ' NewReCode and NewNowCode use the same 200-character limit as ReCode and NowCode, so a
        ' value copied between the pairs always fits.
        col.MaxLength = 200
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "NewNowCode"
        col.MaxLength = 200
        dtHead.Columns.Add(col)

        col = New DataColumn
        ' ChangeFlg is an Int32 column, unlike the text-based price columns around it.
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "ChangeFlg"
        dtHead.Columns.Add(col)

        col = New DataColumn
        ' This is the only Boolean column. Its name is kept exactly as written, so any lookup by
        ' name must match these characters.
        col.DataType = System.Type.GetType("System.Boolean")
        col.ColumnName = "表示"
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        ' Here UKPrice and UGPrice alternate for indexes 1 to 4, rather than the Price-then-Total
        ' pairing used by the other groups.
        col.ColumnName = "UKPrice1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UGPrice1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UKPrice2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UGPrice2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UKPrice3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UGPrice3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UKPrice4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "UGPrice4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KPrice1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KTotal1"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KPrice2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KTotal2"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KPrice3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KTotal3"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KPrice4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "KTotal4"
        col.MaxLength = 50
        dtHead.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' Integer view of HeadNo on the current row. When the position check fails it returns 0, which
    ''' a caller cannot tell apart from a stored 0.
    ''' </summary>
    Public Property HeadNo As Integer
        Get
            Dim lngTmp As Integer = 0
            If CheckCurrentPosition() Then
                ' The row is found through dtHead.Rows and not dvHead, so sorting the view never
                ' changes which row mlCurrentPos selects.
                lngTmp = ThatsNullNum(dtHead.Rows(mlCurrentPos)("HeadNo"), 0)
            End If
            Return lngTmp
        End Get
        Set(ByVal value As Integer)
            ' If the position check fails, the assignment is dropped silently: nothing is written,
            ' nothing is thrown and bNeedSort is unchanged.
            If CheckCurrentPosition() Then
                ' Worked example: stored HeadNo is 5 and the new value is 7. They differ, so
                ' bNeedSort becomes True. Assigning 5 again leaves the flag as it was, but the
                ' cell is still written.
                If ThatsNullNum(dtHead.Rows(mlCurrentPos)("HeadNo"), 0) <> value Then
                    ' Index routine column changed.
                    bNeedSort = True
                End If
                ' The cell is assigned on every accepted call, even when the value is unchanged,
                ' so the column-change events of the DataTable still fire.
                dtHead.Rows(mlCurrentPos)("HeadNo") = ThatsNullNum(value, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as HeadNo. ID is the other column whose change raises bNeedSort.
    ''' </summary>
    Public Property ID As Integer
        Get
            Dim lngTmp As Integer = 0
            If CheckCurrentPosition() Then
                ' When the position check fails the result stays 0, so an ID of 0 can mean either
                ' a stored 0 or no valid row.
                lngTmp = ThatsNullNum(dtHead.Rows(mlCurrentPos)("ID"), 0)
            End If
            Return lngTmp
        End Get
        Set(ByVal value As Integer)
            If CheckCurrentPosition() Then
                ' Example: stored ID is 12. Setting 12 leaves bNeedSort alone, while setting 13
                ' turns it on. A flag raised earlier is not cleared by setting the value back to
                ' 12.
                If ThatsNullNum(dtHead.Rows(mlCurrentPos)("ID"), 0) <> value Then
                    ' Index routine column changed.
                    bNeedSort = True
                End If
                dtHead.Rows(mlCurrentPos)("ID") = ThatsNullNum(value, 0)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every string property has this shape: read or write the like-named column of the current
    ''' row, passing the value through ThatsNull both ways.
    ''' </summary>
    Public Property Code As String
        Get
            ' The fallback is the text "0", not an empty string. Code therefore returns "0"
            ' whenever CheckCurrentPosition rejects the position.
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Code"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            ' Only the HeadNo and ID setters touch bNeedSort, so editing Code never marks the row
            ' order as stale.
            If CheckCurrentPosition() Then
                ' Whatever ThatsNull returns must still fit the 200-character limit, or this
                ' assignment throws.
                dtHead.Rows(mlCurrentPos)("Code") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' ReCode follows the same fallback and write rules as Code, including the 200-character cap.
    ''' </summary>
    Public Property ReCode As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("ReCode"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                ' A failed position check makes this write a no-op, so a caller cannot tell from
                ' ReCode alone whether it was stored.
                dtHead.Rows(mlCurrentPos)("ReCode") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' NowCode uses the same pattern and limit as Code and ReCode.
    ''' </summary>
    Public Property NowCode As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("NowCode"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("NowCode") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Level0 to Level3 are four parallel properties, each capped at 255 characters when written.
    ''' </summary>
    Public Property Level0 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                ' A Level getter returns "0" when there is no valid row, so a "0" level may come
                ' from the fallback and not from the data.
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Level0"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Level0") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read and write path as Level0, on column Level1.
    ''' </summary>
    Public Property Level1 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Level1"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Level1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read and write path as Level0, on column Level2.
    ''' </summary>
    Public Property Level2 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Level2"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Level2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read and write path as Level0, on column Level3.
    ''' </summary>
    Public Property Level3 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Level3"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Level3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' hName uses the 255-character limit. Writing a longer name throws inside the setter.
    ''' </summary>
    Public Property hName As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("hName"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("hName") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' hStand maps only to the 255-character hStand column, not to the 127-character hStand1 and
    ''' hStand2.
    ''' </summary>
    Public Property hStand As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("hStand"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("hStand") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' hUnit accepts at most 12 characters. For example, a 15-character unit throws when written
    ''' instead of being shortened.
    ''' </summary>
    Public Property hUnit As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("hUnit"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                ' The unit text is stored unchanged apart from the ThatsNull pass, with no
                ' trimming to fit the 12-character limit.
                dtHead.Rows(mlCurrentPos)("hUnit") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity1 is plain text. Any numeric meaning is left to whoever parses it, and the no-row
    ''' fallback is "0".
    ''' </summary>
    Public Property Quantity1 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity1"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Quantity1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price1 has the same text handling and 50-character cap as Quantity1.
    ''' </summary>
    Public Property Price1 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Price1"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Price1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total1 is stored independently of Quantity1 and Price1. Nothing here computes it from them,
    ''' so a caller must write it explicitly.
    ''' </summary>
    Public Property Total1 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Total1"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Total1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity2 starts the second Quantity/Price/Total set, with the same 50-character rules.
    ''' </summary>
    Public Property Quantity2 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity2"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Quantity2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price2 has the same behaviour as Price1, on its own column.
    ''' </summary>
    Public Property Price2 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Price2"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Price2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total2 is written only through this setter. Changing Quantity2 or Price2 does not update it.
    ''' </summary>
    Public Property Total2 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Total2"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Total2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity3 starts the third set, with the same rules as Quantity1.
    ''' </summary>
    Public Property Quantity3 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity3"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Quantity3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price3 has the same behaviour as Price1.
    ''' </summary>
    Public Property Price3 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Price3"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Price3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total3, like the other totals, is not derived from its quantity and price.
    ''' </summary>
    Public Property Total3 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Total3"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Total3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quantity4 starts the fourth and last numbered set.
    ''' </summary>
    Public Property Quantity4 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Quantity4"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Quantity4") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price4 has the same behaviour as Price1.
    ''' </summary>
    Public Property Price4 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Price4"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Price4") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Total4 is stored as text. A value over 50 characters throws on write.
    ''' </summary>
    Public Property Total4 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("Total4"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("Total4") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FPrice1 opens the F group. It is read and written the same way as Price1, through its own
    ''' column.
    ''' </summary>
    Public Property FPrice1 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice1"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("FPrice1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FTotal1 pairs with FPrice1 but is stored independently of it.
    ''' </summary>
    Public Property FTotal1 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal1"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("FTotal1") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FPrice2 has the same pattern as FPrice1.
    ''' </summary>
    Public Property FPrice2 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice2"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("FPrice2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FTotal2 has the same pattern as FTotal1.
    ''' </summary>
    Public Property FTotal2 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal2"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("FTotal2") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FPrice3 has the same pattern as FPrice1.
    ''' </summary>
    Public Property FPrice3 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("FPrice3"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("FPrice3") = ThatsNull(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' FTotal3 has the same pattern as FTotal1. When no row is valid, its getter returns "0" like
    ''' every string property.
    ''' </summary>
    Public Property FTotal3 As String
        Get
            Dim strTmp As String = "0"
            If CheckCurrentPosition() Then
                strTmp = ThatsNull(dtHead.Rows(mlCurrentPos)("FTotal3"))
            End If
            Return strTmp
        End Get
        Set(ByVal value As String)
            If CheckCurrentPosition() Then
                dtHead.Rows(mlCurrentPos)("FTotal3") = ThatsNull(value)
            End If
        End Set
    End Property

End Class
