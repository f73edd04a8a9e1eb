' Part of the stand-in for the Jet OLE DB provider (see OleDbConnection.vb): OleDbConnection.GetSchema("Tables"/"Columns")
' with the rows and columns of Jet's schema rowsets. TABLE_TYPE is "TABLE", "VIEW", "LINK" (linked tables, JetLinks.vb)
' or "SYSTEM TABLE" (the four MSys tables the Jet engine keeps in every database); restrictions are
' {catalog, schema, table name, table type / column name}.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetSchema
        Private Shared ReadOnly SystemTables As String() = {"MSysACEs", "MSysObjects", "MSysQueries", "MSysRelationships"}

        Private Shared Function Restriction(r As String(), i As Integer) As String
            If r Is Nothing OrElse r.Length <= i OrElse r(i) Is Nothing Then Return Nothing
            Return r(i)
        End Function

        ''' <summary>{name, type} of every table, view, link and system table of the database.</summary>
        Friend Shared Function TableList(con As OleDbConnection) As List(Of String())
            Dim l As New List(Of String())
            Using cmd As SqliteCommand = con.Sqlite.CreateCommand()
                cmd.CommandText = "SELECT name, type FROM main.sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite\_%' ESCAPE '\' UNION ALL SELECT name, 'tempview' FROM sqlite_temp_master WHERE type='view'"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim nm As String = r.GetString(0)
                        Dim ty As String = r.GetString(1)
                        If ty = "tempview" Then
                            If JetLinks.FindLink(con.FilePath, nm) IsNot Nothing Then Continue While
                            ty = "VIEW"
                        End If
                        l.Add(New String() {nm, If(ty = "table", "TABLE", "VIEW")})
                    End While
                End Using
            End Using
            For Each lk As String() In JetLinks.LinksOf(con.FilePath)
                l.Add(New String() {lk(0), "LINK"})
            Next
            For Each s As String In SystemTables
                l.Add(New String() {s, "SYSTEM TABLE"})
            Next
            l.Sort(Function(a, b)
                       Dim c As Integer = String.CompareOrdinal(a(1), b(1))
                       If c <> 0 Then Return c
                       Return String.Compare(a(0), b(0), StringComparison.OrdinalIgnoreCase)
                   End Function)
            Return l
        End Function

        Friend Shared Function Tables(con As OleDbConnection, restrictions As String()) As DataTable
            Dim dt As New DataTable("Tables")
            dt.Locale = Globalization.CultureInfo.InvariantCulture
            dt.Columns.Add("TABLE_CATALOG", GetType(String))
            dt.Columns.Add("TABLE_SCHEMA", GetType(String))
            dt.Columns.Add("TABLE_NAME", GetType(String))
            dt.Columns.Add("TABLE_TYPE", GetType(String))
            dt.Columns.Add("TABLE_GUID", GetType(Guid))
            dt.Columns.Add("DESCRIPTION", GetType(String))
            dt.Columns.Add("TABLE_PROPID", GetType(Long))
            dt.Columns.Add("DATE_CREATED", GetType(DateTime))
            dt.Columns.Add("DATE_MODIFIED", GetType(DateTime))
            Dim sName As String = Restriction(restrictions, 2)
            Dim sType As String = Restriction(restrictions, 3)
            For Each t As String() In TableList(con)
                If sName IsNot Nothing AndAlso Not String.Equals(sName, t(0), StringComparison.OrdinalIgnoreCase) Then Continue For
                If sType IsNot Nothing AndAlso Not String.Equals(sType, t(1), StringComparison.OrdinalIgnoreCase) Then Continue For
                ' TABLE_GUID, DESCRIPTION, TABLE_PROPID, DATE_CREATED and DATE_MODIFIED stay Null
                ' in every row, whereas Jet fills in the creation and modification dates of each
                ' object.
                dt.Rows.Add(DBNull.Value, DBNull.Value, t(0), t(1))
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        Friend Shared Function Columns(con As OleDbConnection, restrictions As String()) As DataTable
            Dim dt As New DataTable("Columns")
            dt.Locale = Globalization.CultureInfo.InvariantCulture
            dt.Columns.Add("TABLE_CATALOG", GetType(String))
            dt.Columns.Add("TABLE_SCHEMA", GetType(String))
            dt.Columns.Add("TABLE_NAME", GetType(String))
            dt.Columns.Add("COLUMN_NAME", GetType(String))
            dt.Columns.Add("COLUMN_GUID", GetType(Guid))
            dt.Columns.Add("COLUMN_PROPID", GetType(Long))
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            dt.Columns.Add("COLUMN_HASDEFAULT", GetType(Boolean))
            dt.Columns.Add("COLUMN_DEFAULT", GetType(String))
            dt.Columns.Add("COLUMN_FLAGS", GetType(Long))
            dt.Columns.Add("IS_NULLABLE", GetType(Boolean))
            dt.Columns.Add("DATA_TYPE", GetType(Integer))
            dt.Columns.Add("TYPE_GUID", GetType(Guid))
            dt.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Long))
            dt.Columns.Add("CHARACTER_OCTET_LENGTH", GetType(Long))
            dt.Columns.Add("NUMERIC_PRECISION", GetType(Integer))
            dt.Columns.Add("NUMERIC_SCALE", GetType(Short))
            dt.Columns.Add("DATETIME_PRECISION", GetType(Long))
            dt.Columns.Add("DESCRIPTION", GetType(String))
            Dim sName As String = Restriction(restrictions, 2)
            Dim sColumn As String = Restriction(restrictions, 3)
            For Each t As String() In TableList(con)
                If t(1) = "SYSTEM TABLE" Then Continue For
                If sName IsNot Nothing AndAlso Not String.Equals(sName, t(0), StringComparison.OrdinalIgnoreCase) Then Continue For
                Using cmd As SqliteCommand = con.Sqlite.CreateCommand()
                    cmd.CommandText = "PRAGMA table_info([" & t(0) & "])"
                    Try
                        Using r As SqliteDataReader = cmd.ExecuteReader()
                            While r.Read()
                                Dim col As String = r.GetString(1)
                                If sColumn IsNot Nothing AndAlso Not String.Equals(sColumn, col, StringComparison.OrdinalIgnoreCase) Then Continue While
                                Dim decl As String = If(r.IsDBNull(2), "", r.GetString(2))
                                Dim ty As Type = JetValue.TypeOf(decl)
                                Dim row As DataRow = dt.NewRow()
                                row("TABLE_NAME") = t(0)
                                row("COLUMN_NAME") = col
                                row("ORDINAL_POSITION") = CLng(r.GetInt32(0) + 1)
                                row("COLUMN_HASDEFAULT") = Not r.IsDBNull(4)
                                If Not r.IsDBNull(4) Then row("COLUMN_DEFAULT") = Convert.ToString(r.GetValue(4))
                                Dim notNull As Boolean = Convert.ToInt64(r.GetValue(3)) <> 0 OrElse Convert.ToInt64(r.GetValue(5)) <> 0
                                row("IS_NULLABLE") = Not notNull
                                row("DATA_TYPE") = CInt(If(ty Is GetType(String) OrElse ty Is GetType(Object), OleDbType.WChar, JetValue.OleDbTypeOf(ty)))
                                If ty Is GetType(String) OrElse ty Is GetType(Object) Then
                                    Dim n As Integer = JetValue.TextSize(decl)
                                    row("CHARACTER_MAXIMUM_LENGTH") = CLng(If(n = 536870910, 0, n))
                                    row("CHARACTER_OCTET_LENGTH") = CLng(If(n = 536870910, 0, n * 2))
                                    row("COLUMN_FLAGS") = CLng(If(n = 536870910, 234, 106))
                                Else
                                    row("COLUMN_FLAGS") = CLng(If(notNull, 90, 122))
                                End If
                                ' NUMERIC_PRECISION and the other columns set nowhere above stay
                                ' Null here, whereas Jet gives numeric columns their precision.
                                dt.Rows.Add(row)
                            End While
                        End Using
                    Catch
                    End Try
                End Using
            Next
            dt.AcceptChanges()
            Return dt
        End Function
    End Class
End Namespace
