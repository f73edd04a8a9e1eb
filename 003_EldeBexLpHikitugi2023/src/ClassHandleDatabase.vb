' Wraps one OleDbConnection to a Jet database file and provides query, scalar, schema, insert and
' edit helpers over it. Most helpers open the connection only when it is closed and close it again
' only if they opened it, so a caller that opens it first through ConnectionOpen or BeginTrans
' keeps one connection across many calls. The commands they build are enlisted in the pending
' transaction when there is one. Inserts run three ways: AddNew, AddData and AddUpdate per record;
' AddLoopBegin to AddLoopEnd, batching rows in memory; or AddLoopBeginQuery to AddLoopEndQuery,
' reusing one parameterized INSERT. Edits go through EditTable, then EditTableUpdate, and most
' failures are swallowed, with some recorded for GetLastErrNumber and GetLastErrDescription.
Option Explicit On
Imports System.Data.OleDb
Imports System.Globalization

''' <summary>
''' DB操作用クラス
''' </summary>
Public Class ClassHandleDatabase
    ''' <summary>
    ''' Values are appended to the connection string as a Mode setting and combine as flags:
    ''' eShareExclusive is 12, which is eShareDenyRead (4) plus eShareDenyWrite (8). eUnknown
    ''' matches no case in SetConnectionPath, so it appends no extra Mode.
    ''' </summary>
    Public Enum enumDbOpenMode
        eUnknown = 0
        eReadOnly = 1
        eWriteOnly = 2
        eReadWrite = 3
        eShareDenyRead = 4
        eShareDenyWrite = 8
        eShareExclusive = 12
        eShareDenyNone = 16
    End Enum

    ''' <summary>
    ''' The one connection that every helper and the add, edit and transaction state share;
    ''' ConnectionDispose sets it to Nothing, after which the other methods have no connection to
    ''' use.
    ''' </summary>
    Private WithEvents con As OleDbConnection
    Private msPath As String
    '追加
    Private mAddCommand As OleDbCommand
    Private mAddAdapter As OleDbDataAdapter
    Private mAddTable As DataTable
    Private mAddRow As DataRow
    Private msAddTableName As String
    ''' <summary>
    ''' True when AddNew or one of the loop-begin methods opened the connection itself, so the
    ''' matching update, cancel or end call closes it again.
    ''' </summary>
    Private mbAddOpenCon As Boolean
    ''' <summary>
    ''' While True, AddUpdate only appends rows to mAddTable in memory, and AddLoopEnd or
    ''' AddLoopEndQuery later writes them and clears this flag.
    ''' </summary>
    Private mbAddLoopBegin As Boolean
    '編集
    Private mEditCommand As OleDbCommand
    Private mEditAdapter As OleDbDataAdapter
    Private mEditTable As DataTable
    ''' <summary>
    ''' Set when EditTable had to open the connection; EditTableUpdate closes it only in that case.
    ''' </summary>
    Private mbEditOpenCon As Boolean
    Private mOleDbTransaction As OleDbTransaction
    ''' <summary>
    ''' Records that BeginTrans opened the connection, so CommitTrans and Rollback close it only
    ''' then and leave a caller-opened connection open.
    ''' </summary>
    Private mbTransactionOpenCon As Boolean
    ''' <summary>
    ''' Key of the caller that opened the connection through ConnectionOpen; only a non-forced
    ''' ConnectionClose with an equal key closes it, and a forced close clears it.
    ''' </summary>
    Private mvConnectionCloseKey As Object
    ''' <summary>
    ''' Holds the last recorded error; a later successful call does not reset it, only ClearErr
    ''' does.
    ''' </summary>
    Private mlLastErrNumber As Integer
    Private msLastErrDescription As String = ""
    ''' <summary>
    ''' Defaults to eShareDenyNone, so a path set without choosing a mode appends Mode=16.
    ''' </summary>
    Private meDbOpenMode As enumDbOpenMode = enumDbOpenMode.eShareDenyNone
    Private mbNotCloseConnection As Boolean

    Public Sub New()
        con = New OleDbConnection
    End Sub

    ''' <summary>
    ''' コネクションパスの取得
    ''' </summary>
    Public Property ConnectionPath() As String
        Get
            Return msPath
        End Get
        Set(ByVal Value As String)
            ' Assigning the path rebuilds the connection string at once, closing an open
            ' connection first.
            msPath = Value
            SetConnectionPath()
        End Set
    End Property

    Public Property ConnectionMode() As enumDbOpenMode
        Get
            Return meDbOpenMode
        End Get
        Set(ByVal Value As enumDbOpenMode)
            meDbOpenMode = Value
            ' Changing the mode also rebuilds the connection string, using the current msPath.
            If con IsNot Nothing Then SetConnectionPath()
        End Set
    End Property

    ''' <summary>
    ''' Builds the Jet 4.0 connection string from msPath and meDbOpenMode. It creates the connection
    ''' if it was disposed and closes it if open, because ConnectionString cannot be changed on an
    ''' open connection. Any error is recorded and the connection closed.
    ''' </summary>
    Private Sub SetConnectionPath()
        Dim strConnect As String
        Try
            If con Is Nothing Then
                con = New OleDbConnection
            End If

            ' An OleDbConnection rejects a new ConnectionString while open, so it is closed before
            ' the assignment.
            If con.State = ConnectionState.Open Then con.Close()

            strConnect = "Provider=Microsoft.Jet.OLEDB.4.0"
            strConnect &= ";Data Source='" & msPath & "'"
            strConnect &= ";Mode=Share Deny None"
            strConnect &= ";Persist Security Info=False"
            strConnect &= ";Jet OLEDB:Engine Type=5"
            strConnect &= ";Jet OLEDB:Database Password=" & GetShortP()
            Select Case meDbOpenMode
                Case enumDbOpenMode.eReadOnly
                    strConnect &= ";Mode=1"
                Case enumDbOpenMode.eWriteOnly
                    strConnect &= ";Mode=2"
                Case enumDbOpenMode.eReadWrite
                    strConnect &= ";Mode= 3"
                Case enumDbOpenMode.eShareDenyRead
                    strConnect &= ";Mode= 4"
                Case enumDbOpenMode.eShareDenyWrite
                    strConnect &= ";Mode= 8"
                Case enumDbOpenMode.eShareExclusive
                    strConnect &= ";Mode= 12"
                Case enumDbOpenMode.eShareDenyNone
                    strConnect &= ";Mode= 16"
            End Select
            con.ConnectionString = strConnect
        Catch
            mlLastErrNumber = Err.Number
            msLastErrDescription = Err.Description
            Err.Clear()
            con.Close()
        End Try
    End Sub

    ''' <summary>
    ''' コネクション・オープン
    ''' </summary>
    Public Sub ConnectionOpen()
        ConnectionOpen("", False)
    End Sub

    ''' <summary>
    ''' コネクション・オープン
    ''' </summary>
    Public Sub ConnectionOpen(ByVal vKey As Object)
        ConnectionOpen(vKey, False)
    End Sub

    ''' <summary>
    ''' Without bForce, the connection opens only if it is closed and no key is held, and the key is
    ''' recorded. For example, ConnectionOpen("A") opens and stores "A", and a nested
    ''' ConnectionOpen("B") does nothing. With bForce, the key is always replaced, and the
    ''' connection opens if it is closed. If the connection was closed while a key was still held,
    ''' only a forced call reopens it.
    ''' </summary>
    Public Sub ConnectionOpen(ByVal vKey As Object, ByVal bForce As Boolean)
        If Not bForce Then
            If con.State <> ConnectionState.Open AndAlso mvConnectionCloseKey Is Nothing Then
                ConnectionOpenProc()
                mvConnectionCloseKey = vKey
            End If
        Else
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
            End If
            mvConnectionCloseKey = vKey
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection and swallows every failure, so callers learn the outcome only from
    ''' con.State. A "file name is not correct" error stops at once. Any other failure is retried up
    ''' to 5 more times with about 200 ms of sleep per retry, so 6 attempts in all, taking roughly a
    ''' second before giving up.
    ''' </summary>
    Private Sub ConnectionOpenProc()
        Dim nCount As Integer

        On Error Resume Next
        Err.Clear()
        con.Open()
        If Err.Description = "ファイル名が正しくありません。" Then Exit Sub
        If con.State <> ConnectionState.Open Then
            Do While nCount < 5
                System.Threading.Thread.Sleep(100)
                ' DoEvents keeps the UI message loop running while the retries wait.
                Application.DoEvents()
                Err.Clear()
                con.Open()
                System.Threading.Thread.Sleep(100)
                If con.State = ConnectionState.Open Then Exit Do

                If Err.Description = "ファイル名が正しくありません。" Then Exit Do
                nCount += 1
            Loop
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' コネクション・クローズ
    ''' </summary>
    Public Sub ConnectionClose()
        ConnectionClose("", False)
    End Sub

    Public Sub ConnectionClose(ByVal vKey As Object)
        ConnectionClose(vKey, False)
    End Sub

    ''' <summary>
    ''' A non-forced close acts only when the connection is not closed and the held key equals vKey;
    ''' ConnectionClose() passes "" and so matches ConnectionOpen(). A forced close ignores the key.
    ''' It rolls back any pending transaction, disposes the add and edit objects, closes the
    ''' connection and clears the key, with every error swallowed.
    ''' </summary>
    Public Sub ConnectionClose(ByVal vKey As Object, ByVal bForce As Boolean)
        On Error Resume Next
        If Not bForce Then
            If con.State <> 0 Then
                If mvConnectionCloseKey IsNot Nothing AndAlso mvConnectionCloseKey.Equals(vKey) Then
                    con.Close()
                    mvConnectionCloseKey = Nothing
                End If
            End If
        Else
            '処置
            If mOleDbTransaction IsNot Nothing Then
                ' Pending work is rolled back, not committed, when a forced close interrupts a
                ' transaction.
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If

            If mAddTable IsNot Nothing Then
                mAddTable.Dispose()
                mAddTable = Nothing
            End If
            If mAddAdapter IsNot Nothing Then
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
            End If
            If mAddCommand IsNot Nothing Then
                mAddCommand.Dispose()
                mAddCommand = Nothing
            End If
            If mEditAdapter IsNot Nothing Then
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
            End If
            If mEditCommand IsNot Nothing Then
                mEditCommand.Dispose()
                mEditCommand = Nothing
            End If
            If mEditTable IsNot Nothing Then
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
            End If
            If Not (con Is Nothing) Then
                If con.State <> 0 Then
                    con.Close()
                End If
            End If
            mvConnectionCloseKey = Nothing
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' コネクション・ディスポーズ（破棄）
    ''' </summary>
    Public Sub ConnectionDispose()
        ' The forced close runs only when the connection is not closed, but the connection is
        ' disposed in either case; it must be recreated, for example through ConnectionPath,
        ' before further use.
        If Not (con Is Nothing) Then
            If con.State <> 0 Then
                ConnectionClose("", True)
            End If
            con.Dispose()
            con = Nothing
        End If
    End Sub

    ''' <summary>
    ''' トランザクション開始
    ''' </summary>
    Public Sub BeginTrans()
        ' A transaction already pending is rolled back silently, so calling BeginTrans twice
        ' discards the first transaction's work.
        If mOleDbTransaction IsNot Nothing Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            mbTransactionOpenCon = False
        End If
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            mbTransactionOpenCon = True
        End If
        ' BeginTransaction throws if ConnectionOpenProc could not open the connection, because
        ' BeginTrans has no error handling of its own.
        mOleDbTransaction = con.BeginTransaction()
    End Sub

    ''' <summary>
    ''' コミット終了
    ''' </summary>
    Public Sub CommitTrans()
        ' Does nothing when no transaction is pending; otherwise it commits and closes the
        ' connection only if BeginTrans opened it.
        If mOleDbTransaction IsNot Nothing Then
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
    ''' ロールバック
    ''' </summary>
    Public Sub Rollback()
        ' Mirrors CommitTrans but discards the work; it is a no-op without a pending transaction.
        If mOleDbTransaction IsNot Nothing Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon Then
                con.Close()
            End If
            mbTransactionOpenCon = False
        End If
    End Sub

    ''' <summary>
    ''' SQL文実行
    ''' </summary>
    Public Sub Execute(ByVal sQuery As String)
        ' Execution errors are recorded for GetLastErrNumber; the connection is closed afterwards only if this call
        ' opened it.
        Dim bOpenCon As Boolean

        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If
        ' Commands on a connection with a pending OleDb transaction must carry that transaction,
        ' so it is attached here, as in every other command this class builds.
        Using cmd As New OleDbCommand(sQuery, con)
            cmd.UpdatedRowSource = UpdateRowSource.OutputParameters
            If mOleDbTransaction IsNot Nothing Then cmd.Transaction = mOleDbTransaction
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                ' A failure here includes the case where the connection could not be opened,
                ' because ExecuteNonQuery then throws on the closed connection.
                mlLastErrNumber = Err.Number
                msLastErrDescription = ex.Message
            End Try
        End Using
        If bOpenCon Then con.Close()
    End Sub

    ''' <summary>
    ''' SELECT文実行
    ''' </summary>
    Public Function DataAdapter(ByVal sQuery As String, ByRef newCon As OleDbConnection) As OleDbDataAdapter
        DataAdapter = New OleDbDataAdapter
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
        End If
        Dim cmd As OleDbCommand = New OleDbCommand()
        cmd.Connection = con
        cmd.CommandText = sQuery
        If mOleDbTransaction IsNot Nothing Then cmd.Transaction = mOleDbTransaction
        DataAdapter.SelectCommand = cmd
        newCon = con
    End Function

    ''' <summary>
    ''' SELECT文実行
    ''' </summary>
    Public Function DataTable(ByVal sQuery As String) As DataTable
        Dim retTable As New DataTable
        retTable.Locale = CultureInfo.InvariantCulture
        Dim bOpenCon As Boolean

        ' With no connection string yet, opening would fail, so the method returns Nothing instead
        ' of an empty table.
        If con.ConnectionString.Length = 0 Then
            Return Nothing
        End If

        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If

        ' i counts the remaining attempts, and success sets it to -1 to leave the loop: 10
        ' consecutive general failures leave i at 0 and return an empty table with no error
        ' recorded.
        Dim i As Integer = 10
        While i > 0
            Using cmd As New OleDbCommand()
                Using da As New OleDbDataAdapter()
                    Try
                        cmd.Connection = con
                        cmd.CommandText = sQuery
                        cmd.CommandType = CommandType.Text
                        ' A 2-second timeout keeps each attempt short so the retries finish
                        ' quickly.
                        cmd.CommandTimeout = 2
                        If mOleDbTransaction IsNot Nothing Then
                            cmd.Transaction = mOleDbTransaction
                        End If
                        da.SelectCommand = cmd
                        ' Rows from a failed partial fill are removed before each retry, so the
                        ' result holds one attempt's rows only.
                        retTable.Clear()
                        da.Fill(retTable)
                        i = -1
                    Catch ex As Exception When mOleDbTransaction IsNot Nothing
                        mlLastErrNumber = Err.Number
                        msLastErrDescription = ex.Message
                        Exit While
                    Catch ex As Exception When ex.Message = "レコードは削除されています。"    '追加
                        ' For a "record is deleted" error, one attempt is used up and the
                        ' connection is reopened before trying again, as in the general branch.
                        i -= 1
                        con.Close()
                        ConnectionOpenProc()
                    Catch ex As Exception When ex.Message = "ファイル名が正しくありません。"   '追加
                        con.Close()
                        Exit While
                    Catch ex As Exception When ex.Message.EndsWith("を認識できません。")    '追加
                        con.Close()
                        Exit While
                    Catch ex As Exception
                        i -= 1
                        con.Close()
                        ConnectionOpenProc()
                    End Try
                End Using
            End Using
        End While

        If bOpenCon = True Then con.Close()

        If retTable.Rows.Count = 0 Then
        End If
        Return retTable
    End Function

    ''' <summary>
    ''' SELECT文実行
    ''' </summary>
    Public Function DataSet(ByVal sQuery As String) As DataSet
        On Error Resume Next
        Dim retDataSet As New DataSet
        retDataSet.Locale = CultureInfo.InvariantCulture
        Dim bOpenCon As Boolean

        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If
        Using cmd As New OleDbCommand()
            Using da As New OleDbDataAdapter()
                cmd.Connection = con
                cmd.CommandText = sQuery
                If mOleDbTransaction IsNot Nothing Then
                    cmd.Transaction = mOleDbTransaction
                End If
                da.SelectCommand = cmd
                da.Fill(retDataSet)
            End Using
        End Using
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
        Return retDataSet
    End Function

    ''' <summary>
    ''' Returns an open reader or Nothing on failure. Because of CommandBehavior.CloseConnection,
    ''' closing the reader also closes the connection, even when the caller had opened it
    ''' beforehand. If no reader was produced, the connection is closed only when this call opened
    ''' it.
    ''' </summary>
    Public Function ExecuteReader(ByVal sQuery As String) As OleDbDataReader
        On Error Resume Next
        ExecuteReader = Nothing
        Dim bOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If
        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If
            ExecuteReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Using
        If ExecuteReader Is Nothing AndAlso bOpenCon Then con.Close()
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, converted through ThatsNullNum. When
    ''' ExecuteScalar fails, On Error Resume Next skips the assignment, so the result stays 0.
    ''' </summary>
    Public Function ExecuteScalarDecimal(ByVal sQuery As String) As Decimal
        On Error Resume Next
        Dim resultDb As Decimal = 0
        Dim bOpenCon As Boolean

        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If

        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If
            resultDb = ThatsNullNum(cmd.ExecuteScalar)
        End Using
        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return resultDb
    End Function

    ''' <summary>
    ''' Runs the decimal version and converts its result, so a failure also yields the conversion of
    ''' 0.
    ''' </summary>
    Public Function ExecuteScalarInteger(ByVal sQuery As String) As Integer
        Return ThatsNullInt(ExecuteScalarDecimal(sQuery))
    End Function

    ''' <summary>
    ''' Same flow as ExecuteScalarDecimal, but the value goes through ThatsNull, and a failure
    ''' leaves the result as "".
    ''' </summary>
    Public Function ExecuteScalarString(ByVal sQuery As String) As String
        On Error Resume Next
        Dim resultDb As String = ""
        Dim bOpenCon As Boolean

        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If

        Using cmd As New OleDbCommand
            cmd.Connection = con
            cmd.CommandText = sQuery
            cmd.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then
                cmd.Transaction = mOleDbTransaction
            End If
            resultDb = ThatsNull(cmd.ExecuteScalar)
        End Using
        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return resultDb
    End Function

    ''' <summary>
    ''' テーブルが存在するか調べる
    ''' </summary>
    Public Function IsExistTable(ByVal sTableName As String) As Boolean
        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim rs As DataRow

        If Len(sTableName) > 0 Then
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
                bOpenCon = True
            End If
            ' OLE DB schema restrictions are positional (catalog, schema, table name, table type),
            ' so index 2 filters by table name.
            Dim restrictions As String() = New String(3) {}
            restrictions(2) = sTableName
            Using dt As DataTable = con.GetSchema("Tables", restrictions)
                For Each rs In dt.Rows
                    If ThatsNull(rs("TABLE_NAME")).ToUpper(CultureInfo.CurrentCulture) = sTableName.ToUpper(CultureInfo.CurrentCulture) Then
                        IsExistTable = True
                        Exit For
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
    ''' テーブルにフィールドが存在するかを調べる
    ''' </summary>
    ''' <param name="sTableName">調べるテーブル名</param>
    ''' <param name="sFieldName">調査するフィールド名</param>
    ''' <returns>存在する場合:TRUE
    ''' 存在しない場合:FALSE</returns>
    Public Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim rs As DataRow
        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
                bOpenCon = True
            End If

            Dim restrictions As String() = New String(3) {}
            restrictions(2) = sTableName
            Using dt As DataTable = con.GetSchema("Columns", restrictions)
                For Each rs In dt.Rows
                    If ThatsNull(rs("TABLE_NAME")).ToUpper(CultureInfo.CurrentCulture) = sTableName.ToUpper(CultureInfo.CurrentCulture) Then
                        If ThatsNull(rs("COLUMN_NAME")).ToUpper(CultureInfo.CurrentCulture) = sFieldName.ToUpper(CultureInfo.CurrentCulture) Then
                            IsExistDbField = True
                            Exit For
                        End If
                    End If
                Next
            End Using
            If bOpenCon = True Then con.Close()
        End If
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' DB内に存在するテーブル名のリストを取得
    ''' </summary>
    Public Function GetDbTableNames() As String()
        On Error Resume Next
        Dim Tables() As String
        Dim bOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If

        Dim nCount As Integer
        Using dt As DataTable = con.GetSchema("Tables")
            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    Console.WriteLine("{0} = {1}", dc.ColumnName, dr(dc))
                Next
                Console.WriteLine("============================")
            Next
            If dt.Rows.Count > 0 Then
                ReDim Tables(dt.Rows.Count - 1)
                For Each Row As DataRow In dt.Rows

                    If ThatsNull(Row("TABLE_TYPE")) = "TABLE" Then
                        Tables(nCount) = ThatsNull(Row("TABLE_NAME"))
                        nCount += 1
                    End If
                Next
                ReDim Preserve Tables(nCount - 1)
            Else
                ReDim Tables(0)
                Tables(0) = ""
            End If
        End Using
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
        Return Tables
    End Function

    ''' <summary>
    ''' DB内のテーブル数を返す
    ''' </summary>
    Public Function GetDbTableCount() As Integer
        On Error Resume Next
        Dim bOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If

        Using dt As DataTable = con.GetSchema("Tables")
            GetDbTableCount = dt.Rows.Count
        End Using

        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' テーブルのフィールド名一覧を取得
    ''' </summary>
    Public Function GetDbFieldNames(ByVal sTableName As String) As String()
        On Error Resume Next
        Dim FieldNames() As String
        Dim bOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If
        Using dt As DataTable = DataTable("SELECT * FROM " & sTableName)
            If dt.Columns.Count > 0 Then
                Dim i As Integer
                Dim dc As DataColumn
                ReDim FieldNames(dt.Columns.Count - 1)
                i = 0
                For Each dc In dt.Columns
                    ' A DataColumn's Caption defaults to its ColumnName, so these are the column
                    ' names as returned by the query.
                    FieldNames(i) = ThatsNull(dc.Caption)
                    i += 1
                Next
            Else
                ReDim FieldNames(0)
                FieldNames(0) = ""
            End If
        End Using
        If bOpenCon = True Then
            con.Close()
        End If

        If Err.Number Then Err.Clear()
        Return FieldNames
    End Function

    ''' <summary>
    ''' インデックスからフィールド名を取得
    ''' </summary>
    Public Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String
        On Error Resume Next
        Dim bOpenCon As Boolean

        GetDbFieldName = ""

        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
                bOpenCon = True
            End If
            Using dt As DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                If nIndex >= 0 And nIndex <= dt.Columns.Count - 1 Then
                    GetDbFieldName = ThatsNull(dt.Columns(nIndex).Caption)
                End If
            End Using
        End If

        If bOpenCon = True Then con.Close()
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' テーブルのフィールド数を返す
    ''' </summary>
    Public Function GetDbFieldCount(ByVal sTableName As String) As Integer
        On Error Resume Next
        Dim num As Integer = 0
        Dim bOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            bOpenCon = True
        End If
        Using dt As DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)
            num = dt.Columns.Count
        End Using
        If bOpenCon = True Then
            con.Close()
        End If
        If Err.Number Then Err.Clear()
        Return num
    End Function

    ''' <summary>
    ''' フィールドの情報を取得
    ''' </summary>
    ''' <param name="sTableName">調べるテーブル名</param>
    ''' <param name="sFieldName">調査するフィールド名</param>
    ''' <param name="FieldType">フィールドの型</param>
    ''' <param name="FieldNotNull">未定</param>
    ''' <param name="FieldMaxSize">未定</param>
    ''' <returns>フィールドが存在する場合:TRUE
    ''' フィールドが存在しない場合:FALSE</returns>
    Public Function GetDbFieldInfo(ByVal sTableName As String, ByVal sFieldName As String, ByRef FieldType As Integer, ByRef FieldNotNull As Boolean, ByRef FieldMaxSize As Integer) As Boolean
        On Error Resume Next
        Dim bOpenCon As Boolean
        Dim i As Integer
        Dim rs As DataRow
        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
                bOpenCon = True
            End If
            Dim restrictions As String() = New String(3) {}
            restrictions(2) = sTableName
            Using dt As DataTable = con.GetSchema("Columns", restrictions)
                For Each rs In dt.Rows
                    If ThatsNull(rs("TABLE_NAME")).ToUpper(CultureInfo.CurrentCulture) = sTableName.ToUpper(CultureInfo.CurrentCulture) Then
                        If ThatsNull(rs("COLUMN_NAME")).ToUpper(CultureInfo.CurrentCulture) = sFieldName.ToUpper(CultureInfo.CurrentCulture) Then
                            FieldType = ThatsNullInt(rs("data_type").ToString)
                            FieldNotNull = Not ThatsNullBln(rs("IS_NULLABLE"), False)
                            FieldMaxSize = ThatsNullInt(rs("CHARACTER_MAXIMUM_LENGTH"))
                            For i = 0 To rs.Table.Columns.Count - 1
                            Next
                            GetDbFieldInfo = True
                            Exit For
                        End If
                    End If
                Next
            End Using
            If bOpenCon = True Then
                con.Close()
            End If
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' テーブルにレコードを追加する用意をする
    ''' </summary>
    ''' <param name="sTableName">追加するテーブル名</param>
    Public Sub AddNew(ByVal sTableName As String)
        On Error Resume Next
        If sTableName <> "" And _
           msAddTableName <> "" And _
           msAddTableName <> sTableName Then
            mAddTable.Dispose()
            mAddTable = Nothing
            mAddAdapter.Dispose()
            mAddAdapter = Nothing
            mAddCommand.Dispose()
            mAddCommand = Nothing
            mbAddLoopBegin = False
        End If

        If mAddAdapter Is Nothing Then
            mAddCommand = New OleDbCommand
            mAddAdapter = New OleDbDataAdapter
            mAddTable = New DataTable()
            mAddTable.Locale = CultureInfo.InvariantCulture
            msAddTableName = sTableName
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
                mbAddOpenCon = True
            End If
            mAddCommand.Connection = con
            ' WHERE FALSE loads only the schema, so the adapter knows the columns without reading
            ' any records.
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"
            If mOleDbTransaction IsNot Nothing Then
                mAddCommand.Transaction = mOleDbTransaction
            End If
            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            mAddRow = mAddTable.NewRow()
        Else
            mAddRow = mAddTable.NewRow()
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 追加するデータをセットする
    ''' </summary>
    ''' <param name="sFields">フィールド名</param>
    ''' <param name="vData">データ</param>
    Public Sub AddData(ByVal sFields As String, ByVal vData As Object)
        On Error Resume Next
        mAddRow(sFields) = vData
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 追加するデータをセットする
    ''' </summary>
    ''' <param name="lIndex">フィールドのインデックス</param>
    ''' <param name="vData">データ</param>
    Public Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)
        On Error Resume Next
        mAddRow(lIndex) = vData
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Reads a field of the pending row; an unknown name returns Nothing.
    ''' </summary>
    Public Function GetAddData(ByVal sFields As String) As Object
        On Error Resume Next
        Return mAddRow(sFields)
        If Err.Number Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Attaches the pending row to mAddTable. Outside loop mode, it writes the table at once
    ''' through a command builder and then, even after a failure, disposes the add state, closes the
    ''' connection if AddNew opened it and clears the table name. In loop mode, the row stays in
    ''' memory until AddLoopEnd. Failures are recorded.
    ''' </summary>
    Public Sub AddUpdate()
        Dim oleCommandBuilder As OleDbCommandBuilder = Nothing
        Try
            mAddTable.Rows.Add(mAddRow)
            If Not mbAddLoopBegin Then
                oleCommandBuilder = New OleDbCommandBuilder(mAddAdapter)
                ' Square-bracket quoting lets the generated INSERT handle column names with spaces
                ' or reserved words.
                oleCommandBuilder.QuotePrefix = "["
                oleCommandBuilder.QuoteSuffix = "]"
                mAddAdapter.Update(mAddTable)
                oleCommandBuilder.Dispose()
            End If
        Catch ex As Exception
            mlLastErrNumber = Err.Number
            msLastErrDescription = ex.Message
        Finally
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
    ''' Discards the pending add state and closes the connection if the add path opened it;
    ''' mbAddLoopBegin is left as it was.
    ''' </summary>
    Public Sub AddCancel()
        On Error Resume Next
        If mAddAdapter IsNot Nothing Then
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
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' ループされていなかったときの以下の処理
    ''' </summary>
    Public Sub AddLoopBegin(ByVal sTableName As String)
        On Error Resume Next
        mbAddLoopBegin = True
        mAddCommand = New OleDbCommand()
        mAddAdapter = New OleDbDataAdapter()
        mAddTable = New DataTable()
        mAddTable.Locale = CultureInfo.InvariantCulture
        msAddTableName = sTableName
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            mbAddOpenCon = True
        End If
        mAddCommand.Connection = con
        mAddCommand.CommandText = "SELECT * FROM " & sTableName
        If mOleDbTransaction IsNot Nothing Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Sends only the rows in the Added state, so the existing records loaded by AddLoopBegin are
    ''' not rewritten. A failure is recorded. The command is detached from the transaction before
    ''' disposal, the connection is closed if the loop opened it, and loop mode ends.
    ''' </summary>
    Public Sub AddLoopEnd()
        On Error Resume Next
        Dim cb As OleDbCommandBuilder = Nothing
        If mAddAdapter IsNot Nothing Then
            cb = New OleDbCommandBuilder(mAddAdapter)
            cb.QuotePrefix = "["
            cb.QuoteSuffix = "]"
            mAddAdapter.Update(mAddTable.Select(Nothing, Nothing, DataViewRowState.Added))
            If Err.Number Then
                mlLastErrNumber = Err.Number
                msLastErrDescription = Err.Description
            End If
            cb.Dispose()
            If mOleDbTransaction IsNot Nothing Then
                mAddCommand.Transaction = Nothing
            End If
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
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Public Sub AddLoopBeginQuery(ByVal sTableName As String)
        On Error Resume Next
        mbAddLoopBegin = True
        mAddCommand = New OleDbCommand()
        msAddTableName = sTableName
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            mbAddOpenCon = True
        End If
        mAddCommand.Connection = con
        Dim s1 As String = "INSERT INTO " & sTableName & "("
        Dim s2 As String = ") VALUES ("
        Dim i As Integer
        ' The shared connection is already open at this point, so the DataTable helper leaves it
        ' open.
        With DataTable("SELECT TOP 1 * FROM " & sTableName)
            For i = 0 To .Columns.Count - 1
                s1 &= "[" & .Columns(i).Caption & "]" & ","
                s2 &= "@" & .Columns(i).Caption & ","
                ' Only a column captioned "ID" gets an Integer parameter defaulting to 0. Every
                ' other column is sent as Char defaulting to "" for text columns and to Null
                ' otherwise, so fields not set through AddLoopDataQuery are inserted with these
                ' defaults.
                If .Columns(i).Caption = "ID" Then
                    mAddCommand.Parameters.Add("@" & .Columns(i).Caption, OleDbType.Integer)
                    mAddCommand.Parameters("@" & .Columns(i).Caption).Value = 0
                Else
                    mAddCommand.Parameters.Add("@" & .Columns(i).Caption, OleDbType.Char)
                    mAddCommand.Parameters("@" & .Columns(i).Caption).Value = If(.Columns(i).DataType Is GetType(String), CObj(""), DBNull.Value)
                End If
            Next i
        End With
        ' Drops the trailing comma left by the loop from both the column list and the value list.
        s1 = s1.Substring(0, s1.Length - 1)
        s2 = s2.Substring(0, s2.Length - 1)
        mAddCommand.CommandText = s1 & s2 & ")"
        If mOleDbTransaction IsNot Nothing Then
            mAddCommand.Transaction = mOleDbTransaction
        End If
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the parameter by column name. A value stays set for later rows until it is
    ''' overwritten, so fields not set again repeat the previous row's value. An unknown name is
    ''' ignored.
    ''' </summary>
    Public Sub AddLoopDataQuery(ByVal sFieldName As String, ByVal vData As Object)
        On Error Resume Next
        mAddCommand.Parameters("@" & sFieldName).Value = vData
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Runs the INSERT with the current parameter values and records any failure, so the loop can
    ''' continue with the next row.
    ''' </summary>
    Public Sub AddLoopUpdateQuery()
        On Error Resume Next
        mAddCommand.ExecuteNonQuery()
        If Err.Number Then
            mlLastErrNumber = Err.Number
            msLastErrDescription = Err.Description
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Ends the query loop: it detaches and disposes the command, closes the connection if
    ''' AddLoopBeginQuery opened it and leaves loop mode.
    ''' </summary>
    Public Sub AddLoopEndQuery()
        On Error Resume Next
        If mOleDbTransaction IsNot Nothing Then
            mAddCommand.Transaction = Nothing
        End If
        mAddCommand.Dispose()
        mAddCommand = Nothing
        If mbAddOpenCon Then
            con.Close()
        End If
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 編集するためのテーブル取得
    ''' </summary>
    Public Function EditTable(ByVal sSql As String) As DataTable
        On Error Resume Next
        '古いテーブルがある場合消し去る
        If mEditAdapter IsNot Nothing Then
            mEditAdapter.Dispose()
            mEditAdapter = Nothing
        End If
        If mEditCommand IsNot Nothing Then
            mEditCommand.Dispose()
            mEditCommand = Nothing
        End If
        If mEditTable IsNot Nothing Then
            mEditTable.Clear()
            mEditTable.Dispose()
            mEditTable = Nothing
        End If
        mEditCommand = New OleDbCommand
        mEditAdapter = New OleDbDataAdapter
        mEditTable = New DataTable()
        mEditTable.Locale = CultureInfo.InvariantCulture
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            mbEditOpenCon = True
        End If
        mEditCommand.Connection = con
        mEditCommand.CommandText = sSql
        If mOleDbTransaction IsNot Nothing Then
            mEditCommand.Transaction = mOleDbTransaction
        End If
        mEditAdapter.SelectCommand = mEditCommand
        ' AddWithKey loads the primary key, which the command builder needs in order to generate
        ' UPDATE and DELETE commands.
        mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        mEditAdapter.Fill(mEditTable)
        If Err.Number Then
            Err.Clear()
        End If
        Return mEditTable
    End Function

    ''' <summary>
    ''' 編集をための専用のテーブルに対して行ったデータ更新をテーブル名指定せずに行う
    ''' </summary>
    Public Sub EditTableUpdate()
        Dim cb As OleDbCommandBuilder = Nothing
        Try
            cb = New OleDbCommandBuilder(mEditAdapter)
            cb.QuotePrefix = "["
            cb.QuoteSuffix = "]"
            mEditAdapter.Update(mEditTable)
        Catch ex As Exception
            mlLastErrNumber = Err.Number
            msLastErrDescription = ex.Message
        Finally
            cb.Dispose()
            If mOleDbTransaction IsNot Nothing Then
                mEditCommand.Transaction = Nothing
            End If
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
    ''' Number of the last recorded error, or 0 when nothing has been recorded since construction or
    ''' the last ClearErr.
    ''' </summary>
    Public ReadOnly Property GetLastErrNumber() As Integer
        Get
            GetLastErrNumber = mlLastErrNumber
        End Get
    End Property

    Public ReadOnly Property GetLastErrDescription() As String
        Get
            GetLastErrDescription = msLastErrDescription
        End Get
    End Property

    Public Sub ClearErr()
        mlLastErrNumber = 0
        msLastErrDescription = ""
    End Sub

    Public Function GetCon() As OleDbConnection
        GetCon = con
    End Function

    ''' <summary>
    ''' Adopts an outside connection as the shared connection and copies its data source into
    ''' msPath. Its connection string is kept as given, until ConnectionPath or ConnectionMode is
    ''' set and rebuilds it.
    ''' </summary>
    Public Sub SetCon(ByRef value As OleDbConnection)
        con = value
        mbNotCloseConnection = True
        msPath = con.DataSource
    End Sub
End Class
