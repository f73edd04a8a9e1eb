' Stand-in for System.Data.OleDb.OleDbDataReader (Jet OLE DB provider) over SQLite (see OleDbConnection.vb).
' Columns report the .NET types Jet gives for the declared column types of the SQL scripts (INTEGER/LONG = Int32,
' SHORT/SMALLINT = Int16, BYTE, REAL/SINGLE = Single, DOUBLE/FLOAT, CURRENCY/DECIMAL = Decimal, BIT/YESNO = Boolean,
' DATETIME, TEXT/VARCHAR(n)/MEMO = String, BLOB/LONGBINARY = Byte()); computed columns give the value's own type.
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly mInner As SqliteDataReader
        Private ReadOnly mCommand As SqliteCommand
        Private ReadOnly mCloseConnection As OleDbConnection
        Private mTypes As Type()
        Private mNames As String()
        Private mbClosed As Boolean

        Friend Sub New(inner As SqliteDataReader, command As SqliteCommand, closeConnection As OleDbConnection)
            mInner = inner
            mCommand = command
            mCloseConnection = closeConnection
            LoadTypes()
        End Sub

        Private Sub LoadTypes()
            Dim n As Integer = mInner.FieldCount
            ReDim mTypes(n - 1)
            For i As Integer = 0 To n - 1
                mTypes(i) = JetValue.TypeOf(mInner.GetDataTypeName(i))
            Next
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mInner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mInner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mbClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mInner.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Sub Close()
            If mbClosed Then Return
            mbClosed = True
            Try
                mInner.Close()
            Catch
            End Try
            mCommand.Dispose()
            If mCloseConnection IsNot Nothing Then mCloseConnection.Close()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Function Read() As Boolean
            Try
                Return mInner.Read()
            Catch ex As Exception
                Throw JetError.FromSqlite(ex, mCommand.CommandText)
            End Try
        End Function

        Public Overrides Function NextResult() As Boolean
            Dim b As Boolean = mInner.NextResult()
            If b Then LoadTypes() : mNames = Nothing
            Return b
        End Function

        ''' <summary>Jet names an expression given no alias Expr1000, Expr1001, ..</summary>
        Public Overrides Function GetName(ordinal As Integer) As String
            If mNames Is Nothing Then
                ReDim mNames(mInner.FieldCount - 1)
                Dim n As Integer = 1000
                For i As Integer = 0 To mNames.Length - 1
                    mNames(i) = mInner.GetName(i)
                    If mTypes(i) Is GetType(Object) AndAlso mNames(i).IndexOfAny("()'*+-/|&,= ".ToCharArray()) >= 0 Then
                        mNames(i) = "Expr" & n.ToString()
                        n += 1
                    End If
                Next
            End If
            Return mNames(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            For i As Integer = 0 To mInner.FieldCount - 1
                If String.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            ' This gives the OleDbType member's name, such as Integer or WChar, where the real
            ' reader gives the provider's type name, such as DBTYPE_I4.
            Return JetValue.OleDbTypeOf(mTypes(ordinal)).ToString()
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return mTypes(ordinal)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            If mInner.IsDBNull(ordinal) Then Return DBNull.Value
            Dim raw As Object
            Try
                raw = mInner.GetValue(ordinal)
            Catch
                raw = mInner.GetString(ordinal)
            End Try
            Return JetValue.ToType(raw, mTypes(ordinal))
        End Function

        Public Overrides Function GetValues(values As Object()) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return mInner.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            ' The typed getters here pass GetValue through Convert, so a column of another type
            ' still converts (an Int16 column read by GetInt32, say). The real reader throws
            ' InvalidCastException when the type does not match.
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
            Dim b As Byte() = TryCast(GetValue(ordinal), Byte())
            If b Is Nothing Then Return 0
            If buffer Is Nothing Then Return b.Length
            Dim n As Integer = CInt(Math.Min(length, b.Length - dataOffset))
            If n <= 0 Then Return 0
            Array.Copy(b, dataOffset, buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return GetString(ordinal)(0)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
            Dim s As String = GetString(ordinal)
            If buffer Is Nothing Then Return s.Length
            Dim n As Integer = CInt(Math.Min(length, s.Length - dataOffset))
            If n <= 0 Then Return 0
            s.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As DateTime
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Dim v As Object = GetValue(ordinal)
            If TypeOf v Is Guid Then Return CType(v, Guid)
            Return New Guid(v.ToString())
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            ' For a null field, Convert.ToString turns DBNull into an empty string, so this
            ' returns "" where the real reader throws.
            Return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        ''' <summary>SQLite's schema table (base table/column names, keys) with Jet's column types.</summary>
        Public Overrides Function GetSchemaTable() As DataTable
            Dim dt As DataTable = mInner.GetSchemaTable()
            If dt Is Nothing Then Return Nothing
            For Each r As DataRow In dt.Rows
                Dim i As Integer = CInt(r("ColumnOrdinal"))
                Dim t As Type
                If i < mTypes.Length Then
                    t = mTypes(i)
                    r("ColumnName") = GetName(i)
                Else
                    t = JetValue.TypeOf(ThatsText(r("DataTypeName")))
                End If
                r("DataType") = If(t Is GetType(Object), GetType(String), t)
                r("ProviderType") = CInt(JetValue.OleDbTypeOf(t))
                If t Is GetType(String) Then
                    r("ColumnSize") = JetValue.TextSize(DeclaredType(ThatsText(r("BaseTableName")), ThatsText(r("BaseColumnName")), ThatsText(r("DataTypeName"))))
                End If
                If dt.Columns.Contains("BaseCatalogName") Then r("BaseCatalogName") = DBNull.Value
                If dt.Columns.Contains("BaseSchemaName") Then r("BaseSchemaName") = DBNull.Value
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>The column's type as the table declares it, with its size: TEXT(50).</summary>
        Private Function DeclaredType(table As String, column As String, fallback As String) As String
            If table = "" OrElse column = "" Then Return fallback
            Try
                Using cmd As SqliteCommand = mCommand.Connection.CreateCommand()
                    cmd.CommandText = "PRAGMA table_info([" & table & "])"
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        While r.Read()
                            If String.Equals(r.GetString(1), column, StringComparison.OrdinalIgnoreCase) Then Return If(r.IsDBNull(2), fallback, r.GetString(2))
                        End While
                    End Using
                End Using
            Catch
            End Try
            Return fallback
        End Function

        Private Shared Function ThatsText(v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Return v.ToString()
        End Function
    End Class

    ''' <summary>Jet's types for the declared SQLite column types, and values converted to them.</summary>
    Friend NotInheritable Class JetValue
        Friend Shared Function BaseType(decl As String) As String
            Dim s As String = If(decl, "").Trim().ToUpperInvariant()
            Dim n As Integer = s.IndexOf("("c)
            If n >= 0 Then s = s.Substring(0, n).Trim()
            If s.Contains(" ") Then s = s.Substring(0, s.IndexOf(" "c))
            Return s
        End Function

        Friend Shared Shadows Function [TypeOf](decl As String) As Type
            Select Case BaseType(decl)
                Case "" : Return GetType(Object)
                Case "INTEGER", "INT", "LONG", "COUNTER", "AUTOINCREMENT", "IDENTITY", "INT4", "MEDIUMINT", "AUTONUMBER"
                    Return GetType(Integer)
                Case "SMALLINT", "SHORT", "INT2" : Return GetType(Short)
                Case "BYTE", "TINYINT" : Return GetType(Byte)
                Case "BIGINT", "INT8" : Return GetType(Long)
                Case "REAL", "SINGLE", "FLOAT4", "IEEESINGLE" : Return GetType(Single)
                Case "DOUBLE", "FLOAT", "FLOAT8", "NUMBER", "IEEEDOUBLE" : Return GetType(Double)
                Case "CURRENCY", "MONEY", "DECIMAL", "NUMERIC" : Return GetType(Decimal)
                Case "BIT", "YESNO", "LOGICAL", "BOOLEAN", "BOOL" : Return GetType(Boolean)
                Case "DATETIME", "DATE", "TIME", "TIMESTAMP" : Return GetType(DateTime)
                Case "BLOB", "LONGBINARY", "OLEOBJECT", "IMAGE", "BINARY", "VARBINARY", "GENERAL"
                    Return GetType(Byte())
                Case "GUID", "UNIQUEIDENTIFIER" : Return GetType(Guid)
                Case Else : Return GetType(String)
            End Select
        End Function

        Friend Shared Function OleDbTypeOf(t As Type) As OleDbType
            If t Is GetType(Integer) Then Return OleDbType.Integer
            If t Is GetType(Short) Then Return OleDbType.SmallInt
            If t Is GetType(Byte) Then Return OleDbType.UnsignedTinyInt
            If t Is GetType(Long) Then Return OleDbType.BigInt
            If t Is GetType(Single) Then Return OleDbType.Single
            If t Is GetType(Double) Then Return OleDbType.Double
            If t Is GetType(Decimal) Then Return OleDbType.Currency
            If t Is GetType(Boolean) Then Return OleDbType.Boolean
            If t Is GetType(DateTime) Then Return OleDbType.Date
            If t Is GetType(Byte()) Then Return OleDbType.LongVarBinary
            If t Is GetType(Guid) Then Return OleDbType.Guid
            Return OleDbType.WChar
        End Function

        ''' <summary>Jet's size of a text column: TEXT(n)/VARCHAR(n) n, TEXT 255, MEMO/LONGTEXT 536870910.</summary>
        Friend Shared Function TextSize(decl As String) As Integer
            Dim s As String = If(decl, "").ToUpperInvariant()
            Dim a As Integer = s.IndexOf("("c), b As Integer = s.IndexOf(")"c)
            Dim n As Integer
            If a >= 0 AndAlso b > a AndAlso Integer.TryParse(s.Substring(a + 1, b - a - 1).Split(","c)(0).Trim(), n) Then Return n
            Select Case BaseType(decl)
                Case "MEMO", "LONGTEXT", "LONGCHAR", "NOTE", "NTEXT", "CLOB" : Return 536870910
                Case Else : Return 255
            End Select
        End Function

        Friend Shared Function DateText(d As DateTime) As String
            If d.TimeOfDay = TimeSpan.Zero Then Return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function ToType(raw As Object, t As Type) As Object
            If raw Is Nothing OrElse TypeOf raw Is DBNull Then Return DBNull.Value
            If t Is GetType(Object) Then
                ' Computed columns: whole numbers as Jet's Long where they fit.
                If TypeOf raw Is Long AndAlso CLng(raw) >= Integer.MinValue AndAlso CLng(raw) <= Integer.MaxValue Then Return CInt(raw)
                Return raw
            End If
            If raw.GetType() Is t Then Return raw
            Try
                If t Is GetType(Boolean) Then
                    If TypeOf raw Is String Then
                        Dim s As String = CStr(raw).Trim()
                        Dim d As Double
                        If Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return d <> 0
                        Return String.Equals(s, "true", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(s, "yes", StringComparison.OrdinalIgnoreCase)
                    End If
                    Return Convert.ToDouble(raw, CultureInfo.InvariantCulture) <> 0
                End If
                If t Is GetType(DateTime) Then
                    If TypeOf raw Is String Then Return DateTime.Parse(CStr(raw), CultureInfo.InvariantCulture)
                    If TypeOf raw Is Double OrElse TypeOf raw Is Single Then Return DateTime.FromOADate(Convert.ToDouble(raw))
                    Return Convert.ToDateTime(raw, CultureInfo.InvariantCulture)
                End If
                If t Is GetType(String) Then
                    If TypeOf raw Is Byte() Then Return Text.Encoding.UTF8.GetString(CType(raw, Byte()))
                    If TypeOf raw Is DateTime Then Return DateText(CDate(raw))
                    Return Convert.ToString(raw, CultureInfo.InvariantCulture)
                End If
                If t Is GetType(Byte()) Then
                    If TypeOf raw Is String Then Return Text.Encoding.UTF8.GetBytes(CStr(raw))
                    Return raw
                End If
                If t Is GetType(Guid) Then Return New Guid(raw.ToString())
                If TypeOf raw Is String Then
                    Dim s As String = CStr(raw).Trim()
                    If s = "" Then Return DBNull.Value
                    Dim d As Decimal
                    If Decimal.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then raw = d Else Return DBNull.Value
                End If
                If t Is GetType(Integer) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) OrElse t Is GetType(Long) Then
                    ' Jet rounds a fraction stored into a whole-number column.
                    If TypeOf raw Is Double OrElse TypeOf raw Is Single OrElse TypeOf raw Is Decimal Then raw = Math.Round(Convert.ToDecimal(raw), MidpointRounding.ToEven)
                End If
                Return Convert.ChangeType(raw, t, CultureInfo.InvariantCulture)
            Catch
                Return DBNull.Value
            End Try
        End Function
    End Class
End Namespace
