' Wraps one OleDbConnection to a Jet database file and offers query, schema, transaction, insert
' and edit helpers on it. The connection string is rebuilt whenever the path or open mode changes;
' when the path fails IsValidFilePath2, a name returned by ClassHandleTempFile can become the data
' source instead. Each query method opens the connection if it is closed and closes it again only
' if it opened it, so a caller that holds it open through ConnectionOpen with a key keeps it open
' across calls. Any transaction begun with BeginTrans is attached to every command the class
' creates. Inserts run AddNew, AddData, AddUpdate, or a batch between AddLoopBegin and AddLoopEnd,
' or a parameterized batch between AddLoopBeginQuery and AddLoopEndQuery; edits run EditTable and
' then EditTableUpdate. Most methods suppress errors, and only SetConnectionPath, AddUpdate and
' EditTableUpdate record a last error.
Imports System.Data.OleDb
Imports System.IO

Public Class ClassHandleDatabase

        ''' <summary>
        ''' The single connection shared by every method here; SetCon can replace it with a
        ''' connection from outside, and ConnectionDispose sets it to Nothing.
        ''' </summary>
        Private WithEvents con As OleDbConnection
        ''' <summary>
        ''' Path given through ConnectionPath, or the connection's DataSource after SetCon.
        ''' </summary>
        Private msPath As String

        '追加、編集用オブジェクト
        Private mAddCommand As OleDbCommand
        ''' <summary>
        ''' Add objects are built by AddNew, AddLoopBegin or AddLoopBeginQuery and released by
        ''' AddUpdate, AddCancel, AddLoopEnd, AddLoopEndQuery or a forced ConnectionClose.
        ''' </summary>
        Private mAddAdapter As OleDbDataAdapter
        ''' <summary>
        ''' Holds the table schema, plus every existing row after AddLoopBegin, and the rows staged
        ''' by AddUpdate in loop mode.
        ''' </summary>
        Private mAddTable As DataTable
        ''' <summary>
        ''' Current row from AddNew; it is not part of mAddTable until AddUpdate adds it.
        ''' </summary>
        Private mAddRow As DataRow
        ''' <summary>
        ''' Table the add objects were built for; AddNew compares against it to decide whether they
        ''' can be reused.
        ''' </summary>
        Private msAddTableName As String
        ''' <summary>
        ''' True when an add path opened the connection itself, so that path closes it when
        ''' finished.
        ''' </summary>
        Private mbAddOpenCon As Boolean
        ''' <summary>
        ''' True between AddLoopBegin or AddLoopBeginQuery and the matching end call; while it is
        ''' set, AddUpdate only stages rows and keeps the add objects.
        ''' </summary>
        Private mbAddLoopBegin As Boolean

        '編集用オブジェクト
        Private mEditCommand As OleDbCommand
        ''' <summary>
        ''' Built by EditTable and kept until EditTableUpdate, so the command builder there can
        ''' derive statements from its select command.
        ''' </summary>
        Private mEditAdapter As OleDbDataAdapter
        Private mEditTable As DataTable
        ''' <summary>
        ''' True when EditTable opened the connection, so EditTableUpdate closes it.
        ''' </summary>
        Private mbEditOpenCon As Boolean

        'トランザクション用オブジェクト
        Private mOleDbTransaction As OleDbTransaction
        ''' <summary>
        ''' True when BeginTrans had to open the connection, so CommitTrans or Rollback close it
        ''' again.
        ''' </summary>
        Private mbTransactionOpenCon As Boolean

        'コネクションクロース用キー（コネクションのオープン・クローズを正確に行う）
        Private mvConnectionCloseKey As Object

        '前回のエラー情報
        Private mlLastErrNumber As Integer
        ''' <summary>
        ''' Last recorded error; nothing but ClearErr resets these, so a later successful call
        ''' leaves an older error in place.
        ''' </summary>
        Private msLastErrDescription As String = ""

        'Dbオープンモード
        Public Enum enumDbOpenMode
            ''' <summary>
            ''' The values equal the Jet OLE DB Mode numbers that SetConnectionPath appends;
            ''' eUnknown has no case there, so no extra Mode entry is added for it.
            ''' </summary>
            eUnknown = 0
            eReadOnly = 1
            eWriteOnly = 2
            eReadWrite = 3
            eShareDenyRead = 4
            eShareDenyWrite = 8
            ''' <summary>
            ''' 12 is eShareDenyRead (4) plus eShareDenyWrite (8).
            ''' </summary>
            eShareExclusive = 12
            eShareDenyNone = 16
        End Enum

        ''' <summary>
        ''' Default mode, which makes SetConnectionPath append ";Mode= 16".
        ''' </summary>
        Private meDbOpenMode As enumDbOpenMode = enumDbOpenMode.eShareDenyNone

        ''' <summary>
        ''' Set by SetCon and never reset; while true, ConnectionDispose neither closes nor disposes
        ''' the connection, though a forced ConnectionClose still closes it.
        ''' </summary>
        Private mbNotCloseConnection As Boolean

        ''' <summary>
        ''' Used by SetConnectionPath to obtain a substitute data source when the path is not
        ''' accepted as a file path.
        ''' </summary>
        Private mclsHandleTempFile As ClassHandleTempFile          'テンポラリーファイル用クラス

        'コンストラクタ
        Public Sub New(clsHandleTempFile As ClassHandleTempFile)
            ' Errors are suppressed, so construction always completes.
            On Error Resume Next

            ' The new connection has no connection string until ConnectionPath is set; DataTable
            ' returns Nothing until then, and the other query methods fail silently.
            con = New OleDbConnection
            mclsHandleTempFile = clsHandleTempFile

        End Sub

        '==============================================================================
        '   Connection関連
        '==============================================================================
        'Property    ConnectionPath
        Public Property ConnectionPath() As String
            Get
                ConnectionPath = msPath
            End Get
            Set(ByVal path As String)
                ' Storing the path rebuilds the connection string at once, which also closes an
                ' open connection.
                msPath = path
                SetConnectionPath()
            End Set
        End Property

        Public Property ConnectionMode() As enumDbOpenMode
            Get
                ConnectionMode = meDbOpenMode
            End Get
            Set(ByVal DbOpenMode As enumDbOpenMode)
                meDbOpenMode = DbOpenMode
                ' After ConnectionDispose the connection is Nothing, so the mode is only stored;
                ' it takes effect when ConnectionPath is set again, which creates a new
                ' connection.
                If Not con Is Nothing Then SetConnectionPath()
            End Set
        End Property

        '----------------------------------------------------------------------
        '   接続文字列を設定
        '----------------------------------------------------------------------
        Private Sub SetConnectionPath()
            ' Stays False unless MakeTempFile reports success, which selects the path itself as
            ' Data Source.
            Dim bTempFile As Boolean
            Try
                ' Recreates the connection when ConnectionDispose set it to Nothing, so setting
                ' ConnectionPath makes the object usable again.
                If con Is Nothing Then
                    con = New OleDbConnection
                End If
                ' An OleDbConnection does not accept a new ConnectionString while open, so it is
                ' closed first.
                If con.State = ConnectionState.Open Then con.Close()
                Dim sTempFile As String = ""
                ' MakeTempFile receives the path and returns a file name through sTempFile; its
                ' Boolean result decides which of the two names becomes the Data Source. Without a
                ' ClassHandleTempFile the path is used as given.
                If IsValidFilePath2(msPath, vbNullString) = False Then
                    If mclsHandleTempFile IsNot Nothing Then
                        bTempFile = mclsHandleTempFile.MakeTempFile(msPath, sTempFile)
                    End If
                End If
                Dim sConnectionSet As String
                If bTempFile = False Then
                    ' The data source is wrapped in single quotes inside the connection string.
                    sConnectionSet = "Provider=Microsoft.Jet.OLEDB.4.0" & ";Data Source='" & msPath & "'"
                Else
                    sConnectionSet = "Provider=Microsoft.Jet.OLEDB.4.0" & ";Data Source='" & sTempFile & "'"
                End If
                ' A second Mode entry from the Select below follows this one for every mode except
                ' eUnknown.
                sConnectionSet &= ";Mode=Share Deny None"
                sConnectionSet &= ";Persist Security Info=False"
                sConnectionSet &= ";Jet OLEDB:Engine Type=5"
                sConnectionSet &= ";Jet OLEDB:Database Password=" & GetShortP()
                ' Example: eReadWrite appends ";Mode= 3" and eShareExclusive appends ";Mode= 12".
                Select Case meDbOpenMode
                    Case enumDbOpenMode.eReadOnly
                        sConnectionSet &= ";Mode=1"
                    Case enumDbOpenMode.eWriteOnly
                        sConnectionSet &= ";Mode=2"
                    Case enumDbOpenMode.eReadWrite
                        sConnectionSet &= ";Mode= 3"
                    Case enumDbOpenMode.eShareDenyRead
                        sConnectionSet &= ";Mode= 4"
                    Case enumDbOpenMode.eShareDenyWrite
                        sConnectionSet &= ";Mode= 8"
                    Case enumDbOpenMode.eShareExclusive
                        sConnectionSet &= ";Mode= 12"
                    Case enumDbOpenMode.eShareDenyNone
                        sConnectionSet &= ";Mode= 16"
                End Select
                con.ConnectionString = sConnectionSet
            Catch
                ' On failure the error is recorded and the connection closed; the previous
                ' connection string stays in place because the assignment is never reached.
                mlLastErrNumber = Err.Number
                msLastErrDescription = Err.Description
                Err.Clear()
                con.Close()
            Finally
                ' Clears the Err state so callers never see it.
                If Err.Number Then Err.Clear()
            End Try


        End Sub

        '----------------------------------------------------------------------
        '   コネクションのオープン
        '----------------------------------------------------------------------

        Public Sub ConnectionOpen(ByVal vKey As Object)
            ' Non-forced open: the first key to open the connection becomes its owner.
            On Error Resume Next
            ConnectionOpen(vKey, False)
            If Err.Number Then Err.Clear()
        End Sub

        Public Sub ConnectionOpen(ByVal vKey As Object, ByVal bForce As Boolean)
            On Error Resume Next

            ' Non-forced: the connection is opened and the key recorded only when it is closed and
            ' no key is held. Example: ConnectionOpen("A") then ConnectionOpen("B") leaves "A" as
            ' owner, so ConnectionClose("B") does nothing. While a key is recorded, a non-forced
            ' call never opens, even if the connection is closed.
            If bForce = False Then
                If con.State <> ConnectionState.Open Then
                    If mvConnectionCloseKey Is Nothing Then
                        Call ConnectionOpenProc()
                        mvConnectionCloseKey = vKey
                    End If
                End If
            Else
                ' Forced: opens if needed and takes ownership whatever key was held before.
                If con.State <> ConnectionState.Open Then
                    Call ConnectionOpenProc()
                End If
                mvConnectionCloseKey = vKey
            End If
            If Err.Number Then Err.Clear()
        End Sub

        '----------------------------------------------------------------------
        '   コネクションのオープン処理（ひとつのアプリケーションで複数のアプリケーションがコネクションを試みる場合開くまで待機する）
        '----------------------------------------------------------------------
        Private Sub ConnectionOpenProc()
            ' The first Open failure is suppressed; up to five more attempts follow, each between
            ' two 100 ms sleeps, so about one second of waiting at most. Callers learn of failure
            ' only through con.State, and the query methods carry on with their errors suppressed.
            On Error Resume Next
            con.Open()

            '複数のコネクションがあった時に処理する
            If con.State <> ConnectionState.Open Then
                Dim i As Integer = 0                '待機カウンタ
                While i < 5
                    Threading.Thread.Sleep(100)
                    ' Lets the message loop run while waiting, so the user interface stays
                    ' responsive and its event handlers can run during the wait.
                    Application.DoEvents()
                    con.Open()
                    Threading.Thread.Sleep(100)
                    If con.State = ConnectionState.Open Then Exit While
                    i += 1
                End While
            End If
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        '   コネクションのクロース
        '----------------------------------------------------------------------
        Public Sub ConnectionClose(ByVal vKey As Object)
            On Error Resume Next

            ' Non-forced close: only the owning key closes the connection.
            ConnectionClose(vKey, False)
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        '   コネクションのクロース
        '----------------------------------------------------------------------
        Public Sub ConnectionClose(ByVal vKey As Object, ByVal bForce As Boolean)
            On Error Resume Next

            ' Keys are compared with Equals, so two equal strings match even as distinct objects.
            ' A call with any other key, or with no key recorded, leaves the connection as it is.
            If bForce = False Then
                If con.State <> ConnectionState.Closed Then
                    If Not (mvConnectionCloseKey Is Nothing) Then
                        If mvConnectionCloseKey.Equals(vKey) Then
                            con.Close()
                            mvConnectionCloseKey = Nothing
                        End If
                    End If
                End If
            Else
                ' Forced: any open transaction is rolled back, pending add and edit objects are
                ' discarded with their unsaved rows, the connection is closed and ownership
                ' cleared, whichever key was passed.
                If Not (mOleDbTransaction Is Nothing) Then
                    mOleDbTransaction.Rollback()
                    mOleDbTransaction.Dispose()
                    mOleDbTransaction = Nothing
                    mbTransactionOpenCon = False
                End If
                If Not (mAddTable Is Nothing) Then
                    mAddTable.Dispose()
                    mAddTable = Nothing
                End If
                If Not (mAddAdapter Is Nothing) Then
                    mAddAdapter.Dispose()
                    mAddAdapter = Nothing
                End If
                If Not (mAddCommand Is Nothing) Then
                    mAddCommand.Dispose()
                    mAddCommand = Nothing
                End If
                If Not (mEditAdapter Is Nothing) Then
                    mEditAdapter.Dispose()
                    mEditAdapter = Nothing
                End If
                If Not (mEditCommand Is Nothing) Then
                    mEditCommand.Dispose()
                    mEditCommand = Nothing
                End If
                If Not (mEditTable Is Nothing) Then
                    mEditTable.Clear()
                    mEditTable.Dispose()
                    mEditTable = Nothing
                End If
                If Not (con Is Nothing) Then
                    If con.State <> ConnectionState.Closed Then con.Close()
                End If
                mvConnectionCloseKey = Nothing
            End If
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        '   コネクションの破棄
        '----------------------------------------------------------------------
        Public Sub ConnectionDispose()
            ' The connection is closed and disposed only when it was created here; one adopted
            ' through SetCon is only released.
            On Error Resume Next

            If Not (con Is Nothing) Then
                ' The key is irrelevant because the close is forced.
                If con.State <> ConnectionState.Closed AndAlso Not mbNotCloseConnection Then ConnectionClose("", True)
                If Not mbNotCloseConnection Then con.Dispose()
                ' From here on every method fails until ConnectionPath is set again, which creates
                ' a fresh connection.
                con = Nothing
            End If

            mclsHandleTempFile = Nothing
            If Err.Number Then Err.Clear()

        End Sub

        '==============================================================================
        '   トランザクション関連
        '==============================================================================
        'Method    BeginTrans
        Public Sub BeginTrans()
            On Error Resume Next

            ' Transactions do not nest: a transaction still open is rolled back, and its work
            ' lost, before the new one starts.
            If Not (mOleDbTransaction Is Nothing) Then
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                mbTransactionOpenCon = False
            End If
            ' When the connection has to be opened here, the flag lets CommitTrans or Rollback
            ' close it again; a connection opened by ConnectionOpen is left open by them.
            If con.State <> ConnectionState.Open Then
                ConnectionOpenProc()
                mbTransactionOpenCon = True
            End If
            ' Once a local transaction is pending, ADO.NET requires each command on the connection
            ' to carry it, which is why every command built in this class picks up
            ' mOleDbTransaction.
            mOleDbTransaction = con.BeginTransaction()
            If Err.Number Then Err.Clear()
        End Sub

        '----------------------------------------------------------------------
        'Method    CommitTrans
        Public Sub CommitTrans()
            On Error Resume Next
            If Not (mOleDbTransaction Is Nothing) Then
                mOleDbTransaction.Commit()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                ' Closes only a connection that BeginTrans opened.
                If mbTransactionOpenCon = True Then
                    con.Close()
                End If
                mbTransactionOpenCon = False
            End If
            If Err.Number Then Err.Clear()
        End Sub

        '----------------------------------------------------------------------
        'Method    Rollback
        Public Sub Rollback()
            On Error Resume Next
            ' Does nothing when no transaction is open, so calling it after CommitTrans is
            ' harmless.
            If Not (mOleDbTransaction Is Nothing) Then
                mOleDbTransaction.Rollback()
                mOleDbTransaction.Dispose()
                mOleDbTransaction = Nothing
                If mbTransactionOpenCon = True Then
                    con.Close()
                End If
                mbTransactionOpenCon = False
            End If
            If Err.Number Then Err.Clear()
        End Sub

        '==============================================================================
        '   クエリー関連
        '==============================================================================
        'クエリー実行関連
        '   1　データを参照してもらう
        '   2　SQL文を実行してもらう
        '   3　条件をコントロールする

        'Method    Execute
        Public Sub Execute(ByVal sQuery As String)
            ' Runs a statement that returns no rows; the affected row count is dropped and errors
            ' are suppressed, so a failed statement cannot be detected here.
            On Error Resume Next
            Dim bCloseCon As Boolean

            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            ' The Using block still disposes the command when execution fails, because Resume Next
            ' continues to End Using.
            Using Cmd As OleDbCommand = New OleDbCommand(sQuery, con)
                Cmd.UpdatedRowSource = UpdateRowSource.OutputParameters
                If Not (mOleDbTransaction Is Nothing) Then
                    Cmd.Transaction = mOleDbTransaction
                End If
                Cmd.ExecuteNonQuery()
            End Using

            ' Closes only when this call opened the connection, so a connection held by a key or a
            ' transaction stays open.
            If bCloseCon = True Then
                con.Close()
            End If
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    DataAdapter
        Public Function DataAdapter(ByVal sQuery As String, ByRef newCon As OleDbConnection) As OleDbDataAdapter
            ' Builds an adapter whose select command uses the shared connection and any open
            ' transaction. The connection is opened if needed but never closed here; it is handed
            ' back through newCon so the caller can close it once the adapter is used.
            On Error Resume Next

            DataAdapter = New OleDbDataAdapter
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
            End If

            Dim Cmd As OleDbCommand = New OleDbCommand()
            Cmd.Connection = con
            Cmd.CommandText = sQuery
            If Not (mOleDbTransaction Is Nothing) Then
                Cmd.Transaction = mOleDbTransaction
            End If
            DataAdapter.SelectCommand = Cmd

            '引数にコネクションをセット
            newCon = con

            If Err.Number Then Err.Clear()
        End Function

        '----------------------------------------------------------------------
        'Function  DataTable
        '   データテーブルで返す
        Public Function DataTable(ByVal sQuery As String) As DataTable
            ' The invariant locale keeps string comparison and expression parsing on the table
            ' independent of the machine's culture.
            Dim dt As New DataTable
            dt.Locale = System.Globalization.CultureInfo.InvariantCulture
            Dim bCloseCon As Boolean

            ' Callers must be ready for Nothing when no connection string has been set.
            If con.ConnectionString.Length = 0 Then Return Nothing

            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Dim ErrCount As Integer
            ErrCount = 10
            ' Up to 10 attempts. Each failure closes and reopens the connection before retrying, if
            ' this call opened it. After 10 failures the table is returned as filled so far. Unlike
            ' the other query methods, errors from opening or from the connection string check are
            ' not suppressed here.
            While ErrCount > 0
                Using Cmd As OleDbCommand = New OleDbCommand()
                    Using DataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
                        Try
                            Cmd.Connection = con
                            Cmd.CommandText = sQuery
                            Cmd.CommandType = CommandType.Text
                            ' Each attempt gets a 2-second command timeout.
                            Cmd.CommandTimeout = 2
                            If Not (mOleDbTransaction Is Nothing) Then
                                Cmd.Transaction = mOleDbTransaction
                            End If
                            DataAdapter.SelectCommand = Cmd
                            ' Clearing before each Fill keeps a retry after a partial fill from
                            ' appending duplicate rows.
                            dt.Clear()
                            DataAdapter.Fill(dt)
                            ' Ends the loop on success. Example: three failures take ErrCount 10,
                            ' 9, 8, 7, then a success sets -1.
                            ErrCount = -1
                        Catch ex As Exception
                            ' A deleted-record error is retried like any other.
                            ErrCount = ErrCount - 1
                            If bCloseCon = True Then
                                con.Close()
                                Call ConnectionOpenProc()
                            End If
                        End Try
                    End Using
                End Using
            End While

            ' Closes only when this call opened the connection.
            If bCloseCon = True Then
                con.Close()
            End If
            Return dt

        End Function

        '----------------------------------------------------------------------
        'Method    DataSet
        Public Function DataSet(ByVal sQuery As String) As DataSet
            ' Errors are suppressed, so a failed query returns a DataSet with no tables.
            On Error Resume Next

            DataSet = New DataSet
            DataSet.Locale = System.Globalization.CultureInfo.InvariantCulture
            Dim bCloseCon As Boolean
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Using Cmd As OleDbCommand = New OleDbCommand()
                Using DataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
                    Cmd.Connection = con
                    Cmd.CommandText = sQuery
                    If Not (mOleDbTransaction Is Nothing) Then
                        Cmd.Transaction = mOleDbTransaction
                    End If
                    DataAdapter.SelectCommand = Cmd
                    ' Fill adds a table named "Table" to the DataSet for the result.
                    DataAdapter.Fill(DataSet)
                End Using
            End Using

            If bCloseCon = True Then
                con.Close()
            End If

            If Err.Number Then Err.Clear()

        End Function

        '----------------------------------------------------------------------
        'Method    ExecuteReader
        Public Function ExecuteReader(ByVal sQuery As String) As OleDbDataReader
            ' Returns Nothing when the query fails. The reader is opened with CloseConnection, so
            ' closing it closes the shared connection, even one held by a ConnectionOpen key or
            ' carrying a transaction; callers must close the reader.
            On Error Resume Next
            ExecuteReader = Nothing
            Dim bCloseCon As Boolean
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Using Cmd As OleDbCommand = New OleDbCommand()
                Cmd.Connection = con
                Cmd.CommandText = sQuery
                Cmd.CommandType = CommandType.Text
                If Not (mOleDbTransaction Is Nothing) Then
                    Cmd.Transaction = mOleDbTransaction
                End If
                ExecuteReader = Cmd.ExecuteReader(CommandBehavior.CloseConnection)
            End Using
            ' A reader that exists keeps the connection open until it is closed; only when none
            ' came back and this call opened the connection is it closed here.
            If ExecuteReader Is Nothing AndAlso bCloseCon = True Then
                con.Close()
            End If

            If Err.Number Then Err.Clear()

        End Function

        '----------------------------------------------------------------------
        'Function  ExecuteScalarDecimal
        '   単一値を返すSQL を処理する
        Public Function ExecuteScalarDecimal(ByVal sQuery As String) As Decimal
            On Error Resume Next

            ' A failed ExecuteScalar skips the assignment below, so 0 remains the result.
            ExecuteScalarDecimal = 0
            Dim bCloseCon As Boolean
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Using Cmd As OleDbCommand = New OleDbCommand()
                Cmd.Connection = con
                Cmd.CommandText = sQuery
                Cmd.CommandType = CommandType.Text
                If Not (mOleDbTransaction Is Nothing) Then
                    Cmd.Transaction = mOleDbTransaction
                End If
                ExecuteScalarDecimal = ThatsNullNum(Cmd.ExecuteScalar())
            End Using

            If bCloseCon = True Then
                con.Close()
            End If

            If Err.Number Then Err.Clear()

        End Function

        Public Function ExecuteScalarInteger(ByVal sQuery As String) As Integer
            ' Delegates to ExecuteScalarDecimal, so it shares that connection handling and a
            ' failed query reaches ThatsNullInt as 0.
            Return ThatsNullInt(ExecuteScalarDecimal(sQuery))
        End Function

        '----------------------------------------------------------------------
        'Function  ExecuteScalarString
        '   単一値を返すSQL を処理する
        Public Function ExecuteScalarString(ByVal sQuery As String) As String
            On Error Resume Next

            ' A failed query leaves this empty string as the result.
            ExecuteScalarString = ""
            Dim bCloseCon As Boolean
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Using Cmd As OleDbCommand = New OleDbCommand()
                Cmd.Connection = con
                Cmd.CommandText = sQuery
                Cmd.CommandType = CommandType.Text
                If Not (mOleDbTransaction Is Nothing) Then
                    Cmd.Transaction = mOleDbTransaction
                End If
                ExecuteScalarString = ThatsNull(Cmd.ExecuteScalar())
            End Using

            If bCloseCon = True Then
                con.Close()
            End If

            If Err.Number Then Err.Clear()

        End Function

        Public Function IsExistTable(ByVal sTableName As String) As Boolean
            On Error Resume Next
            Dim bRet As Boolean
            Dim bCloseCon As Boolean

            ' An empty name returns False without touching the connection.
            If Len(sTableName) > 0 Then
                If Me.con.State <> ConnectionState.Open Then
                    Call ConnectionOpenProc()
                    bCloseCon = True
                End If
                ' The restrictions are catalog, schema, table name and table type; only the name
                ' is fixed, so a view or system table with that name also counts.
                Using DT As DataTable = Me.con.GetSchema("Tables", New String() {Nothing, Nothing, sTableName, Nothing})
                    For Each DR As DataRow In DT.Rows
                        ' Names are compared after upper-casing in the current culture, so
                        ' "orders" matches "ORDERS".
                        If ThatsNull(DR("TABLE_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sTableName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                            bRet = True
                            Exit For
                        End If
                    Next DR
                End Using

                If bCloseCon = True Then
                    con.Close()
                End If

            End If
            If Err.Number Then Err.Clear()
            Return bRet
        End Function

        '----------------------------------------------------------------------
        Public Function IsExistDbField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
            On Error Resume Next
            Dim bRet As Boolean
            Dim bCloseCon As Boolean

            ' IsExistTable opens and closes the connection for itself when needed, before this
            ' method checks the state again.
            If IsExistTable(sTableName) Then

                If Me.con.State <> ConnectionState.Open Then
                    Call ConnectionOpenProc()
                    bCloseCon = True
                End If

                ' The column restriction is left empty, so every column of the table comes back
                ' and the loop finds the field by a case-insensitive comparison.
                Using DT As DataTable = Me.con.GetSchema("Columns", New String() {Nothing, Nothing, sTableName, Nothing})

                    For Each DR As DataRow In DT.Rows
                        If ThatsNull(DR("TABLE_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sTableName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                            If ThatsNull(DR("COLUMN_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sFieldName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                                bRet = True
                                Exit For
                            End If
                        End If
                    Next DR
                End Using

                If bCloseCon = True Then
                    con.Close()
                End If

            End If
            If Err.Number Then Err.Clear()

            Return bRet
        End Function

        '----------------------------------------------------------------------
        Public Function GetDbTableNames() As String()
            On Error Resume Next
            Dim bCloseCon As Boolean

            If Me.con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If
            Dim fCount As Integer
            Dim sTableNames() As String

            ' Errors are suppressed, so a failed schema call returns Nothing.
            Using DT As DataTable = Me.con.GetSchema("Tables")
                ' Example: 12 schema rows of which 3 have TABLE_TYPE "TABLE" size the array to 12
                ' and shrink it to 3, so views and system tables are left out. When rows exist but
                ' none is a user table, the result is an empty array; a schema with no rows at all
                ' yields one empty string.
                If DT.Rows.Count > 0 Then
                    ReDim sTableNames(DT.Rows.Count - 1)
                    fCount = 0
                    For Each DR As DataRow In DT.Rows
                        If ThatsNull(DR("TABLE_TYPE")) = "TABLE" Then
                            sTableNames(fCount) = ThatsNull(DR("TABLE_NAME"))
                            fCount = fCount + 1
                        End If
                    Next DR
                    ReDim Preserve sTableNames(fCount - 1)
                Else
                    ReDim sTableNames(0)
                    sTableNames(0) = ""
                End If
            End Using
            If bCloseCon = True Then
                con.Close()
            End If
            If Err.Number Then Err.Clear()

            Return sTableNames
        End Function

        '----------------------------------------------------------------------
        Public Function GetDbTableCount() As Integer
            On Error Resume Next
            Dim bCloseCon As Boolean

            If Me.con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            ' Counts every schema row, views and system tables included, so the result can be
            ' larger than the length of GetDbTableNames. Failure returns 0.
            Using DT As DataTable = Me.con.GetSchema("Tables")
                GetDbTableCount = DT.Rows.Count
            End Using

            If bCloseCon = True Then
                con.Close()
            End If
            If Err.Number Then Err.Clear()

        End Function

        '----------------------------------------------------------------------
        Public Function GetDbFieldNames(ByVal sTableName As String) As String()
            On Error Resume Next
            Dim bCloseCon As Boolean

            ' With the connection opened here, DataTable sees it open and leaves it open; this
            ' method closes it afterwards.
            If Me.con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Dim fCount As Integer
            Dim sFieldNames() As String

            ' TOP 1 keeps the read small while still giving the full column list.
            Using DT As DataTable = Me.DataTable("SELECT TOP 1 * FROM " & sTableName)
                If DT.Columns.Count > 0 Then
                    ReDim sFieldNames(DT.Columns.Count - 1)
                    fCount = 0
                    For Each DC As DataColumn In DT.Columns
                        ' A column's Caption defaults to its ColumnName, so these are the field
                        ' names in table order.
                        sFieldNames(fCount) = ThatsNull(DC.Caption)
                        fCount = fCount + 1
                    Next DC
                Else
                    ReDim sFieldNames(0)
                    sFieldNames(0) = ""
                End If
            End Using

            If bCloseCon = True Then
                con.Close()
            End If

            If Err.Number Then Err.Clear()

            Return sFieldNames
        End Function

        '----------------------------------------------------------------------
        Public Function GetDbFieldName(ByVal sTableName As String, ByVal nIndex As Integer) As String
            On Error Resume Next
            Dim bCloseCon As Boolean

            GetDbFieldName = ""
            ' An unknown table returns the empty string without touching the connection.
            If IsExistTable(sTableName) Then
                If Me.con.State <> ConnectionState.Open Then
                    Call ConnectionOpenProc()
                    bCloseCon = True
                End If

                ' WHERE FALSE returns no rows, only the columns.
                Using DT As DataTable = DataTable("SELECT * FROM " & sTableName & " WHERE FALSE")
                    ' The index is zero based. Example: with 5 columns, indexes 0 to 4 return a
                    ' name and 5 returns the empty string.
                    If nIndex >= 0 And nIndex <= DT.Columns.Count - 1 Then
                        GetDbFieldName = ThatsNull(DT.Columns(nIndex).Caption)
                    End If
                End Using
            End If

            If bCloseCon = True Then
                con.Close()
            End If

            If Err.Number Then Err.Clear()

        End Function

        '----------------------------------------------------------------------
        Public Function GetDbFieldCount(ByVal sTableName As String) As Integer
            On Error Resume Next
            Dim bCloseCon As Boolean

            ' A failed query leaves 0 as the result.
            GetDbFieldCount = 0
            If Me.con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                bCloseCon = True
            End If

            Using DT As DataTable = DataTable("SELECT TOP 1 * FROM " & sTableName)
                GetDbFieldCount = DT.Columns.Count
            End Using

            If bCloseCon = True Then
                con.Close()
            End If
            If Err.Number Then Err.Clear()

        End Function

        '----------------------------------------------------------------------
        Public Function GetDbFieldInfo(ByVal sTableName As String, ByVal sFieldName As String, ByRef FieldType As Integer, ByRef FieldNotNull As Boolean, ByRef FieldMaxSize As Integer) As Boolean
            On Error Resume Next
            Dim bRet As Boolean
            Dim bCloseCon As Boolean

            ' The output arguments are assigned only when table and field are found; otherwise
            ' they keep the caller's values and False is returned.
            If IsExistTable(sTableName) Then

                If Me.con.State <> ConnectionState.Open Then
                    Call ConnectionOpenProc()
                    bCloseCon = True
                End If

                Using DT As DataTable = Me.con.GetSchema("Columns", New String() {Nothing, Nothing, sTableName, Nothing})
                    For Each DR As DataRow In DT.Rows
                        If ThatsNull(DR("TABLE_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sTableName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                            If ThatsNull(DR("COLUMN_NAME")).ToUpper(System.Globalization.CultureInfo.CurrentCulture) = sFieldName.ToUpper(System.Globalization.CultureInfo.CurrentCulture) Then
                                ' data_type holds the OLE DB type code of the column, converted to
                                ' Integer through its string form.
                                FieldType = ThatsNullInt(DR.Item("data_type").ToString)
                                ' IS_NULLABLE is inverted, so FieldNotNull is True for a column
                                ' that must hold a value.
                                FieldNotNull = Not ThatsNullBln(DR("IS_NULLABLE"), False)
                                FieldMaxSize = ThatsNullInt(DR("CHARACTER_MAXIMUM_LENGTH"))
                                bRet = True
                                Exit For
                            End If
                        End If
                    Next DR
                End Using

                If bCloseCon = True Then
                    con.Close()
                End If

            End If
            If Err.Number Then Err.Clear()
            Return bRet
        End Function

        '----------------------------------------------------------------------
        'Method    AddNew
        Public Sub AddNew(ByVal sTableName As String)
            On Error Resume Next

            ' A table name that differs from the current one discards the existing add objects,
            ' including rows staged in a loop, and leaves loop mode. An empty name, or the same
            ' name, reuses them and only starts a new row.
            If sTableName <> vbNullString Then
                If msAddTableName <> vbNullString Then
                    If msAddTableName <> sTableName Then
                        'テーブル名が異なる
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

            ' No add objects yet: they are built for sTableName. A connection opened here stays
            ' open until AddUpdate, AddCancel or a loop end closes it.
            If mAddAdapter Is Nothing Then
                mAddCommand = New OleDbCommand()
                mAddAdapter = New OleDbDataAdapter
                mAddTable = New DataTable
                mAddTable.Locale = System.Globalization.CultureInfo.InvariantCulture
                msAddTableName = sTableName
                If con.State <> ConnectionState.Open Then
                    Call ConnectionOpenProc()
                    mbAddOpenCon = True
                End If

                mAddCommand.Connection = con
                'Fill by Schema
                mAddCommand.CommandText = "SELECT TOP 1 * FROM " & sTableName & " WHERE FALSE"

                If Not (mOleDbTransaction Is Nothing) Then
                    mAddCommand.Transaction = mOleDbTransaction
                End If
                mAddAdapter.SelectCommand = mAddCommand
                mAddAdapter.Fill(mAddTable)
                mAddRow = mAddTable.NewRow
            Else
                ' Reusing the loop table means the new row is staged with the others until
                ' AddLoopEnd.
                mAddRow = mAddTable.NewRow
            End If
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    AddData
        Public Sub AddData(ByVal sFields As String, ByVal vData As Object)
            On Error Resume Next


            ' Sets a field of the row from AddNew by column name; an unknown column or a value the
            ' column rejects is ignored silently.
            mAddRow.Item(sFields) = vData
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    AddData

        Public Sub AddData(ByVal lIndex As Integer, ByVal vData As Object)

            On Error Resume Next

            ' Same as the name overload, with a zero-based column index.
            mAddRow.Item(lIndex) = vData
            If Err.Number Then Err.Clear()

        End Sub

        Public Function GetAddData(ByVal sFields As String) As Object
            On Error Resume Next

            ' Returns the current value of the field on the row from AddNew, or Nothing on error.
            Return mAddRow.Item(sFields)
        End Function

        '----------------------------------------------------------------------
        'Method    AddUpdate
        Public Sub AddUpdate()
            Dim c As OleDbCommandBuilder = Nothing

            Try
                ' Rows.Add puts the row into the table as an added row, which is what the adapter
                ' writes as an INSERT.
                mAddTable.Rows.Add(mAddRow)
                ' Outside loop mode the row is written at once; in loop mode it is only staged for
                ' AddLoopEnd.
                If mbAddLoopBegin = False Then
                    ' The command builder derives the INSERT from the select command; the brackets
                    ' quote names holding spaces or reserved words.
                    c = New OleDbCommandBuilder(mAddAdapter)
                    c.QuotePrefix = "["
                    c.QuoteSuffix = "]"
                    mAddAdapter.Update(mAddTable)
                    c.Dispose()
                End If
            Catch ex As Exception
                ' Errors are recorded rather than raised; check GetLastErrNumber after calling.
                mlLastErrNumber = Err.Number
                msLastErrDescription = ex.Message
            Finally
                ' Outside loop mode everything is released even after a failure, so a failed row
                ' is not kept and a retry needs AddNew again.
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

        '----------------------------------------------------------------------
        'Method    AddCancel
        Public Sub AddCancel()
            On Error Resume Next
            ' Discards the add objects and any staged rows without writing them.
            If Not (mAddAdapter Is Nothing) Then
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
            End If
            ' Closes only a connection that an add path opened.
            If mbAddOpenCon Then
                con.Close()
            End If
            mbAddOpenCon = False
            msAddTableName = ""
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    AddLoopBegin

        Public Sub AddLoopBegin(ByVal sTableName As String)
            On Error Resume Next

            ' Loop mode: AddUpdate then only stages rows until AddLoopEnd writes them together;
            ' AddNew must be called with this table name or an empty one, since another name ends
            ' the loop.
            mbAddLoopBegin = True
            mAddCommand = New OleDbCommand()
            mAddAdapter = New OleDbDataAdapter
            mAddTable = New DataTable
            mAddTable.Locale = System.Globalization.CultureInfo.InvariantCulture
            msAddTableName = sTableName
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                mbAddOpenCon = True
            End If
            mAddCommand.Connection = con
            ' Every existing row is loaded into memory here, unlike AddNew, which loads only the
            ' schema.
            mAddCommand.CommandText = "SELECT * FROM " & sTableName
            If Not (mOleDbTransaction Is Nothing) Then
                mAddCommand.Transaction = mOleDbTransaction
            End If
            mAddAdapter.SelectCommand = mAddCommand
            mAddAdapter.Fill(mAddTable)
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    AddLoopEnd

        Public Sub AddLoopEnd()
            On Error Resume Next
            Dim c As OleDbCommandBuilder = Nothing

            If Not (mAddAdapter Is Nothing) Then
                c = New OleDbCommandBuilder(mAddAdapter)
                c.QuotePrefix = "["
                c.QuoteSuffix = "]"
                ' Only rows in the Added state are sent, so the rows loaded by AddLoopBegin are
                ' not written again. Example: 100 loaded rows and 3 staged ones give 3 INSERTs.
                mAddAdapter.Update(mAddTable.Select(Nothing, Nothing, DataViewRowState.Added))
                c.Dispose()
                If Not (mOleDbTransaction Is Nothing) Then
                    ' Detaching the command leaves the transaction open; CommitTrans or Rollback
                    ' still decide whether the rows persist.
                    mAddCommand.Transaction = Nothing
                End If
                mAddTable.Dispose()
                mAddTable = Nothing
                mAddAdapter.Dispose()
                mAddAdapter = Nothing
                mAddCommand.Dispose()
                mAddCommand = Nothing
            End If

            ' Closes only when AddLoopBegin opened the connection.
            If mbAddOpenCon Then
                con.Close()
            End If
            mbAddOpenCon = False
            msAddTableName = ""
            mbAddLoopBegin = False
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    AddLoopBeginQuery
        Public Sub AddLoopBeginQuery(ByVal sTableName As String)
            On Error Resume Next

            ' Parameterized loop: each AddLoopUpdateQuery writes one row at once instead of
            ' staging it.
            mbAddLoopBegin = True
            mAddCommand = New OleDbCommand()
            msAddTableName = sTableName
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                mbAddOpenCon = True
            End If
            mAddCommand.Connection = con
            Dim sSqlCmd As String
            Dim sSqlVal As String

            ' Example: a table with columns ID and Name gives "INSERT INTO T([ID],[Name]) VALUES
            ' (@ID,@Name)".
            sSqlCmd = "INSERT INTO " & sTableName & "("
            sSqlVal = ") VALUES ("

            ' The connection is already open at this point, so DataTable leaves it open.
            With DataTable("SELECT TOP 1 * FROM " & sTableName)

                For i As Integer = 0 To .Columns.Count - 1
                    sSqlCmd = sSqlCmd & "[" & .Columns.Item(i).Caption & "],"
                    sSqlVal = sSqlVal & "@" & .Columns.Item(i).Caption & ","
                    ' OLE DB binds parameters by position, so they are added in column order; the
                    ' names serve only the lookups in AddLoopDataQuery. Only a column named
                    ' exactly "ID" is typed Integer with 0; the others are Char with an empty
                    ' string.
                    If .Columns.Item(i).Caption = "ID" Then
                        mAddCommand.Parameters.Add("@" & .Columns.Item(i).Caption, OleDbType.Integer)
                        mAddCommand.Parameters.Item("@" & .Columns.Item(i).Caption).Value = 0
                    Else
                        mAddCommand.Parameters.Add("@" & .Columns.Item(i).Caption, OleDbType.Char)
                        mAddCommand.Parameters.Item("@" & .Columns.Item(i).Caption).Value = ""
                    End If
                Next i
                ' Drops the trailing comma from both lists.
                sSqlCmd = sSqlCmd.Substring(0, sSqlCmd.Length - 1)
                sSqlVal = sSqlVal.Substring(0, sSqlVal.Length - 1)
                mAddCommand.CommandText = sSqlCmd & sSqlVal & ")"

            End With

            If Not (mOleDbTransaction Is Nothing) Then
                mAddCommand.Transaction = mOleDbTransaction
            End If
            If Err.Number Then Err.Clear()

        End Sub

        '----------------------------------------------------------------------
        'Method    AddLoopDataQuery
        Public Sub AddLoopDataQuery(ByVal sFieldName As String, ByVal vData As Object)
            On Error Resume Next
            ' Parameter values persist between inserts, so a field not set for a row repeats the
            ' previous row's value. An unknown field name is ignored silently.
            mAddCommand.Parameters.Item("@" & sFieldName).Value = vData
            If Err.Number Then Err.Clear()
        End Sub

        Public Sub AddLoopUpdateQuery()
            On Error Resume Next
            ' Inserts one row with the current parameter values; failures are silent.
            mAddCommand.ExecuteNonQuery()
            If Err.Number Then Err.Clear()
        End Sub

        '----------------------------------------------------------------------
        'Method    AddLoopEndQuery
        Public Sub AddLoopEndQuery()
            On Error Resume Next
            ' Rows are already written by then; an open transaction still needs CommitTrans or
            ' Rollback.
            If Not (mOleDbTransaction Is Nothing) Then
                mAddCommand.Transaction = Nothing
            End If
            mAddCommand.Dispose()
            mAddCommand = Nothing
            ' Closes only when AddLoopBeginQuery opened the connection.
            If mbAddOpenCon Then con.Close()
            mbAddOpenCon = False
            msAddTableName = ""
            mbAddLoopBegin = False
            If Err.Number Then Err.Clear()

        End Sub

        Public Function EditTable(ByVal sSql As String) As DataTable
            On Error Resume Next
            ' Only one edit table exists at a time: a table returned by an earlier call is cleared
            ' and disposed here.
            If Not (mEditAdapter Is Nothing) Then
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
            End If
            If Not (mEditCommand Is Nothing) Then
                mEditCommand.Dispose()
                mEditCommand = Nothing
            End If
            If Not (mEditTable Is Nothing) Then
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
            End If

            mEditCommand = New OleDbCommand()
            mEditAdapter = New OleDbDataAdapter
            mEditTable = New DataTable

            mEditTable.Locale = System.Globalization.CultureInfo.InvariantCulture

            ' A connection opened here stays open until EditTableUpdate.
            If con.State <> ConnectionState.Open Then
                Call ConnectionOpenProc()
                mbEditOpenCon = True
            End If
            mEditCommand.Connection = con
            mEditCommand.CommandText = sSql
            If Not (mOleDbTransaction Is Nothing) Then
                mEditCommand.Transaction = mOleDbTransaction
            End If
            mEditAdapter.SelectCommand = mEditCommand
            ' AddWithKey loads the primary key, which the command builder needs to generate UPDATE
            ' and DELETE statements in EditTableUpdate.
            mEditAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            mEditAdapter.Fill(mEditTable)
            If Err.Number Then Err.Clear()
            ' The caller changes this table in place, then calls EditTableUpdate to write the
            ' changes.
            Return mEditTable

        End Function

        ''' <summary>
        ''' Writes all changes in the edit table, then always clears and disposes it. The reference
        ''' returned by EditTable is unusable afterwards. Exceptions are swallowed and recorded as the last error.
        ''' </summary>
        Public Sub EditTableUpdate()
            Dim c As OleDbCommandBuilder = Nothing

            Try
                ' The builder derives INSERT, UPDATE and DELETE statements from the select command
                ' given to EditTable; the brackets quote field names.
                c = New OleDbCommandBuilder(mEditAdapter)
                c.QuotePrefix = "["
                c.QuoteSuffix = "]"
                mEditAdapter.Update(mEditTable)
            Catch ex As Exception
                mlLastErrNumber = Err.Number
                msLastErrDescription = ex.Message
            Finally
                c.Dispose()
                If Not (mOleDbTransaction Is Nothing) Then
                    mEditCommand.Transaction = Nothing
                End If
                mEditTable.Clear()
                mEditTable.Dispose()
                mEditTable = Nothing
                mEditAdapter.Dispose()
                mEditAdapter = Nothing
                mEditCommand.Dispose()
                mEditCommand = Nothing
                ' Closes only when EditTable opened the connection.
                If mbEditOpenCon Then con.Close()
                mbEditOpenCon = False
            End Try
        End Sub

        ''' <summary>
        ''' Holds the number from the last error recorded by SetConnectionPath, AddUpdate or
        ''' EditTableUpdate; suppressed errors elsewhere leave it unchanged.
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

        ''' <summary>
        ''' The only reset of the stored error; call it before an operation whose error is checked
        ''' afterwards.
        ''' </summary>
        Public Sub ClearErr()
            mlLastErrNumber = 0
            msLastErrDescription = ""
        End Sub

        ''' <summary>
        ''' Returns the shared connection itself; closing it outside this class bypasses the key
        ''' kept by ConnectionOpen.
        ''' </summary>
        Public Function GetCon() As OleDbConnection
            Return con
        End Function

        Public Sub SetCon(ByRef value As OleDbConnection)
            On Error Resume Next

            ' The connection string is kept as it is; only msPath is updated from the DataSource.
            ' Setting ConnectionPath later rebuilds the string on this adopted connection.
            con = value
            ' Marks the connection as adopted, so ConnectionDispose will not close or dispose it.
            mbNotCloseConnection = True
            msPath = con.DataSource
            If Err.Number Then Err.Clear()
        End Sub

    End Class
