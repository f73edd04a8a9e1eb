' Stand-in for System.Data.OleDb.OleDbDataAdapter, OleDbCommandBuilder and OleDbTransaction (Jet OLE DB provider) over
' SQLite (see OleDbConnection.vb). Fill/FillSchema/Update are ADO.NET's own (DbDataAdapter); the builder writes
' INSERT/UPDATE/DELETE with the QuotePrefix/QuoteSuffix the code sets ([ ]), from the key columns SQLite reports.
' A transaction is held on the connection: every command of that connection runs inside it until Commit/Rollback.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter
        Implements ICloneable

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        ''' <summary>
        ''' The event is raised with the common RowUpdatingEventArgs rather than
        ''' OleDbRowUpdatingEventArgs, and no RowUpdated event is offered.
        ''' </summary>
        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

        Protected Overrides Sub OnRowUpdating(value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub

        Friend Sub AddUpdatingHandler(h As EventHandler(Of RowUpdatingEventArgs))
            AddHandler RowUpdating, h
        End Sub

        Friend Sub RemoveUpdatingHandler(h As EventHandler(Of RowUpdatingEventArgs))
            RemoveHandler RowUpdating, h
        End Sub

        Private Function Clone() As Object Implements ICloneable.Clone
            Return New OleDbDataAdapter(SelectCommand)
        End Function
    End Class

    Public NotInheritable Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New()
            ' The real builder starts with empty quote strings; this one presets brackets.
            QuotePrefix = "["
            QuoteSuffix = "]"
        End Sub

        Public Sub New(adapter As OleDbDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub

        Public Shadows Property DataAdapter As OleDbDataAdapter
            Get
                Return CType(MyBase.DataAdapter, OleDbDataAdapter)
            End Get
            Set(value As OleDbDataAdapter)
                MyBase.DataAdapter = value
            End Set
        End Property

        Protected Overrides Sub ApplyParameterInfo(parameter As DbParameter, row As DataRow, statementType As StatementType, whereClause As Boolean)
            Dim p As OleDbParameter = CType(parameter, OleDbParameter)
            p.OleDbType = CType(row("ProviderType"), OleDbType)
        End Sub

        Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal.ToString()
        End Function

        Protected Overrides Function GetParameterName(parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
            Return "?"
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(adapter As DbDataAdapter)
            Dim a As OleDbDataAdapter = CType(adapter, OleDbDataAdapter)
            ' Called with the adapter being let go while it is still the builder's one, then with the new one.
            If adapter Is MyBase.DataAdapter Then
                a.RemoveUpdatingHandler(AddressOf OnUpdating)
            Else
                a.AddUpdatingHandler(AddressOf OnUpdating)
            End If
        End Sub

        Private Sub OnUpdating(sender As Object, e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub

        ''' <summary>SQLite's schema table names "main" as catalog; Jet tables have none.</summary>
        Protected Overrides Function GetSchemaTable(sourceCommand As DbCommand) As DataTable
            Using r As DbDataReader = sourceCommand.ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
                Return r.GetSchemaTable()
            End Using
        End Function
    End Class

    Public NotInheritable Class OleDbTransaction
        Inherits DbTransaction

        Private mConnection As OleDbConnection
        Private ReadOnly meLevel As IsolationLevel
        Private mInner As SqliteTransaction

        Friend Sub New(connection As OleDbConnection, level As IsolationLevel)
            mConnection = connection
            meLevel = level
            ' The isolation level is only stored and reported back; the SQLite transaction begins
            ' the same way whatever level is asked for.
            mInner = connection.Sqlite.BeginTransaction(True)
        End Sub

        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return mConnection
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return mConnection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return meLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            If mInner Is Nothing Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
            Try
                mInner.Commit()
            Catch ex As Exception
                Throw JetError.FromSqlite(ex, "COMMIT")
            Finally
                Finish()
            End Try
        End Sub

        Public Overrides Sub Rollback()
            If mInner Is Nothing Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
            ' Temporary link views made inside the transaction go with it.
            If mConnection IsNot Nothing Then mConnection.LinkStamp = -1
            Try
                ' A failed rollback is swallowed here, where the real class passes the error on.
                mInner.Rollback()
            Catch
            Finally
                Finish()
            End Try
        End Sub

        Private Sub Finish()
            Try
                mInner.Dispose()
            Catch
            End Try
            mInner = Nothing
            If mConnection IsNot Nothing AndAlso mConnection.Transaction Is Me Then mConnection.Transaction = Nothing
            Dim c As OleDbConnection = mConnection
            mConnection = Nothing
            If c IsNot Nothing AndAlso c.State = ConnectionState.Open Then JetLinks.Sync(c)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso mInner IsNot Nothing Then Rollback()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
