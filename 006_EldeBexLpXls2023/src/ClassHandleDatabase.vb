' Wraps one OLE DB connection to an Access database file with helpers that run SQL, read results,
' look up schema, and stage inserts and edits. Most methods open the shared connection when it is
' closed and close it again before returning, leaving an already-open connection open, so single
' calls need no connection handling. A caller can keep the connection open across calls with
' ConnectionOpen and ConnectionClose, which use a key so that only the opener closes it.
' BeginTrans stores a transaction that the query methods attach to their commands, so calls made
' before CommitTrans or Rollback join it. Inserts run AddNew or AddLoopBegin, then AddData per
' field, then AddUpdate or AddLoopEnd, and edits run EditTable then EditTableUpdate; each pair
' keeps its state in fields between the calls.
Imports System.Data.OleDb

Public Class ClassHandleDatabase
    Implements IDisposable
    ''' <summary>
    ''' The single connection that every method uses; only the ConnectionPath setter gives it a
    ''' connection string.
    ''' </summary>
    Private WithEvents con As OleDbConnection
    Private msPath As String

    Private mAddCommand As OleDbCommand         'ADD用変数
    Private mAddAdapter As OleDbDataAdapter     'ADD用変数
    Private mAddTable As DataTable              'ADD用変数
    Private mAddRow As DataRow                  'ADD用変数
    Private msAddTableName As String            'ADD用変数
    ''' <summary>
    ''' True when an add session opened the connection itself, so the end of the session closes it
    ''' and leaves a connection the caller opened alone.
    ''' </summary>
    Private mbAddOpenCon As Boolean             'ADD用変数
    ''' <summary>
    ''' True between AddLoopBegin and AddLoopEnd; while it is set, AddUpdate only queues rows in
    ''' mAddTable and the write is left to AddLoopEnd.
    ''' </summary>
    Private mbAddLoopBegin As Boolean           'ADD用変数

    Private mEditCommand As OleDbCommand        'EDIT用変数
    Private mEditAdapter As OleDbDataAdapter    'EDIT用変数
    Private mEditTable As DataTable             'EDIT用変数
    ''' <summary>
    ''' True when EditTable opened the connection, so EditTableUpdate closes it afterwards.
    ''' </summary>
    Private mbEditOpenCon As Boolean            'EDIT欲変数

    Private mOleDbTransaction As OleDbTransaction       'ＯｌｅＤｂTransaction用変数
    ''' <summary>
    ''' True when BeginTrans opened the connection, so CommitTrans or Rollback closes it once the
    ''' transaction ends.
    ''' </summary>
    Private mbTransactionOpenCon As Boolean             'ＯｌｅＤｂTransaction用変数

    ''' <summary>
    ''' Key given to the ConnectionOpen call that holds the connection, or Nothing when no key holds
    ''' it; a non-forced ConnectionClose closes only for a key that Equals this one.
    ''' </summary>
    Private mvConnectionCloseKey As Object      'Connection.Closeのキー

    ''' <summary>
    ''' Only the ConnectionPath setter writes these; other methods raise or skip their errors
    ''' without recording them, and ClearErr resets both.
    ''' </summary>
    Private mlLastErrNumber As Integer = 0      '直前エラー番号
    Private msLastErrDescription As String = "" '直前エラーの説明

    ''' <summary>
    ''' The connection starts with no connection string, so ConnectionPath must be set before any
    ''' method opens it.
    ''' </summary>
    Sub New()
        con = New OleDbConnection
    End Sub

    ''' <summary>
    ''' Accessデータベースファイルパス
    ''' </summary>
    ''' <para>パス名</para>
    ''' <remarks></remarks>
    Public Property ConnectionPath As String
        Get
            Return msPath
        End Get
        Set(ByVal value As String)
            ' Stored before the string is built, so the getter returns the new path even when the
            ' rest of the setter fails.
            msPath = value

            Try
                ' A connection string cannot be changed on an open connection, so it is closed
                ' first; the next method that needs it reopens it against the new file.
                If con.State = ConnectionState.Open Then
                    con.Close()
                End If
                ' Example: value C:\data\a.mdb gives the provider part, then ";Data
                ' Source=C:\data\a.mdb;Persist Security Info=False;Jet OLEDB:Database Password="
                ' followed by whatever GetShortP returns.
                Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0"
                ConnectionString &= ";Data Source=" & value
                ConnectionString &= ";Persist Security Info=False"
                ConnectionString &= ";Jet OLEDB:Database Password=" & GetShortP()
                con.ConnectionString = ConnectionString
            Catch
                ' Errors here are not raised; they are kept for GetLastErrNumber and
                ' GetLastErrDescription, so a caller must check those after setting the path.
                Me.mlLastErrNumber = Err.Number
                Me.msLastErrDescription = Err.Description
                Err.Clear()
                con.Close()
            End Try
        End Set
    End Property

    ''' <summary>
    ''' connection open
    ''' </summary>
    ''' <para>キー</para>
    ''' <para>強制openフラグ</para>
    ''' <remarks>キーでロックする</remarks>
    Public Sub ConnectionOpen(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        ' Non-forced: opens only when the connection is closed and no key is held, and only then
        ' records the key; if the connection is already open, the key is not recorded and a later
        ' non-forced ConnectionClose with it does nothing.
        If bForce = False Then
            If con.State <> ConnectionState.Open Then
                If mvConnectionCloseKey Is Nothing Then
                    con.Open()
                    mvConnectionCloseKey = vKey
                End If
            End If

        Else
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If
            ' Forced: the given key replaces any key already held, whether or not this call opened
            ' the connection.
            mvConnectionCloseKey = vKey
        End If
    End Sub

    ''' <summary>
    ''' connection close
    ''' </summary>
    ''' <para>キー</para>
    ''' <para>強制openフラグ</para>
    ''' <remarks>キーでアンロックする</remarks>
    Public Sub ConnectionClose(ByVal vKey As Object, Optional ByVal bForce As Boolean = False)
        ' Example: after ConnectionOpen("A"), ConnectionClose("B") leaves the connection open
        ' without any error, while ConnectionClose("A") closes it and frees the key.
        If bForce = False Then
            If Not con.State = ConnectionState.Closed Then
                ' Equals is used rather than Is, so two separate strings with the same text count
                ' as the same key.
                If mvConnectionCloseKey IsNot Nothing AndAlso mvConnectionCloseKey.Equals(vKey) Then
                    con.Close()
                    mvConnectionCloseKey = Nothing
                End If
            End If

        Else
            'トランザクション
            If Not mOleDbTransaction Is Nothing Then
                ' Forced close clears all pending work before closing: the open transaction is
                ' rolled back, and any queued add rows or edit rows are thrown away unwritten.
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If

            'AddNew関数用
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

            'Edit関連関数用
            If Not mEditAdapter Is Nothing Then
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
            End If
            If Not mEditCommand Is Nothing Then
                mEditCommand.Dispose()
                mEditCommand = Nothing
            End If
            If Not mEditTable Is Nothing Then
                ' A table returned earlier by EditTable is this same object, so a caller still
                ' holding it finds it empty.
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
            End If

            'connection
            If Not con.State = ConnectionState.Closed Then
                con.Close()
                mvConnectionCloseKey = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' connection dispose
    ''' </summary>
    ''' <remarks>オブジェクトの破棄</remarks>
    Public Sub ConnectionDispose()
        ' Leaves con as Nothing; every method reads con, so the object cannot be used after this
        ' call.
        If Not con Is Nothing Then
            If Not con.State = ConnectionState.Closed Then
                ConnectionClose("", True)
            End If
            con.Dispose()
            con = Nothing
        End If
    End Sub

    ''' <summary>
    ''' トランザクション開始
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginTrans()
        'すでに開始されている場合はロールバック
        If Not mOleDbTransaction Is Nothing Then
            ' A second BeginTrans does not nest; it rolls back the first transaction's work and
            ' starts a new one.
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            mbTransactionOpenCon = False
        End If

        'オープンしていない場合はオープンにする
        If con.State <> ConnectionState.Open Then
            ' If the connection was already open, for example through ConnectionOpen, the flag
            ' stays False and CommitTrans or Rollback leaves it open.
            con.Open()
            mbTransactionOpenCon = True
        End If

        'トランザクション開始
        mOleDbTransaction = con.BeginTransaction

    End Sub

    ''' <summary>
    ''' トランザクションコミット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CommitTrans()
        ' Does nothing when no transaction is pending.
        If Not mOleDbTransaction Is Nothing Then
            mOleDbTransaction.Commit()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing

            ' Closes only a connection that BeginTrans opened itself.
            If mbTransactionOpenCon = True Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If

    End Sub

    ''' <summary>
    ''' トランザクションロールバック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Rollback()
        ' Same rules as CommitTrans, but the work is undone; a call without a pending transaction
        ' does nothing.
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

    ''' <summary>
    ''' SQLを実行する。もしトランザクション中であれば自動的に実行される。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <remarks>クエリー文字列を実行する</remarks>
    Public Sub Execute(ByVal sQuery As String)
        'こ接続している場合
        Dim bDisConnect As Boolean = False

        ' The flag records whether this call opened the connection, so a connection held by a key
        ' or a transaction is not closed when the call returns.
        If con.State <> ConnectionState.Open Then
            con.Open()
            bDisConnect = True
        End If

        Try
            Using Cmd As New OleDbCommand(sQuery, con)

                Cmd.UpdatedRowSource = UpdateRowSource.OutputParameters

                'トランザクション中の場合
                If Not mOleDbTransaction Is Nothing Then
                    ' The OLE DB provider rejects a command run on a connection with a pending
                    ' transaction unless the command's Transaction is set, so each query method
                    ' attaches it.
                    Cmd.Transaction = mOleDbTransaction
                End If

                ' The count of affected rows is discarded; errors from the query reach the caller.
                Cmd.ExecuteNonQuery()
            End Using
        Finally
            '切断
            If bDisConnect = True Then
                ' Inside Finally, so a connection this call opened is closed even when the query
                ' fails.
                con.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' データ・アダプターを返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>OleDbConnectionを返す</para>
    ''' <remarks>DataAdapterを返す</remarks>
    Public Function DataAdapter(ByVal sQuery As String, ByRef newCon As OleDbConnection) As OleDbDataAdapter

        'DataAdapter作成
        Dim DataAdp As New OleDbDataAdapter

        'データべース接続してDataAdapter作成
        If Not con.State = ConnectionState.Open Then con.Open()

        'コマンドセット
        Dim Cmd As New OleDbCommand()
        ' No flag records who opened the connection, so it stays open after the call returns;
        ' newCon is set to the same object as con, not a copy, so closing it closes the shared
        ' connection.
        Cmd.Connection = con
        Cmd.CommandText = sQuery
        'トランザクション中の場合
        If Not mOleDbTransaction Is Nothing Then
            ' The adapter's later Fill runs inside the pending transaction, if there is one.
            Cmd.Transaction = mOleDbTransaction
        End If

        'データアダプターにセット
        DataAdp.SelectCommand = Cmd

        '返り値用にコネクションをコピー
        newCon = con

        '返す
        Return DataAdp
    End Function

    ''' <summary>
    ''' データ・テーブルを返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>データ・テーブル</para>
    ''' <remarks>DataTableを返す</remarks>
    Public Function DataTable(ByVal sQuery As String) As DataTable
        Dim DtTbl As New DataTable
        Dim bDisConnect As Boolean = False

        ' With no connection string the result is Nothing rather than an empty table, so callers
        ' must test for Nothing.
        If con.ConnectionString.Length = 0 Then Return Nothing

        ' This flag drives both the reopen between retries and the final close.
        If Not con.State = ConnectionState.Open Then
            con.Open()
            bDisConnect = True
        End If

        ' Up to 10 attempts. Any exception runs the query again, first reopening the connection
        ' only when this call opened it, so a pending transaction is kept. After the tenth
        ' failure the loop ends without raising, and the table holds whatever the last Fill
        ' loaded, often nothing. So a bad query or a missing table looks like an empty result.
        Dim retryCount As Integer = 10

        ' Example: success on the first Fill sets the count from 10 to -1 and ends the loop; two
        ' failures and then a success go 10, 9, 8, then -1, running Fill three times.
        While retryCount > 0
            Using Cmd As New OleDbCommand, da As New OleDbDataAdapter
                Try
                    Cmd.Connection = con
                    Cmd.CommandText = sQuery
                    Cmd.CommandType = CommandType.Text
                    ' Each attempt has a 2-second command timeout.
                    Cmd.CommandTimeout = 2

                    If Not mOleDbTransaction Is Nothing Then
                        Cmd.Transaction = mOleDbTransaction
                    End If

                    da.SelectCommand = Cmd

                    ' Cleared before each Fill so rows loaded by a failed attempt are not mixed
                    ' with the next attempt's rows.
                    DtTbl.Clear()
                    da.Fill(DtTbl)
                    retryCount = -1
                    Continue While
                Catch ex As Exception
                    ' A deleted-record error is retried like any other.
                    retryCount -= 1
                    If bDisConnect = True Then
                        con.Close()
                        con.Open()
                    End If
                    Continue While
                End Try

            End Using
        End While

        If bDisConnect = True Then
            con.Close()
        End If

        ' Both branches return the same table, so an empty result is an empty table, never
        ' Nothing.
        If DtTbl.Rows.Count > 0 Then
            Return DtTbl
        Else
            Return DtTbl
        End If


    End Function

    ''' <summary>
    ''' データ・セットを返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>データ・セット</para>
    ''' <remarks>データ・セットを返す</remarks>
    Public Function DataSet(ByVal sQuery As String) As DataSet
        ' Unlike DataTable there is no retry and no error handling: errors from Fill reach the
        ' caller, and Fill names the result tables Table, Table1 and so on.
        Dim ds As New DataSet
        Dim bDisConnect As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bDisConnect = True
        End If

        Using cmd As New OleDbCommand
            Using da As New OleDbDataAdapter

                cmd.Connection = con
                cmd.CommandText = sQuery
                'トランザクション中の場合
                If Not mOleDbTransaction Is Nothing Then
                    cmd.Transaction = mOleDbTransaction
                End If

                da.SelectCommand = cmd
                da.Fill(ds)

            End Using

        End Using

        If bDisConnect = True Then
            con.Close()
        End If

        Return ds
    End Function

    ''' <summary>
    ''' データ・リーダーを返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>データ・リーダー</para>
    ''' <remarks>データ・リーダーを返す</remarks>
    Public Function ExecuteReader(ByVal sQuery As String) As OleDbDataReader
        Dim reader As OleDbDataReader = Nothing

        ' No flag is kept; CommandBehavior.CloseConnection below makes closing the reader close
        ' the shared connection, even one held by a key or a pending transaction, so the caller
        ' must close the reader to release it.
        If con.State <> ConnectionState.Open Then
            con.Open()
        End If

        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            ' With Text, OLE DB runs CommandText as a query.
            cmd.CommandType = CommandType.Text
            'トランザクション中の場合
            If Not mOleDbTransaction Is Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If

            '接続は切断される。
            reader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Using

        Return reader
    End Function

    ''' <summary>
    ''' クエリー文字列を実行し、最初の行の最初の列の値をBoolean型変数として返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>返り値：クエリーの実行結果</para>
    ''' <remarks></remarks>
    Public Function ExecuteScalarBool(ByVal sQuery As String) As Boolean
        ' VarType reports Empty for Nothing (no row) and Null for DBNull, so both give False.
        Dim bRet As Boolean = False
        'こ接続している場合
        Dim bDisConnect As Boolean = False

        If Not (con.State = ConnectionState.Open) Then
            Call con.Open()
            bDisConnect = True
        End If

        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            'トランザクション中の場合
            If Not mOleDbTransaction Is Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If

            Try
                Dim vVal As Object = cmd.ExecuteScalar()

                Select Case VarType(vVal)
                    ' Example: "0" and "False" as text give False and "1" gives True, while a
                    ' number goes through CBool, so 0 gives False and any nonzero value gives
                    ' True.
                    Case VariantType.Empty, VariantType.Null
                        bRet = False
                    Case VariantType.String
                        Dim sBuf As String = ThatsNull(vVal)
                        ' The text compared is whatever ThatsNull returns; every text other than
                        ' these two gives True.
                        bRet = (sBuf <> "0") And (sBuf <> "False")
                    Case Else
                        bRet = CBool(vVal)
                End Select

            Catch
                ' Any failure, from the query itself or from CBool, is swallowed and reads as
                ' False, so a bad query cannot be told apart from a false value.
                bRet = False
            End Try
        End Using

        '切断
        If bDisConnect = True Then Call con.Close()

        Return bRet
    End Function

    ''' <summary>
    ''' クエリー文字列を実行し、最初の行の最初の列の値をDecimal型変数として返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>返り値：クエリーの実行結果</para>
    ''' <remarks></remarks>
    Public Function ExecuteScalarDecimal(ByVal sQuery As String) As Decimal
        ' No Try here: a failing query raises to the caller.
        Dim dRet As Decimal = 0
        'こ接続している場合
        Dim bDisConnect As Boolean = False

        If Not (con.State = ConnectionState.Open) Then
            Call con.Open()
            bDisConnect = True
        End If

        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            'トランザクション中の場合
            If Not mOleDbTransaction Is Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If
            ' The raw scalar, including Nothing for no row, is passed to ThatsNullNum to produce
            ' the Decimal.
            dRet = ThatsNullNum(cmd.ExecuteScalar())
        End Using

        '切断
        If bDisConnect = True Then Call con.Close()

        Return dRet
    End Function

    ''' <summary>
    ''' クエリー文字列を実行し、最初の行の最初の列の値をInteger変数として返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>返り値：クエリーの実行結果</para>
    ''' <remarks></remarks>
    Public Function ExecuteScalarInteger(ByVal sQuery As String) As Integer
        ' Goes through the Decimal path, so it runs the same query with the same error behavior
        ' before ThatsNullInt narrows the value.
        Return ThatsNullInt(ExecuteScalarDecimal(sQuery))
    End Function

    ''' <summary>
    ''' クエリー文字列を実行し、最初の行の最初の列の値をString型変数として返す。
    ''' </summary>
    ''' <para>クエリー文字列</para>
    ''' <para>返り値：クエリーの実行結果</para>
    ''' <remarks></remarks>
    Public Function ExecuteScalarStr(ByVal sQuery As String) As String
        ' Same connection rules as ExecuteScalarDecimal, with the scalar turned into text by
        ' ThatsNull.
        Dim sRet As String = ""
        'こ接続している場合
        Dim bDisConnect As Boolean = False

        If Not (con.State = ConnectionState.Open) Then
            Call con.Open()
            bDisConnect = True
        End If

        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            'トランザクション中の場合
            If Not mOleDbTransaction Is Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If
            sRet = ThatsNull(cmd.ExecuteScalar())
        End Using

        '切断
        If bDisConnect = True Then Call con.Close()

        Return sRet
    End Function

    ''' <summary>
    ''' テーブル存在確認（2003以降：OLDB4.0プロバイダだと取得できない）
    ''' </summary>
    ''' <para>テーブル名</para>
    ''' <para>ture:存在</para>
    ''' <remarks></remarks>
    Public Function IsExistTable(ByVal sTableName As String) As Boolean
        ' With Resume Next any failure, such as a connection that cannot open, is skipped and the
        ' result stays False instead of raising.
        On Error Resume Next
        IsExistTable = False
        Dim bOpenCon As Boolean = False
        Dim OpenFlg() As String

        ' An empty name returns False without touching the connection.
        If Len(sTableName) > 0 Then

            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpenCon = True
            End If

            ' The Tables schema takes four restrictions (catalog, schema, table name, table type);
            ' index 2 asks the provider for rows of this table name only.
            ReDim OpenFlg(3)
            OpenFlg(2) = sTableName

            Using dt As DataTable = con.GetSchema("Tables", OpenFlg)
                For Each r As DataRow In dt.Rows
                    ' Comparing upper-case forms makes the match case-insensitive, so "customers"
                    ' finds a table listed as "CUSTOMERS".
                    If ThatsNull(r("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        IsExistTable = True
                        Exit For
                    End If
                Next
            End Using

            If bOpenCon = True Then
                con.Close()
            End If

        End If
        ' Clearing Err keeps an error that was skipped here from being seen by the caller's own
        ' Err checks.
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' テーブルフィールド存在確認
    ''' </summary>
    ''' <para>テーブル名</para>
    ''' <para>フィールド名</para>
    ''' <para>ture:存在</para>
    ''' <remarks></remarks>
    Public Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
        On Error Resume Next
        IsExistDbField = False
        Dim bOpenCon As Boolean = False
        Dim OpenFlg() As String

        ' IsExistTable opens and closes the connection on its own, so the field lookup runs only
        ' for a known table.
        If IsExistTable(sTableName) Then

            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpenCon = True
            End If

            ' For the Columns schema index 2 is again the table name, so only that table's columns
            ' come back.
            ReDim OpenFlg(3)
            OpenFlg(2) = sTableName

            Using dt As DataTable = con.GetSchema("Columns", OpenFlg)
                For Each r As DataRow In dt.Rows
                    If ThatsNull(r("TABLE_NAME")).ToUpper = sTableName.ToUpper Then
                        ' The field name is matched case-insensitively, like the table name.
                        If ThatsNull(r("COLUMN_NAME")).ToUpper = sFieldName.ToUpper Then
                            IsExistDbField = True
                            Exit For
                        End If
                    End If
                Next
            End Using

            If bOpenCon = True Then
                con.Close()
            End If

        End If

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' データベースのテーブル名称を順次返す。
    ''' </summary>
    ''' <para>リターンされる配列の数は前もってGetDbTableCount()で取得する必要がある。</para>
    ''' <para>テーブル名前配列を返す</para>
    ''' <remarks></remarks>
    Public Function GetDbTableNames() As String()
        ' Errors are skipped under Resume Next, so a failed open or schema read is not raised.
        On Error Resume Next
        Dim sRet() As String
        Dim bOpenCon As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If

        ' No restriction is passed, so every row the Tables schema returns is listed, whatever its
        ' TABLE_TYPE.
        Using dt As DataTable = con.GetSchema("Tables")
            If dt.Rows.Count > 0 Then
                ' The array is sized here from the same row count GetDbTableCount reports.
                ReDim sRet(dt.Rows.Count - 1)
                Dim idx As Integer = 0
                For Each r As DataRow In dt.Rows
                    sRet(idx) = ThatsNull(r("TABLE_NAME"))
                    idx += 1
                Next
            Else
                ' With no rows the result is a one-element array holding an empty string, not an
                ' empty array.
                ReDim sRet(0)
                sRet(0) = ""
            End If
        End Using

        '切断
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()

        Return sRet
    End Function

    ''' <summary>
    ''' テーブル部数を返す。
    ''' </summary>
    ''' <para>テーブル数を返す</para>
    ''' <remarks></remarks>
    Public Function GetDbTableCount() As Integer
        On Error Resume Next

        Dim bOpenCon As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If

        Using dt As DataTable = con.GetSchema("Tables")
            ' Counts the same unrestricted schema rows that GetDbTableNames lists; if the read
            ' fails, the count stays at 0.
            GetDbTableCount = dt.Rows.Count
        End Using

        '切断
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' テーブルのフィールド名称を順次返す。
    ''' </summary>
    ''' <para>リターンされる配列の数は前もってGetDbFieldCount()で取得する必要がある。</para>
    ''' <para></para>
    ''' <remarks></remarks>
    Public Function GetDbFieldNames(ByVal sTableName As String) As String()
        On Error Resume Next
        Dim sRet() As String
        Dim bOpenCon As Boolean = False

        ' Opening here first means the inner DataTable call finds the connection open and leaves
        ' it open, so it is closed once, below.
        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If

        ' sTableName goes into the SQL unchanged, so a name with spaces or reserved words must be
        ' passed already in brackets; TOP 1 limits the rows while the column list comes from the
        ' result.
        Using dt As DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            If dt.Columns.Count > 0 Then
                ReDim sRet(dt.Columns.Count - 1)
                Dim idx As Integer = 0
                For Each r As DataColumn In dt.Columns
                    ' A DataColumn's Caption defaults to its ColumnName, so these are the field
                    ' names as the query returned them.
                    sRet(idx) = ThatsNull(r.Caption)
                    idx += 1
                Next
            Else
                ReDim sRet(0)
                sRet(0) = ""
            End If
        End Using

        '切断
        If bOpenCon = True Then
            con.Close()
        End If


        If Err.Number Then Err.Clear()

        Return sRet
    End Function

    ''' <summary>
    ''' テーブルの指定されたINDEXのフィールド名称を返す。
    ''' </summary>
    ''' <para></para>
    ''' <para></para>
    ''' <remarks></remarks>
    Public Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String
        On Error Resume Next
        GetDbFieldName = ""
        Dim bOpenCon As Boolean = False

        ' An unknown table returns the empty string without running any SQL.
        If IsExistTable(sTableName) Then

            If con.State <> ConnectionState.Open Then
                con.Open()
                bOpenCon = True
            End If

            ' WHERE FALSE returns no rows, but Fill still builds the columns, which is all this
            ' method needs.
            Using dt As DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                ' Example: with three columns the valid indexes are 0 to 2, so index 3 or -1
                ' leaves the result as the empty string.
                If nIndex >= 0 And nIndex <= dt.Columns.Count - 1 Then
                    GetDbFieldName = ThatsNull(dt.Columns(nIndex).Caption)
                End If
            End Using

        End If

        '切断
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' テーブルのフィールド数を返す。
    ''' </summary>
    ''' <para></para>
    ''' <para></para>
    ''' <remarks></remarks>
    Public Function GetDbFieldCount(ByVal sTableName As String) As Integer
        On Error Resume Next
        GetDbFieldCount = 0
        Dim bOpenCon As Boolean = False

        If con.State <> ConnectionState.Open Then
            con.Open()
            bOpenCon = True
        End If

        ' There is no existence check: for a missing table, DataTable swallows ten failed attempts
        ' and returns an empty table, so the count is 0.
        Using dt As DataTable = DataTable("SELECT Top 1 * FROM " & sTableName)
            GetDbFieldCount = dt.Columns.Count
        End Using

        '切断
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' テーブルデータの追加開始
    ''' </summary>
    ''' <para>テーブル名</para>
    ''' <remarks></remarks>
    Public Sub AddNew(ByVal sTableName As String)
        On Error Resume Next
        ' Switching to a different table discards the pending add state, including rows queued in
        ' loop mode, and leaves loop mode.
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

        ' When state for the same table already exists (loop mode or a repeated AddNew), only a
        ' fresh row is made from the loaded table.
        If mAddAdapter Is Nothing Then
            mAddCommand = New OleDbCommand
            mAddAdapter = New OleDbDataAdapter
            mAddTable = New DataTable

            msAddTableName = sTableName

            'データベースに接続
            If con.State <> ConnectionState.Open Then
                con.Open()
                mbAddOpenCon = True
            End If

            mAddCommand.Connection = con
            ' WHERE FALSE loads the table's columns with no rows, so the new row has the right
            ' layout; AddUpdate's command builder later derives the INSERT from this SELECT.
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
            'トランザクション中の場合
            If Not mOleDbTransaction Is Nothing Then
                mAddCommand.Transaction = mOleDbTransaction
            End If
            mAddAdapter.SelectCommand = mAddCommand
            'データアダプターでデータセットを取得
            mAddAdapter.Fill(mAddTable)

            '新規行を作成
            mAddRow = mAddTable.NewRow
        Else
            ' NewRow only shapes the row; it joins the table when AddUpdate adds it.
            mAddRow = mAddTable.NewRow
        End If

    End Sub

    ''' <summary>
    ''' データ追加（フィールド名指定）
    ''' </summary>
    ''' <para>フィールド名</para>
    ''' <para>データ</para>
    ''' <remarks></remarks>
    Public Sub AddData(ByVal sFields As String, ByVal vData As Object)
        ' The name must be a column loaded by AddNew, and AddNew must run first so that mAddRow
        ' exists; the DataRow raises on an unknown column or a value it cannot convert.
        mAddRow.Item(sFields) = vData
    End Sub

    ''' <summary>
    ''' データ追加（フィールドindex指定）
    ''' </summary>
    ''' <para>index番号</para>
    ''' <para>データ</para>
    ''' <remarks></remarks>
    Public Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)
        ' The index is zero-based, in the column order of the SELECT that AddNew ran.
        mAddRow.Item(lIndex) = vData
    End Sub

    ''' <summary>
    ''' データ取得（フィールド名指定）
    ''' </summary>
    ''' <para>フィールド名</para>
    ''' <para>データ</para>
    ''' <remarks></remarks>
    Public Function GetAddData(ByVal sFields As String) As Object
        ' Reads back the pending row's value; a column not yet set reads as DBNull.Value.
        Return mAddRow.Item(sFields)
    End Function

    ''' <summary>
    ''' テーブルデータの追加
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddUpdate()
        Try
            ' The row enters mAddTable in the Added state, which is what Update turns into an
            ' INSERT.
            mAddTable.Rows.Add(mAddRow)
            ' In loop mode the row only waits in the table; AddLoopEnd writes all queued rows
            ' together.
            If mbAddLoopBegin = False Then
                Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(mAddAdapter)
                ' Bracket quoting lets the generated INSERT work with column names that contain
                ' spaces or are reserved words.
                cb.QuotePrefix = "["
                cb.QuoteSuffix = "]"
                mAddAdapter.Update(mAddTable)
                cb.Dispose()
            End If
        Catch ex As Exception
            ' Rethrown with its stack trace kept.
            Throw
        Finally
            ' Failures above are raised and not recorded for GetLastErrNumber. Outside loop
            ' mode the add state is torn down even on failure, so each AddNew and AddUpdate pair
            ' is one insert.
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

    ''' <summary>
    ''' AddNewをキャンセルする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddCancel()
        ' Drops the pending row, and in loop mode every queued row, without writing anything.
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

    End Sub

    ''' <summary>
    ''' テーブルデータの追加（ループ事開始）
    ''' </summary>
    ''' <para>テーブル名</para>
    ''' <remarks></remarks>
    Public Sub AddLoopBegin(ByVal sTableName As String)
        ' Usage: AddLoopBegin(t), then for each record AddNew(t), AddData and AddUpdate, then
        ' AddLoopEnd; AddNew reuses this state because msAddTableName matches t.
        mbAddLoopBegin = True
        mAddCommand = New OleDbCommand
        mAddAdapter = New OleDbDataAdapter
        mAddTable = New DataTable

        msAddTableName = sTableName

        'データベースに接続
        If con.State <> ConnectionState.Open Then
            con.Open()
            mbAddOpenCon = True
        End If

        mAddCommand.Connection = con
        ' No TOP here, but WHERE FALSE still loads only the columns and no rows.
        mAddCommand.CommandText = "SELECT * FROM " & sTableName & " WHERE FALSE"
        'トランザクション中の場合
        If Not mOleDbTransaction Is Nothing Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)

    End Sub

    ''' <summary>
    ''' テーブルデータの追加（ループ時追加）
    ''' </summary>
    ''' <para></para>
    ''' <remarks></remarks>
    Public Sub AddLoopEnd()
        ' Under Resume Next a failed Update is skipped and the teardown still runs, so queued rows
        ' that were not written are dropped without an error, unlike AddUpdate, which raises.
        On Error Resume Next
        Dim cb As OleDbCommandBuilder = Nothing
        If Not mAddAdapter Is Nothing Then
            cb = New OleDbCommandBuilder(mAddAdapter)
            cb.QuotePrefix = "["
            cb.QuoteSuffix = "]"
            ' A single Update sends one INSERT per queued row, on the shared connection and inside
            ' any pending transaction.
            mAddAdapter.Update(mAddTable)
            cb.Dispose()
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

    End Sub

    ''' <summary>
    ''' テーブルデータの編集をする
    ''' </summary>
    ''' <para>テーブル名</para>
    ''' <remarks></remarks>
    Public Function EditTable(ByVal sSql As String) As DataTable
        ' Under Resume Next a failing query gives back an empty or partly filled table rather than
        ' raising.
        On Error Resume Next

        '使用後の後処理（破棄）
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

        '新規作成
        mEditCommand = New OleDbCommand()
        mEditAdapter = New OleDbDataAdapter()
        mEditTable = New DataTable()

        'データベースに接続
        If con.State <> ConnectionState.Open Then
            con.Open()
            ' The flag is set only when this call opened the connection; EditTableUpdate uses it
            ' to decide whether to close.
            mbEditOpenCon = True
        End If
        mEditCommand.Connection = con

        'SQL文字列をセット
        mEditCommand.CommandText = sSql

        'トランザクション中の場合
        If Not mOleDbTransaction Is Nothing Then
            mEditCommand.Transaction = mOleDbTransaction
        End If

        mEditAdapter.SelectCommand = mEditCommand

        '後で主キーを設定するためSELECT時にスキマテーブルを取得する
        mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey

        'データアダプターでデータセットを取得
        mEditAdapter.Fill(mEditTable)

        ' The caller edits this same table in place; EditTableUpdate writes its added, changed and
        ' deleted rows back.
        Return mEditTable
    End Function

    ''' <summary>
    ''' 編集されたテーブルデータの更新
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EditTableUpdate()
        Dim bCommand As OleDbCommandBuilder = Nothing
        Try
            ' The builder derives INSERT, UPDATE and DELETE from mEditCommand's SELECT; updates
            ' and deletes need the key columns that AddWithKey loaded, so a result without a key
            ' makes Update raise for those rows.
            bCommand = New OleDbCommandBuilder(mEditAdapter)
            bCommand.QuotePrefix = "["
            bCommand.QuoteSuffix = "]"
            ' Only rows whose RowState is not Unchanged are sent to the database.
            mEditAdapter.Update(mEditTable)
        Catch ex As Exception
            Throw
        Finally
            bCommand.Dispose()

            ' From here the session ends whether Update worked or not. The table EditTable
            ' returned is cleared and disposed, so a caller still holding it sees no rows. Update
            ' errors are raised to the caller.
            If Not mOleDbTransaction Is Nothing Then
                mEditCommand.Transaction = Nothing
            End If

            '使用後の後処理（破棄）
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing

            mEditAdapter.Dispose()
            mEditAdapter = Nothing

            mEditCommand.Dispose()
            mEditCommand = Nothing

            If mbEditOpenCon = True Then
                con.Close()
            End If

            mbEditOpenCon = False

        End Try
    End Sub

    ''' <summary>
    ''' 最終エラー番号取得。
    ''' </summary>
    ''' <para>最終エラー番号を返します。</para>
    Public Function GetLastErrNumber() As Integer
        ' Holds the last ConnectionPath failure until ClearErr resets it.
        Return mlLastErrNumber
    End Function

    ''' <summary>
    ''' 最終エラーの説明文字列を取得。
    ''' </summary>
    ''' <para>最終エラーの説明を返します。</para>
    Public Function GetLastErrDescription() As String
        Return msLastErrDescription
    End Function

    ''' <summary>
    ''' エラーをクリアーする
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearErr()
        ' Resets both fields, so GetLastErrNumber returns 0 until the next failure.
        mlLastErrNumber = 0
        msLastErrDescription = ""
    End Sub

    Private disposedValue As Boolean
    ''' <summary>
    ''' Runs the same teardown as ConnectionDispose, but disposedValue makes later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            ' Errors during teardown are skipped, so this method does not raise.
            On Error Resume Next

            '接続が開いていた場合、クローズしオブジェクトの破棄
            If Not con Is Nothing Then
                If Not con.State = ConnectionState.Closed Then
                    ConnectionClose("", True)
                End If
                con.Dispose()
                con = Nothing
            End If

            If Err.Number Then Err.Clear()

        End If
        ' Set even when con was already Nothing, for example after ConnectionDispose.
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Public entry point; it runs the guarded teardown once.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
