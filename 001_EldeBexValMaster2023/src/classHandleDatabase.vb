' Wraps one OleDb connection to a password-protected Jet database and provides helpers to run SQL,
' read schema, insert rows and edit rows. Most query methods open the connection only when it is
' closed, and close it again only if they opened it themselves. This lets a caller keep it open
' across calls with the keyed ConnectionOpen/ConnectionClose pair or with BeginTrans. While a
' transaction is held, every command created afterwards is enlisted in it. Inserting runs AddNew →
' AddData → AddUpdate (or AddCancel), or AddLoopBegin → repeated AddNew/AddData/AddUpdate →
' AddLoopEnd, all sharing the mAdd* fields; editing runs EditTable → EditTableUpdate over the
' mEdit* fields.
Option Explicit On

Imports System.Data.OleDb

Public Class classHandleDatabase
#Region "プロパティー定義"
    ''' <summary>
    ''' The single connection every method uses; only the ConnectionPath setter recreates it after
    ''' ConnectionDispose has set it to Nothing.
    ''' </summary>
    Private WithEvents con As OleDbConnection
#End Region

#Region "メンバー定義"
    ' データベース関連のメンバー定義
    Private msPath As String                    ' データベースのパス

    ' 新規追加で使用する定数定義
    Private mAddCommand As OleDbCommand
    ''' <summary>
    ''' Cached adapter for the table being inserted into; while it is not Nothing, AddNew reuses it
    ''' instead of reading the schema again.
    ''' </summary>
    Private mAddAdapter As OleDbDataAdapter
    Private mAddTable As DataTable
    ''' <summary>
    ''' Pending row built by AddNew and filled by AddData; AddData and GetAddData need AddNew to
    ''' have run first.
    ''' </summary>
    Private mAddRow As DataRow
    ''' <summary>
    ''' Table the cached add objects were built for, so AddNew can tell when the caller switches to
    ''' another table.
    ''' </summary>
    Private msAddTableName As String
    ''' <summary>
    ''' True when the insert path opened con itself, so the finishing step (AddUpdate, AddCancel or
    ''' AddLoopEnd) closes it again.
    ''' </summary>
    Private mbAddOpenCon As Boolean
    ''' <summary>
    ''' When True, AddUpdate only queues rows in mAddTable and AddLoopEnd writes them all in one
    ''' Update.
    ''' </summary>
    Private mbAddLoopBegin As Boolean

    ' レコード編集で使用する定数定義
    Private mEditCommand As OleDbCommand
    Private mEditAdapter As OleDbDataAdapter
    ''' <summary>
    ''' Table handed to the caller by EditTable and written back by EditTableUpdate; both share this
    ''' same object.
    ''' </summary>
    Private mEditTable As DataTable
    Private mbEditOpenCon As Boolean

    ' トランザクション関連のメンバー定義
    Private mOleDbTransaction As OleDbTransaction
    ''' <summary>
    ''' True when BeginTrans opened con, so CommitTrans or Rollback close it after ending the
    ''' transaction.
    ''' </summary>
    Private mbTransactionOpenCon As Boolean

    ' コネクションクローズ用キー
    Private mvConnectionCloseKey As Object

    ' エラー時の情報を記録するメンバー
    Private mlLastErrNumber As Integer         ' エラーCode
    ''' <summary>
    ''' Written only by the ConnectionPath setter; other methods let exceptions reach the caller.
    ''' </summary>
    Private msLastErrDescription As String     ' エラー内容

#End Region

#Region "全般"
    Public Sub New()
        mlLastErrNumber = 0
        msLastErrDescription = ""
        ' The connection starts with no connection string, so ConnectionPath must be set before
        ' any query; DataTable returns Nothing until then.
        con = New OleDbConnection()
    End Sub
#End Region

#Region "Connection関連"
    ''' <summary>
    ''' Setting the path closes an open connection and rebuilds the connection string for the Jet
    ''' 4.0 provider, using Value as the data source and the password from mdlProc.GetShortP(). The
    ''' getter returns the stored path even if building failed. A failure is kept in the last-error
    ''' fields rather than thrown, so check GetLastErrNumber afterwards.
    ''' </summary>
    Public Property ConnectionPath As String
        Get
            Return msPath
        End Get
        Set
            ' データベースのパスをセット
            msPath = Value
            ' データベースのパスを基にConStringを設定
            Try
                If con Is Nothing Then
                    con = New OleDbConnection()
                End If
                If con.State = ConnectionState.Open Then
                    con.Close()
                End If
                ' OLEDBプロパイダの指定
                Dim sConStr As String = "Provider=Microsoft.Jet.OLEDB.4.0"
                ' データソースの指定
                sConStr += ";Data Source=" & Value
                sConStr += ";Persist Security Info=False"
                sConStr += ";Jet OLEDB:Database Password=" + mdlProc.GetShortP()

                con.ConnectionString = sConStr
            Catch
                mlLastErrNumber = Err.Number
                msLastErrDescription = Err.Description
                Err.Clear()
                con.Close()
            End Try
        End Set
    End Property

    ' 同一インスタンス内でのデータベースコネクションのオープン処理は入れ子にならない
    ' ※オープンされた時のキーと同じキーを使用しないとクローズされないようにした
    Public Sub ConnectionOpen(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        ' Non-forced: opens only when con is closed and no key is held. For example,
        ' ConnectionOpen("A") then ConnectionOpen("B") leaves the key "A", so only
        ' ConnectionClose("A") closes it. If another method already opened con, no key is recorded
        ' here.
        If bForce = False Then
            If con.State <> ConnectionState.Open Then
                If mvConnectionCloseKey Is Nothing Then
                    con.Open()
                    mvConnectionCloseKey = vKey
                End If
            End If
        Else
            ' Forced: opens if needed and overwrites the held key with vKey in every case.
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If
            mvConnectionCloseKey = vKey
        End If
    End Sub

    ' 同一インスタンス内でのデータベースコネクションのクローズ処理は入れ子にならない
    ' ※オープンされた時のキーと同じキーを使用しないとクローズされないようにした
    Public Sub ConnectionClose(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)

        If bForce = False Then
            '通常
            If con.State <> ConnectionState.Closed Then
                ' Keys are compared with Equals, so boxed values of the same type and value, or
                ' equal strings, count as the same key.
                If Not mvConnectionCloseKey Is Nothing AndAlso mvConnectionCloseKey.Equals(vKey) Then
                    con.Close()
                    mvConnectionCloseKey = Nothing
                End If
            End If
        Else
            '強制クローズ
            If Not mOleDbTransaction Is Nothing Then
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If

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

            If Not con Is Nothing Then
                If con.State <> ConnectionState.Closed Then
                    con.Close()
                End If
            End If
            mvConnectionCloseKey = Nothing
        End If


    End Sub

    ''' <summary>
    ''' A forced close runs only when con is not already closed; afterwards con is Nothing until the
    ''' ConnectionPath setter creates a new one.
    ''' </summary>
    Public Sub ConnectionDispose()
        If Not con Is Nothing Then
            If con.State <> ConnectionState.Closed Then
                ConnectionClose("", True)
            End If
            con.Dispose()
            con = Nothing
        End If
    End Sub


#End Region

#Region "Transaction関連"
    Public Sub BeginTrans()
        ' Nesting is not supported: a second BeginTrans rolls back the first transaction's
        ' uncommitted work before starting a new one.
        If Not mOleDbTransaction Is Nothing Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            mbTransactionOpenCon = False
        End If
        ' Remembers whether this call opened con, so the end of the transaction puts the
        ' connection back in the state it had before.
        If con.State <> ConnectionState.Open Then
            con.Open()
            mbTransactionOpenCon = True
        End If
        ' Only commands created after this point are enlisted; cached add or edit commands built
        ' earlier keep no transaction.
        mOleDbTransaction = con.BeginTransaction()
    End Sub

    Public Sub CommitTrans()
        ' Without an active transaction this does nothing.
        If Not mOleDbTransaction Is Nothing Then
            mOleDbTransaction.Commit()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon = True Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    Public Sub Rollback()
        ' Without an active transaction this does nothing.
        If Not mOleDbTransaction Is Nothing Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon = True Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub
#End Region

#Region "SQL構文実行"
    ' SELECT文以外で使用することを前提としている(返すことができるものはないので...)
    Public Sub Execute(sQuery As String)
        ' Intended for statements that return no rows; the affected-row count is read but
        ' discarded.
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        Try
            Using cmd As New OleDbCommand(sQuery, con)
                cmd.UpdatedRowSource = UpdateRowSource.OutputParameters
                If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction
                Dim lExecutedNum As Integer = cmd.ExecuteNonQuery()
            End Using
        Finally
            ' The Finally closes con even when the statement throws, but only if this call opened
            ' it.
            If bOpenCon = True Then con.Close()
        End Try
    End Sub

    ' データアダプタを返す(参照のみの時に使用するため他のSQL構文では使用はできない)
    Public Function DataAdapter(sQuery As String, ByRef newCon As OleDbConnection) As OleDbDataAdapter
        ' The adapter is returned without running; con is handed back through newCon, and if this
        ' call opened con it is left open, so the caller closes it through newCon once done.
        Dim da As New OleDbDataAdapter
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        Dim cmd As New OleDbCommand()
        cmd.Connection = con
        cmd.CommandText = sQuery
        If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction
        da.SelectCommand = cmd
        newCon = con
        Return da
    End Function

    Public Function DataTable(sQuery As String) As DataTable
        Dim dt As New DataTable
        Dim bOpenCon As Boolean = False
        ' Returns Nothing instead of throwing when no path has been set, unlike the other query
        ' methods.
        If con.ConnectionString.Length = 0 Then Return Nothing

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        ' Up to 10 attempts. Any exception retries, closing and reopening the connection first only
        ' when this call opened it. Setting the count to -1 ends the loop on success. After the
        ' last failed attempt the exception reaches the caller.
        Dim lRetryCount As Integer = 10
        While lRetryCount > 0
            Using cmd As New OleDbCommand()
                Using da As New OleDbDataAdapter()
                    Try
                        cmd.Connection = con
                        cmd.CommandText = sQuery
                        cmd.CommandType = CommandType.Text
                        ' Timeout of 2 seconds per attempt, so a blocked read fails fast and falls
                        ' into the retry loop.
                        cmd.CommandTimeout = 2
                        If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction
                        da.SelectCommand = cmd
                        ' Cleared before each Fill so rows from a failed attempt do not pile up on
                        ' the next one.
                        dt.Clear()
                        da.Fill(dt)
                        ' Example: three failures and then a success take the count 10→9→8→7 and
                        ' then to -1, which ends the loop.
                        lRetryCount = -1
                    Catch ex As Exception
                        ' A deleted-record error (V21.04対策) is retried like any other.
                        lRetryCount -= 1
                        If lRetryCount = 0 Then
                            If bOpenCon = True Then con.Close()
                            Throw
                        End If
                        If bOpenCon = True Then
                            con.Close()
                            con.Open()
                        End If
                    End Try
                End Using
            End Using
        End While
        If bOpenCon = True Then con.Close()
        Return dt
    End Function

    ''' <summary>
    ''' Runs once with no retry; the adapter names the filled table "Table" inside the returned
    ''' DataSet.
    ''' </summary>
    Public Function DataSet(sQuery As String) As DataSet
        Dim ds As New DataSet()
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        Using cmd As New OleDbCommand()
            Using da As New OleDbDataAdapter()
                cmd.Connection = con
                cmd.CommandText = sQuery
                If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction
                da.SelectCommand = cmd
                da.Fill(ds)
            End Using
        End Using
        If bOpenCon = True Then con.Close()
        Return ds
    End Function


    Public Function ExecuteReader(sQuery As String) As OleDbDataReader
        Dim [or] As OleDbDataReader = Nothing
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        Using cmd As New OleDbCommand()
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction

            ' With CloseConnection, closing the returned reader also closes con, whoever opened
            ' it, so the caller must close the reader and should not expect con to stay open
            ' afterwards.
            [or] = cmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Using
        Return [or]
    End Function

    Public Function ExecuteScalarNum(sQuery As String) As Decimal
        ExecuteScalarNum = 0D
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        Using cmd As New OleDbCommand()
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction
            ' The scalar goes through ThatsNullNum with default 0D, which is also the starting
            ' return value.
            ExecuteScalarNum = ThatsNullNum(cmd.ExecuteScalar, 0D)
        End Using
        If bOpenCon = True Then con.Close()
    End Function

    Public Function ExecuteScalarStr(sQuery As String) As String
        ExecuteScalarStr = ""
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        Using cmd As New OleDbCommand()
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            If Not mOleDbTransaction Is Nothing Then cmd.Transaction = mOleDbTransaction
            ' The scalar goes through ThatsNull to become a string.
            ExecuteScalarStr = ThatsNull(cmd.ExecuteScalar)
        End Using
        If bOpenCon = True Then con.Close()
    End Function

    Public Function IsExistTable(sTableName As String) As Boolean
        Dim bExist As Boolean = False
        Dim bOpenCon As Boolean = False
        ' An empty name returns False without touching the connection.
        If Len(sTableName) > 0 Then
            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpenCon = True
            End If
            '"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "TABLE_TYPE"
            Dim buf() As String = New String() {Nothing, Nothing, sTableName, Nothing}
            ' The restriction array filters on the name at position 2; each row is still compared
            ' in upper case, so "items" matches "ITEMS".
            Using maxTable As DataTable = con.GetSchema("Tables", buf)
                For Each d As DataRow In maxTable.Rows
                    If ThatsNull(d.Item("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        bExist = True
                        Exit For
                    End If
                Next
            End Using
            If bOpenCon = True Then con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()
        Return bExist
    End Function

    Public Function IsExistDbField(sTableName As String, sFieldName As String) As Boolean
        Dim bExist As Boolean = False
        Dim bOpenCon As Boolean = False
        ' IsExistTable opens and closes con on its own, so the table check runs before this method
        ' opens con.
        If IsExistTable(sTableName) = True Then
            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpenCon = True
            End If
            '"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"
            Dim buf() As String = New String() {Nothing, Nothing, sTableName, Nothing}
            ' Restricted to the table, then both table and column names are compared in upper
            ' case.
            Using maxTable As DataTable = con.GetSchema("Columns", buf)
                For Each d As DataRow In maxTable.Rows
                    If ThatsNull(d.Item("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        If ThatsNull(d.Item("COLUMN_NAME")).ToUpper = sFieldName.ToUpper Then
                            bExist = True
                            Exit For
                        End If
                    End If
                Next
            End Using
            If bOpenCon = True Then con.Close()
        End If
        If Err.Number <> 0 Then Err.Clear()
        Return bExist
    End Function

    Public Function GetDbTableNames() As String()
        Dim sData() As String
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        ' With no restrictions, every row the provider reports is listed, with no filter on
        ' TABLE_TYPE.
        Using dt As DataTable = con.GetSchema("Tables")
            If dt.Rows.Count > 0 Then
                ReDim sData(dt.Rows.Count - 1)
                Dim lPos As Integer = 0
                For Each dr As DataRow In dt.Rows
                    sData(lPos) = ThatsNull(dr.Item("TABLE_NAME"))
                    lPos += 1
                Next
            Else
                ' With no tables, a one-element array holding "" is returned instead of an empty
                ' array, so check element 0 rather than the length.
                ReDim sData(0)
                sData(0) = ""
            End If
        End Using
        If bOpenCon = True Then con.Close()
        If Err.Number <> 0 Then Err.Clear()
        Return sData
    End Function

    Public Function GetDbTableCount() As Integer
        Dim lTableCount As Integer
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If

        ' Counts the same schema rows as GetDbTableNames, so the two agree except when there are
        ' no tables (0 here, one "" entry there).
        Using dt As DataTable = con.GetSchema("Tables")
            lTableCount = dt.Rows.Count
        End Using
        If bOpenCon = True Then con.Close()
        If Err.Number <> 0 Then Err.Clear()
        Return lTableCount
    End Function

    Public Function GetDbFieldNames(sTableName As String) As String()
        Dim sData() As String
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        ' sTableName goes straight into the SQL, so a name with spaces or a reserved word must
        ' arrive already bracketed. The column list comes from the DataTable read even when the
        ' table has no rows.
        Using dt As DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            If dt.Columns.Count > 0 Then
                ReDim sData(dt.Columns.Count - 1)
                Dim lPos As Integer = 0
                For Each dc As DataColumn In dt.Columns
                    ' Caption defaults to the column name, so this gives the field names in column
                    ' order.
                    sData(lPos) = ThatsNull(dc.Caption)
                    lPos += 1
                Next
            Else
                ReDim sData(0)
                sData(0) = ""
            End If
        End Using
        If bOpenCon = True Then con.Close()
        If Err.Number <> 0 Then Err.Clear()
        Return sData
    End Function

    Public Function GetDbFieldName(sTableName As String, nIndex As Integer) As String
        Dim sData As String = ""
        Dim bOpenCon As Boolean = False
        If IsExistTable(sTableName) = True Then
            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpenCon = True
            End If
            ' WHERE FALSE returns the columns without any rows, so only the schema is read.
            Using dt As DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                ' Out-of-range indexes return "". Example: with 3 columns, nIndex 3 fails the
                ' check because 3 > 2.
                If nIndex >= 0 And nIndex <= dt.Columns.Count - 1 Then
                    sData = ThatsNull(dt.Columns.Item(nIndex).Caption)
                End If
            End Using
        End If
        If bOpenCon = True Then con.Close()
        If Err.Number <> 0 Then Err.Clear()
        Return sData
    End Function

    Public Function GetDbFieldCount(sTableName As String) As Integer
        Dim nCount As Integer = 0
        Dim bOpenCon As Boolean = False
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If
        ' Columns are counted from the schema, so a table with no rows still gives its field
        ' count.
        Using dt As DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            nCount = dt.Columns.Count
        End Using
        If bOpenCon = True Then con.Close()
        If Err.Number <> 0 Then Err.Clear()
        Return nCount
    End Function

    Public Sub AddNew(sTableName As String)
        If Not sTableName = "" Then
            ' A different table name discards the cached objects and leaves loop mode. Example:
            ' AddLoopBegin("A") then AddNew("B") drops A's queued rows and inserts into B one row
            ' at a time. An empty name skips this check and reuses whatever is cached.
            If Not msAddTableName = "" Then
                If Not msAddTableName = sTableName Then
                    '新規追加しようとしているテーブルが開かれているテーブルと異なっていたので一旦クリア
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
            ' WHERE FALSE fills mAddTable with columns only, so NewRow gets the right schema
            ' without loading data.
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
            If Not mOleDbTransaction Is Nothing Then mAddCommand.Transaction = mOleDbTransaction
            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            mAddRow = mAddTable.NewRow
        Else
            ' The same table is already cached, so only a fresh row is made; this is the path each
            ' row takes inside an AddLoopBegin loop.
            mAddRow = mAddTable.NewRow
        End If

    End Sub

    Public Sub AddData(sFields As String, vData As Object)
        ' The column is chosen by name here and by zero-based ordinal in the overload; either
        ' needs AddNew first.
        mAddRow(sFields) = vData
    End Sub

    Public Sub AddData(lIndex As Integer, vData As Object)
        mAddRow(lIndex) = vData
    End Sub


    Public Function GetAddData(sFields As String) As Object
        Return mAddRow(sFields)
    End Function

    ' 更新処理は必ずここで行うこと(AddLoopEndは行わないこと)
    Public Sub AddUpdate()
        Dim ocb As OleDbCommandBuilder = Nothing
        Try
            ' The row joins mAddTable only here; in loop mode it waits there until AddLoopEnd.
            mAddTable.Rows.Add(mAddRow)
            If mbAddLoopBegin = False Then
                ' The command builder derives the INSERT from the adapter's SELECT; brackets as
                ' quote characters let column names with spaces or reserved words work.
                ocb = New OleDbCommandBuilder(mAddAdapter)
                ocb.QuotePrefix = "["
                ocb.QuoteSuffix = "]"
                mAddAdapter.Update(mAddTable)
                ocb.Dispose()
            End If
        Catch ex As Exception
            Throw
        Finally
            ' Cleanup runs whether or not Update succeeded, so after a failed insert the next row
            ' needs a fresh AddNew, which reads the schema again.
            If mbAddLoopBegin = False Then
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
                If mbAddOpenCon = True Then
                    con.Close()
                End If
                mbAddOpenCon = False
                msAddTableName = ""
            End If
        End Try

    End Sub

    ' 新規追加キャンセルの場合はここを使用する
    Public Sub AddCancel()
        ' Resume Next lets the cleanup finish even when parts of the add state were never created.
        On Error Resume Next
        If Not mAddAdapter Is Nothing Then
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        If mbAddOpenCon = True Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
    End Sub

    ' 新規追加ループの初め(AddNewの代わりに使用する)
    Public Sub AddLoopBegin(sTableName As String)
        ' Unlike AddNew, this creates no row, so call AddNew before each row's AddData.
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
        ' Reads the schema only; the table name is concatenated as given, as in AddNew.
        mAddCommand.CommandText = "SELECT * FROM " & sTableName & " WHERE FALSE"
        If Not mOleDbTransaction Is Nothing Then mAddCommand.Transaction = mOleDbTransaction
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)

    End Sub

    ' 新規追加ループの終わり(新規追加でループはさせない方がよい)
    Public Sub AddLoopEnd()
        ' Resume Next lets the cleanup run after a failed Update; the error is kept and rethrown
        ' at the end.
        On Error Resume Next
        Dim ocb As OleDbCommandBuilder = Nothing
        Dim exUpdate As Exception = Nothing
        If Not mAddAdapter Is Nothing Then
            ocb = New OleDbCommandBuilder(mAddAdapter)
            ocb.QuotePrefix = "["
            ocb.QuoteSuffix = "]"

            Err.Clear()
            mAddAdapter.Update(mAddTable)
            ' The Update failure is captured here, so closing con and resetting the add state
            ' still happen before the exception surfaces.
            exUpdate = Err.GetException()
            ocb.Dispose()

            If Not mOleDbTransaction Is Nothing Then
                mAddCommand.Transaction = Nothing
            End If
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
        End If
        If mbAddOpenCon = True Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
        On Error GoTo 0
        ' Rows written before the failing one are not undone here; inside a transaction the caller
        ' can call Rollback.
        If Not exUpdate Is Nothing Then Throw exUpdate

    End Sub
#End Region

#Region "レコード編集"
    ' レコード編集開始
    Public Function EditTable(sSql As String) As DataTable
        ' Each call discards the previous edit session, so edits not yet written back through
        ' EditTableUpdate are lost.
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

        If Not mOleDbTransaction Is Nothing Then mEditCommand.Transaction = mOleDbTransaction
        mEditAdapter.SelectCommand = mEditCommand
        ' AddWithKey loads primary key information, which the command builder in EditTableUpdate
        ' needs to generate UPDATE and DELETE statements keyed on the key columns.
        mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        mEditAdapter.Fill(mEditTable)

        ' If this call opened con, it stays open until EditTableUpdate closes it.
        Return mEditTable
    End Function


    ''' <summary>
    ''' Writes back the rows the caller changed in the table from EditTable. Afterwards that table
    ''' is always cleared and disposed, so a new edit needs another EditTable call.
    ''' </summary>
    Public Sub EditTableUpdate()
        Dim ocb As OleDbCommandBuilder = Nothing
        Try
            ocb = New OleDbCommandBuilder(mEditAdapter)
            ocb.QuotePrefix = "["
            ocb.QuoteSuffix = "]"

            mEditAdapter.Update(mEditTable)
        Catch ex As Exception
            Throw
        Finally
            ocb.Dispose()
            If Not mOleDbTransaction Is Nothing Then
                mEditCommand.Transaction = Nothing
            End If
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
            mEditCommand.Dispose()
            mEditCommand = Nothing

            If mbEditOpenCon = True Then
                ' con.Open()は行っていない
                con.Close()
                mbEditOpenCon = False
            End If
        End Try



    End Sub
#End Region

#Region "その他関数"
    ''' <summary>
    ''' Only the ConnectionPath setter sets this value; ClearErr resets it to 0.
    ''' </summary>
    Public Function GetLastErrNumber() As Integer
        Return mlLastErrNumber
    End Function

    Public Function GetLastErrDescription() As String
        Return msLastErrDescription
    End Function

    Public Sub ClearErr()
        mlLastErrNumber = 0
        msLastErrDescription = ""
    End Sub

#End Region


End Class
