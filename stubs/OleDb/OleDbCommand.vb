' Stand-in for System.Data.OleDb.OleDbCommand/OleDbParameter (Jet OLE DB provider) over SQLite (see OleDbConnection.vb).
' The command text is Jet SQL; JetSql.ToSqlite turns it into SQLite's just before it runs. CommandType.TableDirect with
' a SELECT text (as the code sends it) runs the text; with a bare table name it reads the whole table, as Jet does.
' Parameters are bound by position, as OLE DB does, whatever their names.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand
        Implements ICloneable

        Private msText As String = ""
        Private mConnection As OleDbConnection
        Private mTransaction As OleDbTransaction
        Private ReadOnly mParameters As New OleDbParameterCollection()
        Private meType As CommandType = CommandType.Text
        Private mnTimeout As Integer = 30
        Private meUpdated As UpdateRowSource = UpdateRowSource.Both

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            msText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            msText = cmdText
            mConnection = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            msText = cmdText
            mConnection = connection
            mTransaction = transaction
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return msText
            End Get
            Set(value As String)
                msText = If(value, "")
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return mnTimeout
            End Get
            Set(value As Integer)
                mnTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return meType
            End Get
            Set(value As CommandType)
                meType = value
            End Set
        End Property

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
            Set(value As OleDbConnection)
                mConnection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mConnection
            End Get
            Set(value As DbConnection)
                mConnection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return mTransaction
            End Get
            Set(value As OleDbTransaction)
                mTransaction = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return mTransaction
            End Get
            Set(value As DbTransaction)
                mTransaction = CType(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        ''' <summary>
        ''' This auto-property defaults to False here, while the real OleDbCommand defaults
        ''' DesignTimeVisible to True.
        ''' </summary>
        Public Overrides Property DesignTimeVisible As Boolean

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return meUpdated
            End Get
            Set(value As UpdateRowSource)
                meUpdated = value
            End Set
        End Property

        ''' <summary>
        ''' This does nothing here, while the real OleDbCommand.Cancel tries to stop a running
        ''' command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' This does nothing here, while the real Prepare builds a prepared statement and throws
        ''' InvalidOperationException when the connection is not set or not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ''' <summary>The SQLite command for this text, parameters bound in order.</summary>
        Private Function MakeSqlite(ByRef special As Boolean) As SqliteCommand
            ' The Transaction property is never checked or used when running, while the real
            ' command throws when it does not match the connection's pending transaction.
            If mConnection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            mConnection.CheckOpen()
            JetLinks.Sync(mConnection)
            Dim sText As String = msText
            If meType = CommandType.TableDirect AndAlso Not JetSql.LooksLikeStatement(sText) Then
                sText = "SELECT * FROM [" & sText.Trim().Trim("["c, "]"c) & "]"
            End If
            ' DROP of a linked table, CREATE VIEW over linked tables: handled by the link registry.
            If JetLinks.HandleDdl(mConnection, sText) Then
                special = True
                Return Nothing
            End If
            Dim cmd As SqliteCommand = mConnection.Sqlite.CreateCommand()
            cmd.CommandText = JetSql.ToSqlite(sText, mConnection)
            ' A timeout of 0, which means no limit in OleDb, becomes 5 seconds here, and negative
            ' values are not rejected by the setter as the real one does.
            cmd.CommandTimeout = Math.Max(mnTimeout, 5)
            For Each p As OleDbParameter In mParameters
                ' Output and return-value parameters are skipped and never receive a value back,
                ' whereas the real provider fills them after execution.
                If p.Direction = ParameterDirection.Output OrElse p.Direction = ParameterDirection.ReturnValue Then Continue For
                Dim sp As New SqliteParameter()
                sp.Value = OleDbParameter.ToStored(p.Value)
                cmd.Parameters.Add(sp)
            Next
            Return cmd
        End Function

        ''' <summary>Commands of one connection run one at a time (the code shares a connection between tasks).</summary>
        Private Function Gate() As Object
            If mConnection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            Return mConnection
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            SyncLock Gate()
                Dim special As Boolean
                Dim cmd As SqliteCommand = MakeSqlite(special)
                If special Then Return 0
                Using cmd
                    Try
                        Return cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        Throw JetError.FromSqlite(ex, cmd.CommandText)
                    End Try
                End Using
            End SyncLock
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader(CommandBehavior.Default)
                If r.FieldCount > 0 AndAlso r.Read() Then Return r.GetValue(0)
                Return Nothing
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            SyncLock Gate()
                Return ExecuteReaderCore(behavior)
            End SyncLock
        End Function

        Private Function ExecuteReaderCore(behavior As CommandBehavior) As OleDbDataReader
            Dim special As Boolean
            Dim cmd As SqliteCommand = MakeSqlite(special)
            If special Then cmd = MakeEmpty()
            Try
                If (behavior And CommandBehavior.KeyInfo) <> 0 Then JetSql.AddKeys(cmd)
                Dim inner As SqliteDataReader = cmd.ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
                Return New OleDbDataReader(inner, cmd, If((behavior And CommandBehavior.CloseConnection) <> 0, mConnection, Nothing))
            Catch ex As Exception
                Dim s As String = cmd.CommandText
                cmd.Dispose()
                Throw JetError.FromSqlite(ex, s)
            End Try
        End Function

        Private Function MakeEmpty() As SqliteCommand
            Dim cmd As SqliteCommand = mConnection.Sqlite.CreateCommand()
            cmd.CommandText = "SELECT 0 WHERE 0"
            Return cmd
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim c As New OleDbCommand(msText, mConnection, mTransaction)
            c.CommandType = meType
            c.CommandTimeout = mnTimeout
            For Each p As OleDbParameter In mParameters
                c.Parameters.Add(CType(p.Clone(), OleDbParameter))
            Next
            Return c
        End Function
    End Class

    Public Enum OleDbType
        SmallInt = 2
        [Integer] = 3
        [Single] = 4
        [Double] = 5
        Currency = 6
        [Date] = 7
        [Boolean] = 11
        UnsignedTinyInt = 17
        BigInt = 20
        Guid = 72
        [Char] = 129
        WChar = 130
        VarWChar = 202
        LongVarBinary = 205
    End Enum

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter
        Implements ICloneable

        Private meType As OleDbType = OleDbType.VarWChar
        Private mValue As Object
        Private msName As String = ""
        Private msSourceColumn As String = ""

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            msName = name
            mValue = value
        End Sub

        Public Sub New(name As String, dataType As OleDbType)
            msName = name
            meType = dataType
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer)
            msName = name
            meType = dataType
            Me.Size = size
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, sourceColumn As String)
            msName = name
            meType = dataType
            Me.Size = size
            msSourceColumn = sourceColumn
        End Sub

        Public Property OleDbType As OleDbType
            Get
                Return meType
            End Get
            Set(value As OleDbType)
                ' Unlike the real OleDbParameter, setting OleDbType does not update DbType, nor
                ' does setting DbType update OleDbType.
                meType = value
            End Set
        End Property

        Public Overrides Property DbType As DbType = DbType.String
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current

        Public Overrides Property ParameterName As String
            Get
                Return msName
            End Get
            Set(value As String)
                msName = If(value, "")
            End Set
        End Property

        Public Overrides Property SourceColumn As String
            Get
                Return msSourceColumn
            End Get
            Set(value As String)
                msSourceColumn = If(value, "")
            End Set
        End Property

        Public Overrides Property Value As Object
            Get
                Return mValue
            End Get
            Set(value As Object)
                mValue = value
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            DbType = DbType.String
        End Sub

        ''' <summary>A value as the stand-in stores it: Jet's True is -1, dates as ISO text.</summary>
        Friend Shared Function ToStored(v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is DateTime Then Return JetValue.DateText(CDate(v))
            If TypeOf v Is Decimal Then Return Convert.ToDouble(v)
            If TypeOf v Is Char Then Return v.ToString()
            If TypeOf v Is Guid Then Return "{" & v.ToString().ToUpperInvariant() & "}"
            Return v
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim p As New OleDbParameter(msName, meType, Size, msSourceColumn)
            p.Value = mValue
            p.Direction = Direction
            p.SourceVersion = SourceVersion
            p.SourceColumnNullMapping = SourceColumnNullMapping
            p.IsNullable = IsNullable
            Return p
        End Function
    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly mList As New List(Of OleDbParameter)

        Public Overloads Function Add(value As OleDbParameter) As OleDbParameter
            ' This accepts Nothing and a parameter already held by another collection, while the
            ' real Add throws ArgumentNullException or ArgumentException.
            mList.Add(value)
            Return value
        End Function

        Public Overloads Function Add(name As String, dataType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(name, dataType))
        End Function

        Public Overloads Function Add(name As String, dataType As OleDbType, size As Integer) As OleDbParameter
            Return Add(New OleDbParameter(name, dataType, size))
        End Function

        Public Overloads Function Add(name As String, dataType As OleDbType, size As Integer, sourceColumn As String) As OleDbParameter
            Return Add(New OleDbParameter(name, dataType, size, sourceColumn))
        End Function

        Public Overrides Function Add(value As Object) As Integer
            mList.Add(CType(value, OleDbParameter))
            Return mList.Count - 1
        End Function

        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            mList.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return mList.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(mList, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mList.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return mList(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Dim i As Integer = IndexOf(parameterName)
            If i < 0 Then Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & parameterName & "' is not contained by this OleDbParameterCollection.")
            Return mList(i)
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return mList.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            For i As Integer = 0 To mList.Count - 1
                If String.Equals(mList(i).ParameterName, parameterName, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            mList.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            mList.Remove(CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            mList.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            ' A missing name makes IndexOf return -1, so this and SetParameter by name throw
            ' ArgumentOutOfRangeException from the list instead of the real
            ' IndexOutOfRangeException.
            mList.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            mList(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            mList(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub

        Default Public Shadows Property Item(parameterName As String) As OleDbParameter
            Get
                Return CType(GetParameter(parameterName), OleDbParameter)
            End Get
            Set(value As OleDbParameter)
                SetParameter(parameterName, value)
            End Set
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return CType(mList, ICollection).SyncRoot
            End Get
        End Property

        Public Overrides ReadOnly Property IsFixedSize As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property IsSynchronized As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
