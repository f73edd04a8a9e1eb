' Wraps one OleDb connection to a Jet database file and offers query, schema, insert and edit
' helpers over it. The connection string is rebuilt when the path or open mode is set. A caller
' can keep the connection open across calls by passing a key to ConnectionOpen and the same key to
' ConnectionClose; otherwise most helpers open the connection when they find it closed and close
' it again before returning. One transaction at a time is kept in a field that every command
' attaches, so the expected order is BeginTrans, the work, then CommitTrans or Rollback. Most
' helpers swallow errors and return a default value, and only the connection string builder,
' AddUpdate and EditTableUpdate record errors for GetLastErrNumber and GetLastErrDescription.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Globalization

Public Class ClassHandleDatabase
    Implements IDisposable

    ''' <summary>
    ''' Each member's number is the value SetConnectionPath appends as the second Mode key, and
    ''' eShareExclusive is eShareDenyRead plus eShareDenyWrite (4 + 8 = 12); eUnknown appends no
    ''' second Mode key.
    ''' </summary>
    Public Enum EnumDbOpenMode As Integer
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
    ''' The single shared connection that every helper uses, unless SetCon replaces it with a
    ''' connection from outside.
    ''' </summary>
    Private WithEvents con As System.Data.OleDb.OleDbConnection
    Private msPath As String
    ''' <summary>
    ''' State for the single-row and batched insert paths: command, adapter, schema table, the row
    ''' being filled and the table it belongs to; mbAddOpenCon records that the insert path opened
    ''' the connection and must close it.
    ''' </summary>
    Private mAddCommand As System.Data.OleDb.OleDbCommand
    Private mAddAdapter As System.Data.OleDb.OleDbDataAdapter
    Private mAddTable As System.Data.DataTable
    Private mAddRow As System.Data.DataRow
    Private msAddTableName As String
    Private mbAddOpenCon As Boolean
    ''' <summary>
    ''' True between AddLoopBegin or AddLoopBeginQuery and their matching end call; AddUpdate then
    ''' only queues rows instead of writing them.
    ''' </summary>
    Private mbAddLoopBegin As Boolean
    ''' <summary>
    ''' State for EditTable and EditTableUpdate; only one edit table is live at a time.
    ''' </summary>
    Private mEditCommand As System.Data.OleDb.OleDbCommand
    Private mEditAdapter As System.Data.OleDb.OleDbDataAdapter
    Private mEditTable As System.Data.DataTable
    Private mbEditOpenCon As Boolean
    ''' <summary>
    ''' The one open transaction, or Nothing; mbTransactionOpenCon is True when BeginTrans had to
    ''' open the connection, so that commit or rollback closes it again.
    ''' </summary>
    Private mOleDbTransaction As System.Data.OleDb.OleDbTransaction
    Private mbTransactionOpenCon As Boolean
    Private meDbOpenMode As EnumDbOpenMode
    ''' <summary>
    ''' The key of whoever opened the connection through ConnectionOpen; a non-forced
    ''' ConnectionClose only closes it for the same key.
    ''' </summary>
    Private mvConnectionCloseKey As Object
    ''' <summary>
    ''' Set only by SetConnectionPath, AddUpdate and EditTableUpdate when they catch an error, and
    ''' cleared by ClearErr.
    ''' </summary>
    Private mlLastErrNumber As Integer
    Private msLastErrDescription As String = ""
    ''' <summary>
    ''' Set by SetCon so that Dispose leaves a connection supplied from outside open and undisposed.
    ''' </summary>
    Private mbNotCloseConnection As Boolean

    ''' <summary>
    ''' The connection string stays empty until ConnectionPath is set, so until then DataTable
    ''' returns Nothing and the other helpers fail quietly.
    ''' </summary>
    Public Sub New()
        meDbOpenMode = EnumDbOpenMode.eShareDenyNone
        con = New System.Data.OleDb.OleDbConnection()
    End Sub
    ''' <summary>
    ''' Setting the path rebuilds the connection string at once, and an open connection is closed
    ''' while this happens.
    ''' </summary>
    Public Property ConnectionPath() As String
        Get
            Return msPath
        End Get
        Set(ByVal Value As String)
            msPath = Value
            SetConnectionPath()
        End Set
    End Property
    ''' <summary>
    ''' Setting the mode also rebuilds the connection string and closes an open connection, so
    ''' change it only when no work is in progress.
    ''' </summary>
    Public Property ConnectionMode() As EnumDbOpenMode
        Get
            Return meDbOpenMode
        End Get
        Set(ByVal Value As EnumDbOpenMode)
            meDbOpenMode = Value
            If con IsNot Nothing Then
                SetConnectionPath()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds the Jet connection string from msPath and meDbOpenMode. The connection is closed
    ''' first because an OleDbConnection does not accept a new ConnectionString while it is open.
    ''' </summary>
    Private Sub SetConnectionPath()
        Dim lStrWork As String
        Try
            If con Is Nothing Then
                con = New System.Data.OleDb.OleDbConnection()
            End If

            If con.State = ConnectionState.Open Then
                con.Close()
            End If
            lStrWork = "Provider=Microsoft.Jet.OLEDB.4.0"
            lStrWork = lStrWork & ";Data Source='" & msPath & "'"
            lStrWork = lStrWork & ";Mode=Share Deny None"
            lStrWork = lStrWork & ";Persist Security Info=False"
            lStrWork = lStrWork & ";Jet OLEDB:Engine Type=5"
            ' The database password is whatever ModuleSpeProc.GetShortP returns.
            lStrWork = lStrWork & ";Jet OLEDB:Database Password=" & ModuleSpeProc.GetShortP

            ' Appends a second Mode key after the fixed "Share Deny None" one. For example,
            ' eReadOnly adds ";Mode=1", and eUnknown adds nothing.
            Select Case meDbOpenMode
                Case EnumDbOpenMode.eReadOnly
                    lStrWork = lStrWork & ";Mode=1"
                Case EnumDbOpenMode.eWriteOnly
                    lStrWork = lStrWork & ";Mode=2"
                Case EnumDbOpenMode.eReadWrite
                    lStrWork = lStrWork & ";Mode= 3"
                Case EnumDbOpenMode.eShareDenyRead
                    lStrWork = lStrWork & ";Mode= 4"
                Case EnumDbOpenMode.eShareDenyWrite
                    lStrWork = lStrWork & ";Mode= 8"
                Case EnumDbOpenMode.eShareExclusive
                    lStrWork = lStrWork & ";Mode= 12"
                Case EnumDbOpenMode.eShareDenyNone
                    lStrWork = lStrWork & ";Mode= 16"
            End Select

            ' If anything above throws, the Catch records the error and the connection keeps its
            ' previous connection string.
            con.ConnectionString = lStrWork

        Catch ex As System.Exception
            ' エラーの場合、プロパティをクリアして、エラーの場合も接続は、クリア
            mlLastErrNumber = Err.Number
            msLastErrDescription = Err.Description
            Err.Clear()
            con.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Non-forced open: see the two-argument overload.
    ''' </summary>
    Public Sub ConnectionOpen(ByVal vKey As Object)
        ConnectionOpen(vKey, False)
    End Sub
    ''' <summary>
    ''' Without bForce the connection is opened and vKey recorded only when it is closed and nobody
    ''' holds a key, so nested callers neither reopen it nor take over the key. With bForce the key
    ''' is replaced whatever its state. ConnectionOpenProc swallows failures, so the key can be
    ''' recorded even though the connection did not open.
    ''' </summary>
    Public Sub ConnectionOpen(ByVal vKey As Object, ByVal bForce As Boolean)
        If bForce = False Then
            ' 通常の場合

            ' Close状態で Openしていない場合
            If con.State <> ConnectionState.Open AndAlso mvConnectionCloseKey Is Nothing Then
                Call ConnectionOpenProc()
                mvConnectionCloseKey = vKey
            End If

        Else
            ' 強制 
            ' Close状態で　Open
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
            End If

            ' 誰がキーを握っているのか
            mvConnectionCloseKey = vKey
        End If
    End Sub
    ''' <summary>
    ''' Tries Open once, then up to five more times with 100 ms sleeps and DoEvents around each
    ''' attempt, for about one second of waiting at most. Errors are cleared and not recorded, so
    ''' callers find out about failure only from con.State.
    ''' </summary>
    Private Sub ConnectionOpenProc()
        ' OLEDBオブジェクトの異常終了により接続が稼働中のまま、
        ' 再接続できないために、対策をとる
        On Error Resume Next
        con.Open()
        If con.State <> ConnectionState.Open Then
            Dim i As Integer = 0
            While i < 5
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
                con.Open()
                System.Threading.Thread.Sleep(100)
                If con.State = ConnectionState.Open Then
                    Exit While
                End If
                i = i + 1
            End While
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Non-forced close: see the two-argument overload.
    ''' </summary>
    Public Sub ConnectionClose(ByVal vKey As Object)
        ConnectionClose(vKey, False)
    End Sub
    ''' <summary>
    ''' Without bForce the connection closes only when vKey Equals the stored key; other callers'
    ''' calls do nothing. With bForce, any transaction is rolled back, all add and edit objects are
    ''' disposed, the connection is closed and the key is dropped, whoever held it.
    ''' </summary>
    Public Sub ConnectionClose(ByVal vKey As Object, ByVal bForce As Boolean)
        On Error Resume Next
        If bForce = False Then
            If con.State <> ConnectionState.Closed AndAlso mvConnectionCloseKey IsNot Nothing AndAlso mvConnectionCloseKey.Equals(vKey) Then
                Call con.Close()
                mvConnectionCloseKey = Nothing
            End If
        Else
            If mOleDbTransaction IsNot Nothing Then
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
            If con IsNot Nothing Then
                If con.State <> ConnectionState.Closed Then
                    con.Close()
                End If
            End If
            mvConnectionCloseKey = Nothing
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Force-closes through ConnectionClose, then disposes the connection and sets it to Nothing;
    ''' after this, any helper that touches con fails until a new connection is set.
    ''' </summary>
    Public Sub ConnectionDispose()
        If con IsNot Nothing Then
            If con.State <> ConnectionState.Closed Then ConnectionClose("", True)
            con.Dispose()
            con = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only one transaction is kept: a pending one is rolled back before the new one starts. If the
    ''' connection is open from an earlier transaction, it stays open and mbTransactionOpenCon stays
    ''' False, so that connection is not closed at commit.
    ''' </summary>
    Public Sub BeginTrans()
        If mOleDbTransaction IsNot Nothing Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            mbTransactionOpenCon = False
        End If
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbTransactionOpenCon = True
        End If
        ' Commands run on a connection with a pending transaction must carry it, which is why
        ' every helper below attaches mOleDbTransaction to its command.
        mOleDbTransaction = con.BeginTransaction()
    End Sub
    ''' <summary>
    ''' Commits and forgets the transaction, and closes the connection only if BeginTrans opened it;
    ''' when no transaction is pending, it does nothing.
    ''' </summary>
    Public Sub CommitTrans()
        If mOleDbTransaction IsNot Nothing Then
            mOleDbTransaction.Commit()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon = True Then con.Close()
            mbTransactionOpenCon = False
        End If
    End Sub
    ''' <summary>
    ''' Mirror of CommitTrans with Rollback; when no transaction is pending, it does nothing.
    ''' </summary>
    Public Sub Rollback()
        If mOleDbTransaction IsNot Nothing Then
            mOleDbTransaction.Rollback()
            mOleDbTransaction.Dispose()
            mOleDbTransaction = Nothing
            If mbTransactionOpenCon = True Then con.Close()
            mbTransactionOpenCon = False
        End If
    End Sub

    ''' <summary>
    ''' Runs a non-query statement. Unlike most helpers it lets exceptions reach the caller, and the
    ''' Finally still closes a connection it opened itself.
    ''' </summary>
    Public Sub Execute(ByVal sQuery As String)
        Dim lbOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            ConnectionOpenProc()
            lbOpenCon = True
        End If
        Try
            Using lComm As New System.Data.OleDb.OleDbCommand(sQuery, con)
                lComm.UpdatedRowSource = System.Data.UpdateRowSource.OutputParameters
                If mOleDbTransaction IsNot Nothing Then
                    lComm.Transaction = mOleDbTransaction
                End If
                lComm.ExecuteNonQuery()
            End Using
        Finally
            If lbOpenCon = True Then con.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns an adapter whose SelectCommand uses the shared connection and the current
    ''' transaction, and hands that connection back through newCon. The connection is opened if
    ''' closed and is not closed here, so the caller decides when it closes.
    ''' </summary>
    Public Function DataAdapter(ByVal sQuery As String, ByRef newCon As System.Data.OleDb.OleDbConnection) As System.Data.OleDb.OleDbDataAdapter

        Dim dr As New System.Data.OleDb.OleDbDataAdapter()
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
        End If

        Dim lcomm1 As New System.Data.OleDb.OleDbCommand()

            lcomm1.Connection = con
            lcomm1.CommandText = sQuery
            If mOleDbTransaction IsNot Nothing Then
                lcomm1.Transaction = mOleDbTransaction
            End If

            dr.SelectCommand = lcomm1

        newCon = con

        Return dr
    End Function

    ''' <summary>
    ''' Fills a new DataTable with the query result. An empty connection string returns Nothing, and
    ''' repeated failures still return a table rather than throwing.
    ''' </summary>
    Public Function DataTable(ByVal sQuery As String) As System.Data.DataTable
        ' 2019.10.01
        ' 認証を行っても、「レコードは削除されている為、操作を実行できません。 」
        ' が、発生する場合がある為、その場合は再度実行する

        Dim retDt As New System.Data.DataTable
        Dim lbOpenCon As Boolean
        retDt.Locale = CultureInfo.InvariantCulture

        If con.ConnectionString.Length = 0 Then
            DataTable = Nothing
            Exit Function
        End If

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lbOpenCon = True
        End If

        ' 一番最初の起動時にセキュリティーパスの変更中にもかかわらず
        ' 認証を行おうとするため、エラーとなる場合があるため
        Dim i As Integer = 10
        While i > 0
            Using lComm As New System.Data.OleDb.OleDbCommand()
                Using lAdp As New System.Data.OleDb.OleDbDataAdapter()
                    Try

                        lComm.Connection = con
                        lComm.CommandText = sQuery
                        lComm.CommandType = CommandType.Text
                        ' Two-second command timeout keeps each attempt short, so ten failing
                        ' attempts take roughly twenty seconds plus reconnect time.
                        lComm.CommandTimeout = 2
                        If mOleDbTransaction IsNot Nothing Then lComm.Transaction = mOleDbTransaction
                        lAdp.SelectCommand = lComm
                        ' Rows from an earlier failed attempt are cleared before each Fill.
                        retDt.Clear()
                        lAdp.Fill(retDt)
                        i = -1
                    Catch ex As System.Exception
                        ' A deleted-record error is retried like any other.
                        i -= 1
                        ' Reconnects between attempts only when this method opened the connection;
                        ' a connection opened by a caller or a transaction is retried as it is.
                        If lbOpenCon = True Then
                            con.Close()
                            Call ConnectionOpenProc()
                        End If
                    End Try
                End Using
            End Using
        End While
        If lbOpenCon = True Then con.Close()
        Dim lREc As Integer
        lREc = retDt.Rows.Count
        Return retDt

    End Function
    ''' <summary>
    ''' Fills a DataSet through the shared connection; any error is swallowed, so a failed query
    ''' returns an empty or partly filled DataSet.
    ''' </summary>
    Public Function DataSet(ByVal sQuery As String) As System.Data.DataSet
        On Error Resume Next
        Dim retDs As New System.Data.DataSet, lbOpenCon As Boolean
        retDs.Locale = CultureInfo.InvariantCulture
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lbOpenCon = True
        End If
        Using lComm As New System.Data.OleDb.OleDbCommand()
            Using lAdp As New System.Data.OleDb.OleDbDataAdapter()
                lComm.Connection = con
                lComm.CommandText = sQuery
                If mOleDbTransaction IsNot Nothing Then lComm.Transaction = mOleDbTransaction
                lAdp.SelectCommand = lComm
                lAdp.Fill(retDs)
            End Using
        End Using
        If lbOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return retDs
    End Function

    ''' <summary>
    ''' Returns an open reader, or Nothing on error. The connection is left open for the reader.
    ''' </summary>
    Public Function ExecuteReader(ByVal sQuery As String) As System.Data.OleDb.OleDbDataReader
        On Error Resume Next
        Dim retDr As System.Data.OleDb.OleDbDataReader = Nothing
        Dim lbOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lbOpenCon = True
        End If
        Using lComm As New System.Data.OleDb.OleDbCommand()
            lComm.Connection = con
            lComm.CommandText = sQuery
            lComm.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then lComm.Transaction = mOleDbTransaction
            ' CloseConnection means closing the reader also closes the shared connection, even
            ' when another caller opened it with a key.
            retDr = lComm.ExecuteReader(CommandBehavior.CloseConnection)
        End Using
        If retDr Is Nothing AndAlso lbOpenCon = True Then con.Close()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return retDr
    End Function

    ''' <summary>
    ''' Converts the first column of the first row to Boolean. A missing value or DBNull gives
    ''' False. A string is True unless ThatsNull turns it into exactly "0" or "False". Any other
    ''' type goes through CType, so for example 0 gives False and -1 gives True. Any exception from
    ''' the query or the conversion also gives False.
    ''' </summary>
    Public Function ExecuteScalarBoolean(ByVal sQuery As String) As Boolean
        Dim lbOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lbOpenCon = True
        End If
        Using lComm As New System.Data.OleDb.OleDbCommand()
            lComm.Connection = con
            lComm.CommandText = sQuery
            lComm.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then lComm.Transaction = mOleDbTransaction
            Try
                Dim obj As Object = lComm.ExecuteScalar
                Select Case VarType(obj)

                    Case VariantType.Empty, VariantType.Null
                        ExecuteScalarBoolean = False
                    Case VariantType.String
                        ' ０、１，ＴＲＵＥ、ＦＡＬＳＥ
                        Dim wkStr As String = ThatsNull(obj)
                        ExecuteScalarBoolean = (wkStr <> "0" And wkStr <> "False")
                    Case Else
                        ' それ以外
                        ' ２０１７．０３．２９
                        ExecuteScalarBoolean = CType(obj, Boolean)
                End Select
            Catch ex As System.Exception
                ExecuteScalarBoolean = False
            End Try
        End Using
        If lbOpenCon = True Then con.Close()
    End Function
    ''' <summary>
    ''' Returns the scalar through ThatsNullNum with 0 as fallback. If ExecuteScalar throws, Resume
    ''' Next skips the assignment, so the 0 set at the start is what is returned.
    ''' </summary>
    Public Function ExecuteScalarDecimal(ByVal sQuery As String) As Decimal
        On Error Resume Next
        ExecuteScalarDecimal = 0
        Dim lbOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lbOpenCon = True
        End If
        Using lComm As New System.Data.OleDb.OleDbCommand()
            lComm.Connection = con
            lComm.CommandText = sQuery
            lComm.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then lComm.Transaction = mOleDbTransaction
            ExecuteScalarDecimal = ThatsNullNum(lComm.ExecuteScalar, 0)

        End Using
        If lbOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function
    ''' <summary>
    ''' Runs the query through ExecuteScalarDecimal and converts that result with ThatsNullInt, so
    ''' errors come back from the decimal path as 0 before conversion.
    ''' </summary>
    Public Function ExecuteScalarInteger(ByVal sQuery As String) As Integer
        ExecuteScalarInteger = 0
        ExecuteScalarInteger = ThatsNullInt(ExecuteScalarDecimal(sQuery), 0)
    End Function
    ''' <summary>
    ''' Returns ThatsNull of the scalar; when the query throws, the assignment is skipped and "" is
    ''' returned.
    ''' </summary>
    Public Function ExecuteScalarString(ByVal sQuery As String) As String
        On Error Resume Next
        Dim retStr As String = ""
        Dim lbOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lbOpenCon = True
        End If
        Using lComm As New System.Data.OleDb.OleDbCommand()
            lComm.Connection = con
            lComm.CommandText = sQuery
            lComm.CommandType = CommandType.Text
            If mOleDbTransaction IsNot Nothing Then lComm.Transaction = mOleDbTransaction
            retStr = ThatsNull(lComm.ExecuteScalar)
        End Using
        If lbOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return retStr
    End Function

    ''' <summary>
    ''' An empty name returns False without touching the connection. The schema restriction array is
    ''' catalog, schema, table name and table type, so only rows for sTableName are asked for, and
    ''' they are then compared again in upper case under the current culture.
    ''' </summary>
    Public Function IsExistTable(ByVal sTableName As String) As Boolean
        On Error Resume Next
        Dim lbRet As Boolean, lbOpenCon As Boolean
        If Len(sTableName) > 0 Then
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                lbOpenCon = True
            End If
            Using lsc As Data.DataTable = con.GetSchema("Tables", New String() {Nothing, Nothing, sTableName, Nothing})
                For Each ltb As Data.DataRow In lsc.Rows
                    If ThatsNull(ltb.Item("TABLE_NAME")).ToUpper(CultureInfo.CurrentCulture) = sTableName.ToUpper(CultureInfo.CurrentCulture) Then
                        lbRet = True
                        Exit For
                    End If
                Next
                lsc.Dispose()
            End Using
            If lbOpenCon = True Then con.Close()
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return lbRet
    End Function

    ''' <summary>
    ''' Checks the table first through IsExistTable, which opens and closes the connection on its
    ''' own, then reads the Columns schema for that table and matches table and column names without
    ''' regard to case.
    ''' </summary>
    Public Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
        On Error Resume Next
        Dim lbRet As Boolean, lbOpenCon As Boolean
        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                lbOpenCon = True
            End If
            Using lsc As Data.DataTable = con.GetSchema("Columns", New String() {Nothing, Nothing, sTableName, Nothing})
                For Each ltb As Data.DataRow In lsc.Rows
                    If ThatsNull(ltb.Item("TABLE_NAME")).ToUpper(CultureInfo.CurrentCulture) = sTableName.ToUpper(CultureInfo.CurrentCulture) Then
                        If ThatsNull(ltb.Item("COLUMN_NAME")).ToUpper(CultureInfo.CurrentCulture) = sFieldName.ToUpper(CultureInfo.CurrentCulture) Then
                            lbRet = True
                            Exit For
                        End If
                    End If
                Next
                lsc.Dispose()
            End Using
            If lbOpenCon = True Then con.Close()
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return lbRet
    End Function

    ''' <summary>
    ''' Lists every row of the unrestricted Tables schema, so the names include whatever table types
    ''' the provider reports. An empty schema gives a one-element array holding "".
    ''' </summary>
    Public Function GetDbTableNames() As String()
        On Error Resume Next
        Dim lBlnOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lBlnOpenCon = True
        End If
        Using lDt As Data.DataTable = con.GetSchema("Tables")
            If lDt.Rows.Count > 0 Then
                Dim lStrArr(0 To lDt.Rows.Count - 1) As String, i As Integer = 0
                For Each lDr As DataRow In lDt.Rows
                    lStrArr(i) = ThatsNull(lDr.Item("TABLE_NAME"))
                    i += 1
                Next
                GetDbTableNames = lStrArr
            Else
                Dim lStrArr(0) As String
                lStrArr(0) = ""
                GetDbTableNames = lStrArr
            End If
        End Using
        If lBlnOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Counts the rows of the same unrestricted Tables schema that GetDbTableNames lists.
    ''' </summary>
    Public Function GetDbTableCount() As Integer
        On Error Resume Next
        Dim lBlnOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lBlnOpenCon = True
        End If
        Using lDt As Data.DataTable = con.GetSchema("Tables")
            GetDbTableCount = lDt.Rows.Count
        End Using
        If lBlnOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Opening the connection here makes DataTable find it open and leave it open, so the one close
    ''' at the end covers both steps.
    ''' </summary>
    Public Function GetDbFieldNames(ByVal sTableName As String) As String()
        On Error Resume Next
        Dim lBlnOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lBlnOpenCon = True
        End If
        ' sTableName is inserted into the SQL as it is, so a name with spaces or reserved words
        ' must arrive already bracketed.
        Using lDt As Data.DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)
            ' A table with no columns gives a one-element array holding "".
            If lDt.Columns.Count > 0 Then
                Dim lStrArr(0 To lDt.Columns.Count - 1) As String, i As Integer = 0
                For Each lDc As DataColumn In lDt.Columns
                    lStrArr(i) = ThatsNull(lDc.Caption)
                    i += 1
                Next
                GetDbFieldNames = lStrArr
            Else
                Dim lStrArr(0) As String
                lStrArr(0) = ""
                GetDbFieldNames = lStrArr
            End If
        End Using
        If lBlnOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns "" when the table is missing or nIndex is outside 0 to column count - 1. For
    ''' example, with three columns, nIndex 3 gives "".
    ''' </summary>
    Public Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String
        On Error Resume Next
        GetDbFieldName = ""
        Dim lBlnOpenCon As Boolean
        If IsExistTable(sTableName) Then
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                lBlnOpenCon = True
            End If
            ' WHERE FALSE returns no rows, so only the column schema is loaded.
            Using lDt As Data.DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                If nIndex >= 0 And nIndex <= lDt.Columns.Count - 1 Then
                    GetDbFieldName = ThatsNull(lDt.Columns(nIndex).Caption)
                End If
            End Using
        End If
        If lBlnOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Counts columns from a TOP 1 query; errors leave the 0 set at the start.
    ''' </summary>
    Public Function GetDbFieldCount(ByVal sTableName As String) As Integer
        On Error Resume Next
        GetDbFieldCount = 0
        Dim lBlnOpenCon As Boolean
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            lBlnOpenCon = True
        End If
        Using lDt As Data.DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)
            GetDbFieldCount = lDt.Columns.Count
        End Using
        If lBlnOpenCon = True Then con.Close()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Looks up one column in the Columns schema and writes its OLE DB type code, whether it is NOT
    ''' NULL, and its maximum character length to the ByRef arguments. It returns True only when the
    ''' column is found; otherwise the arguments are left as they were.
    ''' </summary>
    Public Function GetDbFieldInfo(ByVal sTableName As String, ByVal sFieldName As String, _
        ByRef FieldType As Integer, ByRef FieldNotNull As Boolean, ByRef FieldMaxSize As Integer) As Boolean
        On Error Resume Next
        Dim lbRet As Boolean, lbOpenCon As Boolean
        If IsExistTable(sTableName) Then

            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                lbOpenCon = True
            End If

            Using lsc As Data.DataTable = con.GetSchema("Columns", New String() {Nothing, Nothing, sTableName, Nothing})
                For Each ltb As Data.DataRow In lsc.Rows

                    If ThatsNull(ltb.Item("TABLE_NAME")).ToUpper(CultureInfo.CurrentCulture) = sTableName.ToUpper(CultureInfo.CurrentCulture) Then

                        If ThatsNull(ltb.Item("COLUMN_NAME")).ToUpper(CultureInfo.CurrentCulture) = sFieldName.ToUpper(CultureInfo.CurrentCulture) Then

                            FieldType = ThatsNullInt(ltb.Item("data_type").ToString, 0)
                            ' IS_NULLABLE is inverted, so a nullable column gives FieldNotNull
                            ' False.
                            FieldNotNull = Not (ThatsNullBln(ltb.Item("IS_NULLABLE"), False))
                            ' Non-character columns have no maximum length in the schema, which
                            ' ThatsNullInt is given 0 for as the fallback.
                            FieldMaxSize = ThatsNullInt((ltb.Item("CHARACTER_MAXIMUM_LENGTH")), 0)

                            ' Dumps every schema column of the matching row to the debug output;
                            ' Debug.Print only runs in debug builds.
                            For li As Integer = 0 To ltb.Table.Columns.Count - 1
                                Debug.Print((ltb.Table.Columns.Item(li).ColumnName) & "=" & ThatsNull(ltb.Item(li)))
                            Next
                            lbRet = True
                            Exit For
                        End If
                    End If
                Next
            End Using

            If lbOpenCon = True Then con.Close()

        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return lbRet
    End Function

    ''' <summary>
    ''' Starts a new row for a single insert or for a batch. When a different table than the pending
    ''' one is named, the pending add objects are disposed and loop mode is switched off, so any
    ''' unsaved row is lost.
    ''' </summary>
    Public Sub AddNew(ByVal sTableName As String)
        On Error Resume Next
        If sTableName <> "" AndAlso msAddTableName <> "" Then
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

        ' The first call for a table loads only the schema (WHERE FALSE) into mAddTable. Later
        ' calls for the same table reuse it, including the table loaded by AddLoopBegin. Each call
        ' replaces mAddRow, so a row not yet passed to AddUpdate is discarded.
        If mAddAdapter Is Nothing Then
            mAddCommand = New System.Data.OleDb.OleDbCommand()
            mAddAdapter = New System.Data.OleDb.OleDbDataAdapter
            mAddTable = New System.Data.DataTable
            mAddTable.Locale = CultureInfo.InvariantCulture
            msAddTableName = sTableName
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                mbAddOpenCon = True
            End If
            mAddCommand.Connection = con
            mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"

            If mOleDbTransaction IsNot Nothing Then mAddCommand.Transaction = mOleDbTransaction
            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            mAddRow = mAddTable.NewRow()
        Else
            mAddRow = mAddTable.NewRow()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Sets a column of the pending row by name; an unknown column or a value of the wrong type is
    ''' ignored without notice.
    ''' </summary>
    Public Sub AddData(ByVal sFields As String, ByVal vData As Object)
        On Error Resume Next
        mAddRow(sFields) = vData
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Same as the name overload, but by zero-based column index.
    ''' </summary>
    Public Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)
        On Error Resume Next
        mAddRow(lIndex) = vData
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Returns the pending row's value, or Nothing when the column is unknown or no row is pending,
    ''' because Resume Next skips the failing Return.
    ''' </summary>
    Public Function GetAddData(ByVal sFields As String) As Object
        On Error Resume Next
        Return mAddRow(sFields)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Adds the pending row to mAddTable. Outside loop mode it writes the row at once and tears
    ''' down the add objects; in loop mode it only queues the row for AddLoopEnd.
    ''' </summary>
    Public Sub AddUpdate()
        Dim lCommB As System.Data.OleDb.OleDbCommandBuilder = Nothing
        Try

            mAddTable.Rows.Add(mAddRow)  ' Updataに先駆けてテーブルに行要素を追加する
            If mbAddLoopBegin = False Then
                ' The builder must exist before Update so the adapter gets an INSERT command. The
                ' [ ] quoting lets column names with spaces or reserved words through. An Update
                ' error is recorded as the last error, and the row is lost.
                lCommB = New System.Data.OleDb.OleDbCommandBuilder(mAddAdapter)
                lCommB.QuotePrefix = "["
                lCommB.QuoteSuffix = "]"
                mAddAdapter.Update(mAddTable)
                lCommB.Dispose()
            End If
        Catch ex As System.Exception
            mlLastErrNumber = Err.Number
            msLastErrDescription = ex.Message
        Finally
            ' Teardown happens only outside loop mode, where it also closes a connection that
            ' AddNew opened; in loop mode the adapter and table are kept for further rows.
            If mbAddLoopBegin = False Then
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
                If mbAddOpenCon = True Then con.Close()
                mbAddOpenCon = False
                msAddTableName = ""
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Discards the pending row and add objects and closes a connection the add path opened.
    ''' mbAddLoopBegin is left as it is; it is reset only by AddLoopEnd, AddLoopEndQuery and a table
    ''' switch in AddNew.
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
        If mbAddOpenCon = True Then con.Close()
        mbAddOpenCon = False
        msAddTableName = ""
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Starts batched inserts: call AddNew(sTableName), AddData and AddUpdate for each row, then
    ''' AddLoopEnd. The whole table is loaded so that the adapter has a full schema for the command
    ''' builder.
    ''' </summary>
    Public Sub AddLoopBegin(ByVal sTableName As String)
        On Error Resume Next
        mbAddLoopBegin = True
        mAddCommand = New System.Data.OleDb.OleDbCommand()
        mAddAdapter = New System.Data.OleDb.OleDbDataAdapter
        mAddTable = New System.Data.DataTable
        mAddTable.Locale = CultureInfo.InvariantCulture
        msAddTableName = sTableName
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbAddOpenCon = True
        End If
        mAddCommand.Connection = con
        mAddCommand.CommandText = "SELECT * FROM " & sTableName
        If mOleDbTransaction IsNot Nothing Then mAddCommand.Transaction = mOleDbTransaction
        mAddAdapter.SelectCommand = mAddCommand
        mAddAdapter.Fill(mAddTable)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Writes only rows whose state is Added, so the existing rows loaded by AddLoopBegin, which
    ''' are Unchanged, are not sent again. Errors are swallowed and not recorded as the last error.
    ''' </summary>
    Public Sub AddLoopEnd()
        On Error Resume Next
        Dim lCommB As System.Data.OleDb.OleDbCommandBuilder = Nothing

        If mAddAdapter IsNot Nothing Then

            lCommB = New System.Data.OleDb.OleDbCommandBuilder(mAddAdapter)
            lCommB.QuotePrefix = "["
            lCommB.QuoteSuffix = "]"
            mAddAdapter.Update(mAddTable.Select(Nothing, Nothing, DataViewRowState.Added))
            lCommB.Dispose()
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
        If mbAddOpenCon = True Then con.Close()
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Public Sub AddLoopBeginQuery(ByVal sTableName As String)
        On Error Resume Next
        mbAddLoopBegin = True
        mAddCommand = New System.Data.OleDb.OleDbCommand()
        msAddTableName = sTableName

        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbAddOpenCon = True
        End If
        mAddCommand.Connection = con

        Dim lsVal1 As String = "INSERT INTO " & sTableName & "("
        Dim lsVal2 As String = ") VALUES ("
        ' The connection was opened just above, so DataTable leaves it open for the batch.
        Dim dt As System.Data.DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)
        For i As Integer = 0 To dt.Columns.Count - 1
            lsVal1 = lsVal1 & "[" & dt.Columns(i).Caption & "],"
            lsVal2 = lsVal2 & "@" & dt.Columns(i).Caption & ","
            ' A column named exactly "ID" gets an Integer parameter starting at 0, and every other
            ' column a Char parameter starting at "". Parameters are added in column order, so
            ' they line up with the placeholders, which OleDb binds by position.
            If dt.Columns(i).Caption = "ID" Then
                mAddCommand.Parameters.Add("@" & dt.Columns(i).Caption, OleDb.OleDbType.Integer)
                mAddCommand.Parameters("@" & dt.Columns(i).Caption).Value = 0
            Else
                mAddCommand.Parameters.Add("@" & dt.Columns(i).Caption, OleDb.OleDbType.Char)
                mAddCommand.Parameters("@" & dt.Columns(i).Caption).Value = ""
            End If
        Next

        ' 末尾の余計な「,」を取り除く
        lsVal1 = lsVal1.Substring(0, lsVal1.Length - 1)
        lsVal2 = lsVal2.Substring(0, lsVal2.Length - 1)
        mAddCommand.CommandText = lsVal1 & lsVal2 & ")"

        If mOleDbTransaction IsNot Nothing Then
            mAddCommand.Transaction = mOleDbTransaction
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Values stay on the parameters between rows, so a field not set for a row is inserted with
    ''' the previous row's value. An unknown field name is ignored without notice.
    ''' </summary>
    Public Sub AddLoopDataQuery(ByVal sFieldName As String, ByVal vData As Object)
        On Error Resume Next
        mAddCommand.Parameters("@" & sFieldName).Value = vData
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Inserts one row with the current parameter values; a failed insert is dropped without being
    ''' recorded.
    ''' </summary>
    Public Sub AddLoopUpdateQuery()
        On Error Resume Next
        mAddCommand.ExecuteNonQuery()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Detaches the transaction, disposes the command, closes a connection the batch opened and
    ''' leaves loop mode.
    ''' </summary>
    Public Sub AddLoopEndQuery()
        On Error Resume Next
        If mOleDbTransaction IsNot Nothing Then
            mAddCommand.Transaction = Nothing
        End If
        mAddCommand.Dispose()
        mAddCommand = Nothing
        If mbAddOpenCon = True Then con.Close()
        mbAddOpenCon = False
        msAddTableName = ""
        mbAddLoopBegin = False

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Loads an editable table. Edit it in place, then call EditTableUpdate. Calling this again
    ''' disposes the previous table, even if a caller still holds it.
    ''' </summary>
    Public Function EditTable(ByVal sSql As String) As System.Data.DataTable
        On Error Resume Next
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

        mEditCommand = New System.Data.OleDb.OleDbCommand()
        mEditAdapter = New System.Data.OleDb.OleDbDataAdapter
        mEditTable = New System.Data.DataTable
        mEditTable.Locale = CultureInfo.InvariantCulture
        If con.State <> ConnectionState.Open Then
            Call ConnectionOpenProc()
            mbEditOpenCon = True
        End If
        mEditCommand.Connection = con
        mEditCommand.CommandText = sSql
        If mOleDbTransaction IsNot Nothing Then
            mEditCommand.Transaction = mOleDbTransaction
        End If
        mEditAdapter.SelectCommand = mEditCommand
        ' AddWithKey loads primary key information, which the command builder in EditTableUpdate
        ' needs to generate UPDATE and DELETE statements.
        mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
        mEditAdapter.Fill(mEditTable)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
        Return mEditTable
    End Function

    Public Sub EditTableUpdate()

        Dim lcb As System.Data.OleDb.OleDbCommandBuilder = Nothing

        Try
            ' The builder derives INSERT, UPDATE and DELETE commands from the edit adapter's
            ' SELECT, with bracket quoting for column names.
            lcb = New System.Data.OleDb.OleDbCommandBuilder(mEditAdapter)
            lcb.QuotePrefix = "["
            lcb.QuoteSuffix = "]"
            ' Update errors are recorded as the last error. The table is then cleared and disposed
            ' either way, so the reference EditTable returned cannot be used again.
            mEditAdapter.Update(mEditTable)
        Catch ex As System.Exception
            mlLastErrNumber = Err.Number
            msLastErrDescription = ex.Message
        Finally
            lcb.Dispose()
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
            If mbEditOpenCon = True Then con.Close()
            mbEditOpenCon = False
        End Try
    End Sub

    ''' <summary>
    ''' Holds the last error recorded by SetConnectionPath, AddUpdate or EditTableUpdate; other
    ''' helpers never change it.
    ''' </summary>
    Public ReadOnly Property GetLastErrNumber() As Integer
        Get
            Return mlLastErrNumber
        End Get
    End Property

    Public ReadOnly Property GetLastErrDescription() As String
        Get
            Return msLastErrDescription
        End Get
    End Property

    Public Sub ClearErr()
        mlLastErrNumber = 0
        msLastErrDescription = ""
    End Sub
    ''' <summary>
    ''' Returns the shared connection itself, so anything the caller does to it affects every
    ''' helper.
    ''' </summary>
    Public Function GetCon() As System.Data.OleDb.OleDbConnection
        Return con
    End Function
    ''' <summary>
    ''' Adopts a connection from outside and takes msPath from its DataSource. The connection string
    ''' is not rebuilt. mbNotCloseConnection is checked only by Dispose, which then leaves this
    ''' connection open.
    ''' </summary>
    Public Sub SetCon(ByRef value As System.Data.OleDb.OleDbConnection)
        con = value
        mbNotCloseConnection = True
        msPath = con.DataSource
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' dispose メソッドは Me.Dispose を実装するために Visual Basic によって追加されたコードです。
    ' このコードを変更する場合、Me.Dispose を呼び出す下に上記のコードを配置してください。
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Unless the connection came from SetCon, a force close rolls back any open transaction
        ' and disposes the add and edit objects before the connection itself is disposed. A second
        ' call does nothing.
        If Not Me.disposedValue Then
            On Error Resume Next
            If con IsNot Nothing AndAlso Not mbNotCloseConnection Then
                If con.State <> ConnectionState.Closed Then
                    ConnectionClose("", True)
                End If
                con.Dispose()
                con = Nothing
            End If
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
