' Wraps a single OleDb connection to a Jet database and offers query, scalar, schema, insert and
' edit helpers that all run over it. ConnectionPath must be set first, because it builds the
' connection string that every later Open relies on. ConnectionOpen and ConnectionClose let a
' caller keep the connection open across many calls under a key, so the per-call helpers find it
' open and leave it open. BeginTrans starts one shared transaction, and every command built
' afterwards enlists in it until CommitTrans or Rollback. Inserts run as AddNew, then AddData,
' then AddUpdate, with AddLoopBegin and AddLoopEnd keeping the adapter alive across many rows.
' Edits run as EditTable, then changes to the returned table, then EditTableUpdate or EditEnd.
Imports System.Data.OleDb

''' <summary>
''' All members share one connection. Most methods open it when closed and close it again only if
''' they opened it, tracked by bOpened.
''' </summary>
Friend Class classHandleDatabase
    ''' <summary>
    ''' Created in New and released only by ConnectionDispose; every command, adapter and schema
    ''' call in the class uses this instance.
    ''' </summary>
    Private WithEvents con As OleDbConnection
    Private msPath As String
    ''' <summary>
    ''' Insert session state: command, adapter, schema-only table and the pending row, kept between
    ''' AddNew, AddData and AddUpdate.
    ''' </summary>
    Private mAddCommand As OleDbCommand
    Private mAddAdapter As OleDbDataAdapter
    Private mAddTable As DataTable
    Private mAddRow As DataRow
    ''' <summary>
    ''' Table the cached insert adapter was built for; AddNew compares against it to decide whether
    ''' the cached objects can be reused.
    ''' </summary>
    Private msAddTableName As String
    ''' <summary>
    ''' True when the insert session opened the connection, so only then does its teardown close it.
    ''' </summary>
    Private mbAddOpenCon As Boolean
    ''' <summary>
    ''' While True, AddUpdate keeps the insert objects after each row instead of disposing them.
    ''' </summary>
    Private mbAddLoopBegin As Boolean
    ''' <summary>
    ''' Edit session state created by EditTable and released by EditTableUpdate or EditEnd.
    ''' </summary>
    Private mEditCommand As OleDbCommand
    Private mEditAdapter As OleDbDataAdapter
    Private mEditTable As DataTable
    Private mbEditOpenCon As Boolean
    Private mEditCommandBuilder As OleDbCommandBuilder
    ''' <summary>
    ''' The one pending transaction; each command builder checks it and attaches it to the command.
    ''' </summary>
    Private mOleDbTransaction As OleDbTransaction
    ''' <summary>
    ''' True only when BeginTrans had to open the connection, so CommitTrans and Rollback close it
    ''' only in that case.
    ''' </summary>
    Private mbTransactionOpenCon As Boolean
    ''' <summary>
    ''' Key of the caller that owns the open connection through ConnectionOpen; Nothing means no
    ''' owner.
    ''' </summary>
    Private mvConnectionCloseKey As Object
    ''' <summary>
    ''' Written only by the ConnectionPath setter's error handler and reset by ClearErr.
    ''' </summary>
    Private mlLastErrNumber As Integer = 0
    Private msLastErrDescription As String = ""

    Sub New()
        MyBase.New()
        con = New OleDbConnection
    End Sub

    '初期化ルーチン
    Friend Property ConnectionPath() As String
        Get
            ConnectionPath = msPath
        End Get
        Set(ByVal Value As String)
            Dim sProvider As String
            Dim sPathWithPassword As String

            ' Stored before the Try, so the getter returns the new path even when building the
            ' connection string fails.
            msPath = Value
            Try
                ' An OleDbConnection rejects a change to ConnectionString while it is open, so it
                ' is closed first.
                If con.State = ConnectionState.Open Then
                    con.Close()
                End If
                sProvider = "Provider=Microsoft.Jet.OLEDB.4.0"
                ' For a Value of db.mdb the string reads Provider=Microsoft.Jet.OLEDB.4.0;Data
                ' Source=db.mdb;Persist Security Info=False;Jet OLEDB:Database Password= followed
                ' by whatever GetShortP returns.
                sPathWithPassword = sProvider & ";Data Source=" & Value & ";Persist Security Info=False" & ";Jet OLEDB:Database Password=" & GetShortP()
                con.ConnectionString = sPathWithPassword
            Catch
                mlLastErrNumber = Err.Number
                msLastErrDescription = Err.Description
                Err.Clear()
                con.Close()
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Without bForce, the connection opens and the key is claimed only if it is closed and nobody
    ''' owns it. ConnectionOpen("A") followed by ConnectionOpen("B") therefore leaves A as owner,
    ''' and B's later ConnectionClose does nothing. With bForce, the key replaces any earlier owner,
    ''' whether or not the connection was already open.
    ''' </summary>
    Friend Sub ConnectionOpen(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        '下位層でコネクション制御する場合は、Openを行わない
        If Not bForce Then
            If con.State <> ConnectionState.Open AndAlso mvConnectionCloseKey Is Nothing Then
                con.Open()
                mvConnectionCloseKey = vKey
            End If
        Else
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If
            mvConnectionCloseKey = vKey
        End If
    End Sub

    ''' <summary>
    ''' Without bForce, it closes only when vKey Equals the stored owner key, so a caller that did
    ''' not claim the connection cannot close it. With bForce, the key is ignored and all session
    ''' state is torn down.
    ''' </summary>
    Friend Sub ConnectionClose(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        If Not bForce Then
            If con.State <> ConnectionState.Closed Then
                If Not mvConnectionCloseKey Is Nothing Then
                    If mvConnectionCloseKey.Equals(vKey) Then
                        con.Close()
                        mvConnectionCloseKey = Nothing
                    End If
                End If
            End If
        Else
            '途中にトランザクションされていた場合、ロールバック＆クリア

            If Not mOleDbTransaction Is Nothing Then
                ' A transaction's Connection becomes Nothing once it has been committed or rolled
                ' back, so this guard avoids calling Rollback on a finished transaction.
                If Not mOleDbTransaction.Connection Is Nothing Then
                    mOleDbTransaction.Rollback()
                End If
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If
            ' Open insert and edit sessions are dropped without saving, because their objects are
            ' bound to the connection being closed.
            If Not mAddTable Is Nothing Then
                mAddTable.Dispose()
                mAddTable = Nothing
            End If
            If Not mAddAdapter Is Nothing Then
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
            End If
            If Not mAddCommand Is Nothing Then
                mAddCommand.Dispose()
                mAddCommand = Nothing
            End If
            If Not mEditAdapter Is Nothing Then
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
            End If
            If Not mEditCommand Is Nothing Then
                mEditCommand.Dispose()
                mEditCommand = Nothing
            End If
            If Not mEditTable Is Nothing Then
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
            End If
            ' The owner key is cleared only when a close actually happens here; if the connection
            ' was already closed, the key stays.
            If con.State <> ConnectionState.Closed Then
                con.Close()
                mvConnectionCloseKey = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' The key passed is irrelevant because the forced path ignores it. Afterwards con is Nothing,
    ''' so any later call on this object fails.
    ''' </summary>
    Friend Sub ConnectionDispose()
        If Not con Is Nothing Then
            If con.State <> ConnectionState.Closed Then
                ConnectionClose("", True)
            End If
            con.Dispose()
            con = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only one transaction exists at a time: an earlier one is rolled back and discarded before
    ''' the new one starts.
    ''' </summary>
    Friend Sub BeginTrans()
        If Not mOleDbTransaction Is Nothing Then
            If Not mOleDbTransaction.Connection Is Nothing Then
                mOleDbTransaction.Rollback()
            End If
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            mbTransactionOpenCon = False
        End If
        If con.State <> ConnectionState.Open Then
            con.Open()
            mbTransactionOpenCon = True
        End If
        ' OleDb requires every command on a connection with a pending transaction to carry that
        ' transaction, which is why each helper assigns it.
        mOleDbTransaction = con.BeginTransaction()
    End Sub

    ''' <summary>
    ''' Does nothing when no transaction is pending, so an extra call is harmless.
    ''' </summary>
    Friend Sub CommitTrans()
        If Not mOleDbTransaction Is Nothing Then
            mOleDbTransaction.Commit()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    ''' <summary>
    ''' Same shape as CommitTrans; the Connection check skips Rollback on a transaction that has
    ''' already ended.
    ''' </summary>
    Friend Sub Rollback()
        If Not mOleDbTransaction Is Nothing Then
            If Not mOleDbTransaction.Connection Is Nothing Then
                mOleDbTransaction.Rollback()
            End If
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    ''' <summary>
    ''' Values bind positionally to ? markers, because OleDb ignores parameter names.
    ''' Execute("UPDATE T SET A=? WHERE ID=?", 5, 7) binds 5 to A and 7 to ID. The affected-row
    ''' count is not returned.
    ''' </summary>
    Friend Sub Execute(ByVal sQuery As String, ByVal ParamArray vValues() As Object)
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Try
            Using command As New OleDbCommand(sQuery, con)
                command.UpdatedRowSource = System.Data.UpdateRowSource.OutputParameters
                For Each vValue As Object In vValues
                    command.Parameters.AddWithValue("?", vValue)
                Next
                If Not mOleDbTransaction Is Nothing Then
                    command.Transaction = mOleDbTransaction
                End If
                Dim result As Integer = command.ExecuteNonQuery()
            End Using
        Finally
            ' Runs even when the command throws, so a connection this call opened is not left open
            ' by a failed statement.
            If bOpened Then
                con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the connection if needed and leaves it open on return. The adapter's select command
    ''' and newCon both refer to the shared connection, and the adapter runs nothing until the
    ''' caller fills it.
    ''' </summary>
    Friend Function DataAdapter(ByVal sQuery As String, ByRef newCon As OleDbConnection) As OleDbDataAdapter
        Dim adapter As New OleDbDataAdapter

        Dim bOpened As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Dim command As New OleDbCommand
        command.Connection = con
        command.CommandText = sQuery
        If Not mOleDbTransaction Is Nothing Then
            command.Transaction = mOleDbTransaction
        End If
        adapter.SelectCommand = command
        newCon = con

        Return adapter
    End Function

    ''' <summary>
    ''' Returns Nothing when no connection string has been set, instead of failing on Open.
    ''' </summary>
    Friend Function DataTable(ByVal sQuery As String) As DataTable
        Dim dt As New DataTable
        Dim bOpened As Boolean = False

        'コネクションがセットされていない場合、無効なコンテキストになるので抜ける。（システム展開時に出るメッセージ対処）
        If con.ConnectionString.Length = 0 Then Return Nothing

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        ' Up to 10 attempts. Each failure closes and reopens the connection first only when this
        ' call opened it, so a pending transaction is kept. After the tenth failure the exception
        ' reaches the caller.
        Dim sdRetry As Integer = 10
        While sdRetry > 0
            Using command As New OleDbCommand
                Using adapter As New OleDbDataAdapter
                    Try
                        command.Connection = con
                        command.CommandText = sQuery
                        command.CommandType = CommandType.Text
                        ' Each attempt gets a 2-second command timeout.
                        command.CommandTimeout = 2
                        If Not mOleDbTransaction Is Nothing Then
                            command.Transaction = mOleDbTransaction
                        End If
                        adapter.SelectCommand = command
                        ' Clears rows left by a failed partial Fill, so a retry does not add
                        ' duplicates. The columns are kept.
                        dt.Clear()
                        adapter.Fill(dt)
                        ' -1 ends the loop on success; 0 is reserved for the final failure below.
                        sdRetry = -1
                    Catch ex As Exception
                        ' A deleted-record error is retried like any other.
                        sdRetry -= 1
                        ' sdRetry starts at 10, so the first failure leaves 9 and the tenth leaves
                        ' 0, which closes the connection if this call opened it and rethrows.
                        If sdRetry = 0 Then
                            If bOpened Then con.Close()
                            Throw
                        End If
                        If bOpened Then
                            con.Close()
                            con.Open()
                        End If
                    End Try
                End Using
            End Using
        End While
        If bOpened Then
            con.Close()
        End If
        Return dt
    End Function

    ''' <summary>
    ''' A single attempt with no retry and no connection-string check, unlike DataTable.
    ''' </summary>
    Friend Function DataSet(ByVal sQuery As String) As DataSet
        Dim dst As New DataSet
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using command As New OleDbCommand
            Using adapter As New OleDbDataAdapter
                command.Connection = con
                command.CommandText = sQuery
                If Not mOleDbTransaction Is Nothing Then
                    command.Transaction = mOleDbTransaction
                End If
                adapter.SelectCommand = command
                adapter.Fill(dst)
            End Using
        End Using
        If bOpened Then
            con.Close()
        End If
        Return dst
    End Function

    ''' <summary>
    ''' CommandBehavior.CloseConnection makes closing the reader close the shared connection, even
    ''' when it was open before this call under a ConnectionOpen key or a transaction. The caller
    ''' must close the reader to release the connection.
    ''' </summary>
    Friend Function ExecuteReader(ByVal sQuery As String) As OleDbDataReader
        Dim reader As OleDbDataReader = Nothing
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using command As New OleDbCommand
            command.Connection = con
            command.CommandText = sQuery
            command.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then
                command.Transaction = mOleDbTransaction
            End If
            reader = command.ExecuteReader(CommandBehavior.CloseConnection)
        End Using
        Return reader
    End Function

    ''' <summary>
    ''' On Error Resume Next turns any failure into a return value instead of an exception, so the
    ''' result stays 0 unless the ThatsNullNum assignment completes.
    ''' </summary>
    Friend Function ExecuteScalarNum(ByVal sQuery As String) As Decimal
        On Error Resume Next
        Dim dblRet As Decimal = 0
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using command As New OleDbCommand
            command.Connection = con
            command.CommandText = sQuery
            command.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then
                command.Transaction = mOleDbTransaction
            End If
            dblRet = ThatsNullNum(command.ExecuteScalar)
        End Using
        If bOpened Then
            con.Close()
        End If
        ' Clears the swallowed error, so it does not linger in Err for the caller.
        If Err.Number Then Err.Clear()
        Return dblRet
    End Function

    ''' <summary>
    ''' Same pattern as ExecuteScalarNum, with ThatsNullInt and a default of 0.
    ''' </summary>
    Friend Function ExecuteScalarInt(ByVal sQuery As String) As Integer
        On Error Resume Next
        Dim lRet As Integer = 0
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using command As New OleDbCommand
            command.Connection = con
            command.CommandText = sQuery
            command.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then
                command.Transaction = mOleDbTransaction
            End If
            lRet = ThatsNullInt(command.ExecuteScalar)
        End Using
        If bOpened Then
            con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return lRet
    End Function

    ''' <summary>
    ''' Same pattern, with ThatsNull and a default of the empty string.
    ''' </summary>
    Friend Function ExecuteScalarStr(ByVal sQuery As String) As String
        On Error Resume Next
        Dim sRet As String = ""
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using command As New OleDbCommand
            command.Connection = con
            command.CommandText = sQuery
            command.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then
                command.Transaction = mOleDbTransaction
            End If
            sRet = ThatsNull(command.ExecuteScalar)
        End Using
        If bOpened Then
            con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return sRet
    End Function

    ''' <summary>
    ''' An empty name returns False without opening the connection. Errors also come back as False.
    ''' </summary>
    Friend Function IsExistTable(ByVal sTableName As String) As Boolean
        On Error Resume Next
        Dim bRet As Boolean = False
        Dim bOpened As Boolean = False

        If Len(sTableName) > 0 Then
            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpened = True
            End If
            ' The OLE DB Tables restrictions are catalog, schema, table name and table type, so
            ' only the third is filtered.
            Dim rest() As String = {Nothing, Nothing, sTableName, Nothing}
            Using dt As DataTable = con.GetSchema("Tables", rest)
                For Each row As DataRow In dt.Rows
                    ' The match ignores case: a table named Orders matches a query for ORDERS.
                    If ThatsNull(row("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        bRet = True : Exit For
                    End If
                Next
            End Using
            If bOpened Then con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return bRet
    End Function

    Friend Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
        On Error Resume Next
        Dim bRet As Boolean = False
        Dim bOpened As Boolean = False

        ' IsExistTable opens and closes the connection by itself, so this method opens it again
        ' afterwards if needed.
        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpened = True
            End If
            ' The Columns restrictions are catalog, schema, table name and column name; leaving
            ' the fourth as Nothing lists every column of the table, and the loop below matches
            ' the field name ignoring case.
            Dim rest() As String = {Nothing, Nothing, sTableName, Nothing}
            Using dt As DataTable = con.GetSchema("Columns", rest)
                For Each row As DataRow In dt.Rows
                    If ThatsNull(row("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        If ThatsNull(row("COLUMN_NAME")).ToUpper = sFieldName.ToUpper Then
                            bRet = True : Exit For
                        End If
                    End If
                Next
            End Using
            If bOpened Then con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return bRet
    End Function

    Friend Function GetDbTableNames() As String()
        On Error Resume Next
        Dim Ret() As String
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        ' Without restrictions, every row the provider reports is listed, whatever its TABLE_TYPE.
        Using dt As DataTable = con.GetSchema("Tables")
            If dt.Rows.Count > 0 Then
                ReDim Ret(dt.Rows.Count - 1)
                Dim i As Integer = 0
                For Each row As DataRow In dt.Rows
                    Ret(i) = ThatsNull(row("TABLE_NAME"))
                    i += 1
                Next
            Else
                ' With no tables, the result is a one-element array holding the empty string
                ' rather than an empty array: zero tables gives {""}, three tables give three
                ' names.
                ReDim Ret(0)
                Ret(0) = ""
            End If
        End Using
        If bOpened Then con.Close()
        If Err.Number Then Err.Clear()
        Return Ret
    End Function

    ''' <summary>
    ''' Counts the same schema rows as GetDbTableNames, but returns 0 where GetDbTableNames returns
    ''' one empty entry.
    ''' </summary>
    Friend Function GetDbTableCount() As Integer
        On Error Resume Next
        Dim Ret As Integer
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using dt As DataTable = con.GetSchema("Tables")
            Ret = dt.Rows.Count
        End Using
        If bOpened Then con.Close()
        If Err.Number Then Err.Clear()
        Return Ret
    End Function

    Friend Function GetDbFieldNames(ByVal sTableName As String) As String()
        On Error Resume Next
        Dim Ret() As String
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        ' The table name is concatenated without brackets, so a name with spaces or a reserved
        ' word must come already quoted. The column Caption defaults to the column name.
        Using dt As DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            If dt.Columns.Count > 0 Then
                ReDim Ret(dt.Columns.Count - 1)
                Dim i As Integer = 0
                For Each row As DataColumn In dt.Columns
                    Ret(i) = ThatsNull(row.Caption)
                    i += 1
                Next
            Else
                ReDim Ret(0)
                Ret(0) = ""
            End If
        End Using
        If bOpened Then con.Close()
        If Err.Number Then Err.Clear()
        Return Ret
    End Function

    Friend Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String
        On Error Resume Next
        Dim Ret As String = ""
        Dim bOpened As Boolean = False

        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpened = True
            End If
            ' WHERE FALSE returns no rows but still yields the column list.
            Using dt As DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                ' Out-of-range indexes give the empty string: with 3 columns, indexes 0 to 2 are
                ' valid and 3 returns "".
                If nIndex >= 0 And nIndex <= dt.Columns.Count - 1 Then
                    Ret = ThatsNull(dt.Columns(nIndex).Caption)
                End If
            End Using
            If bOpened Then con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return Ret
    End Function

    Friend Function GetDbFieldCount(ByVal sTableName As String) As Integer
        On Error Resume Next
        Dim Ret As Integer = 0
        Dim bOpened As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpened = True
        End If
        Using dt As DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            Ret = dt.Columns.Count
        End Using
        If bOpened Then con.Close()
        If Err.Number Then Err.Clear()
        Return Ret
    End Function

    ''' <summary>
    ''' Returns a new detached row, also kept in mAddRow for AddData and AddUpdate. A different
    ''' table name discards the cached objects and leaves loop mode. The same name, or an empty one,
    ''' reuses them.
    ''' </summary>
    Friend Function AddNew(ByVal sTableName As String) As DataRow
        On Error Resume Next
        If sTableName <> "" Then
            If msAddTableName <> "" Then
                If msAddTableName <> sTableName Then
                    mAddTable.Dispose()
                    mAddTable = Nothing
                    mAddAdapter.Dispose()
                    mAddAdapter = Nothing
                    mAddCommand.Dispose()
                    mAddCommand = Nothing
                    mbAddLoopBegin = False
                End If
            End If
        End If
        If mAddAdapter Is Nothing Then
            mAddCommand = New OleDbCommand
            mAddAdapter = New OleDbDataAdapter
            mAddTable = New DataTable
            msAddTableName = sTableName

            If con.State <> ConnectionState.Open Then
                con.Open()
                mbAddOpenCon = True
            End If
            mAddCommand.Connection = con
            ' Fetches only the schema, so the table gets the right columns without loading data.
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
            If Not mOleDbTransaction Is Nothing Then
                mAddCommand.Transaction = mOleDbTransaction
            End If
            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            mAddRow = mAddTable.NewRow
        Else
            mAddRow = mAddTable.NewRow
        End If
        Return mAddRow
    End Function

    ''' <summary>
    ''' Writes into the row from the last AddNew, so AddNew must come first.
    ''' </summary>
    Friend Sub AddData(ByVal sFields As String, ByVal vData As Object)
        mAddRow(sFields) = vData
    End Sub

    Friend Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)
        mAddRow(lIndex) = vData
    End Sub

    Friend Function GetAddData(ByVal sFields As String) As Object
        Return mAddRow(sFields)
    End Function

    ''' <summary>
    ''' Attaches the pending row and inserts it. The command builder derives the INSERT from the
    ''' select command and brackets identifiers for names with spaces or reserved words. After
    ''' Update, the inserted rows are accepted, so in loop mode they are not sent again.
    ''' </summary>
    Friend Sub AddUpdate()
        Dim myCommandBuilder As OleDbCommandBuilder = Nothing
        Try
            mAddTable.Rows.Add(mAddRow)
            myCommandBuilder = New OleDbCommandBuilder(mAddAdapter)
            myCommandBuilder.QuotePrefix = "["
            myCommandBuilder.QuoteSuffix = "]"
            mAddAdapter.Update(mAddTable)
        Catch ex As Exception
            Throw
        Finally
            ' Runs whether or not the insert threw. Exceptions from the insert reach the caller.
            myCommandBuilder.Dispose()
            ' Outside loop mode, each AddUpdate ends the session; inside it, the adapter and table
            ' are kept for the next AddNew.
            If Not mbAddLoopBegin Then
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
                If mbAddOpenCon Then
                    con.Close()
                End If
                mbAddOpenCon = False
                msAddTableName = ""
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Drops the pending row without inserting it. mbAddLoopBegin is left as it was.
    ''' </summary>
    Friend Sub AddCancel()
        On Error Resume Next
        If Not mAddAdapter Is Nothing Then
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        If mbAddOpenCon Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
    End Sub

    ''' <summary>
    ''' Builds the insert objects once for a batch: call AddNew with the same name or "" per row,
    ''' then AddUpdate, then AddLoopEnd to release everything.
    ''' </summary>
    Friend Sub AddLoopBegin(ByVal sTableName As String)
        mbAddLoopBegin = True
        mAddCommand = New OleDbCommand
        mAddAdapter = New OleDbDataAdapter
        mAddTable = New DataTable
        msAddTableName = sTableName

        If con.State <> ConnectionState.Open Then
            con.Open()
            mbAddOpenCon = True
        End If
        mAddCommand.Connection = con
        mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
        If Not mOleDbTransaction Is Nothing Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)
    End Sub

    Friend Sub AddLoopEnd()
        On Error Resume Next
        If Not mAddAdapter Is Nothing Then
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        If mbAddOpenCon Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
    End Sub

    ''' <summary>
    ''' Any earlier edit session is discarded unsaved. The table is then filled, and an
    ''' OleDbCommandBuilder is bound to the adapter to supply the UPDATE, INSERT and DELETE commands
    ''' when Update runs.
    ''' </summary>
    Friend Function EditTable(ByVal sSql As String) As DataTable
        On Error Resume Next
        If Not mEditAdapter Is Nothing Then
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
        End If
        If Not mEditCommand Is Nothing Then
            mEditCommand.Dispose()
            mEditCommand = Nothing
        End If
        If Not mEditTable Is Nothing Then
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
        End If
        mEditCommand = New OleDbCommand
        mEditAdapter = New OleDbDataAdapter
        mEditTable = New DataTable
        If con.State <> ConnectionState.Open Then
            con.Open()
            mbEditOpenCon = True
        End If
        mEditCommand.Connection = con
        mEditCommand.CommandText = sSql
        If Not mOleDbTransaction Is Nothing Then
            mEditCommand.Transaction = mOleDbTransaction
        End If
        mEditAdapter.SelectCommand = mEditCommand
        ' AddWithKey copies the primary key into the table, so Rows.Find works and rows map to
        ' their source by key.
        mEditAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey
        mEditAdapter.Fill(mEditTable)
        mEditCommandBuilder = New OleDbCommandBuilder(mEditAdapter)
        mEditCommandBuilder.QuotePrefix = "["
        mEditCommandBuilder.QuoteSuffix = "]"
        Return mEditTable
    End Function

    ''' <summary>
    ''' Saves the changes but keeps the session, so the same table can be edited and saved again.
    ''' Update failures still reach the caller, because there is no Catch.
    ''' </summary>
    Friend Sub EditTableUpdateNotClose()
        Try
            mEditAdapter.Update(mEditTable)
        Finally
            If Err.Number <> 0 Then Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Saves and ends the edit session. The cleanup runs even if Update failed, and that failure
    ''' reaches the caller.
    ''' </summary>
    Friend Sub EditTableUpdate()
        Dim myCommandBuilder As OleDbCommandBuilder = Nothing

        Try
            mEditAdapter.Update(mEditTable)
        Catch ex As Exception
            Throw
        Finally
            mEditCommandBuilder.Dispose()
            mEditCommandBuilder = Nothing
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
            mEditCommand.Dispose()
            mEditCommand = Nothing
            If mbEditOpenCon Then
                con.Close()
            End If
            mbEditOpenCon = False
        End Try
    End Sub

    ''' <summary>
    ''' Ends the session without saving: pending changes in the table are lost because Update is not
    ''' called.
    ''' </summary>
    Friend Sub EditEnd()
        If Not mEditTable Is Nothing Then
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
            mEditCommand.Dispose()
            mEditCommand = Nothing
            If mbEditOpenCon Then
                con.Close()
            End If
            mbEditOpenCon = False
        End If
    End Sub

    ''' <summary>
    ''' Reports only failures from the ConnectionPath setter.
    ''' </summary>
    Friend Function GetLastErrNumber() As Integer
        Return mlLastErrNumber
    End Function

    Friend Function GetLastErrDescription() As String
        Return msLastErrDescription
    End Function

    Friend Sub ClearErr()
        mlLastErrNumber = 0
        msLastErrDescription = ""
    End Sub

End Class
