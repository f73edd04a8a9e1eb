' Stand-in for System.Data.OleDb with Microsoft's Jet OLE DB provider (Provider=Microsoft.Jet.OLEDB.4.0), which can't be
' had here: the types of that name, compiled into each project that uses them, hand on to SQLite through Mono.Data.Sqlite.
' A .mdb file is a SQLite database file. The connection string is read for "Data Source" (and "Mode=1" = read only);
' "Jet OLEDB:Database Password" is accepted and NOT checked, since SQLite files carry no password.
' Jet SQL is turned into SQLite's in JetSql.vb, Jet's functions are SQLite functions (JetFunctions.vb), linked tables
' and external [path].Table references are ATTACHed databases (JetLinks.vb).
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection
        Implements ICloneable

        Private msConnectionString As String = ""
        Private msDataSource As String = ""
        Private mbReadOnly As Boolean
        Private meState As ConnectionState = ConnectionState.Closed
        Friend Sqlite As SqliteConnection
        Friend Transaction As OleDbTransaction
        Friend FilePath As String = ""
        Friend LinkStamp As Integer = -1
        Friend Attached As Boolean

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return msConnectionString
            End Get
            Set(value As String)
                If meState = ConnectionState.Open Then Throw New InvalidOperationException("The connection is open.")
                ' Pairs are split on every semicolon, even inside quotes, and parts with no equals
                ' sign are skipped. A string with no Provider keyword is accepted here, where the
                ' real class rejects it with an ArgumentException.
                msConnectionString = If(value, "")
                msDataSource = ""
                mbReadOnly = False
                For Each part As String In msConnectionString.Split(";"c)
                    Dim n As Integer = part.IndexOf("="c)
                    If n < 0 Then Continue For
                    Dim key As String = part.Substring(0, n).Trim().ToUpperInvariant()
                    Dim val As String = part.Substring(n + 1).Trim()
                    If val.Length >= 2 AndAlso (val.StartsWith("'") AndAlso val.EndsWith("'") OrElse val.StartsWith("""") AndAlso val.EndsWith("""")) Then
                        val = val.Substring(1, val.Length - 2)
                    End If
                    Select Case key
                        Case "DATA SOURCE" : msDataSource = val
                        Case "MODE" : mbReadOnly = (val = "1" OrElse val.ToUpperInvariant() = "READ")
                    End Select
                Next
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return msDataSource
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This is a fixed value, returned even while the connection is closed. The real
                ' class asks the provider for it and throws InvalidOperationException when the
                ' connection is not open.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return meState
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Open()
            If meState = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            If msDataSource.Trim().Length = 0 Then Throw JetError.Make(3055, "ファイル名が正しくありません。")
            Dim sPath As String = JetPath.Resolve(msDataSource)
            If Not File.Exists(sPath) Then
                Dim sDir As String = Path.GetDirectoryName(sPath)
                If sDir <> "" AndAlso Not Directory.Exists(sDir) Then
                    Throw JetError.Make(3044, "'" & msDataSource & "' は正しいパスではありません。パス名が正しいかどうか、および指定したファイルがあるサーバーに接続しているかどうかを確認してください。")
                End If
                Throw JetError.Make(3024, "ファイル '" & msDataSource & "' が見つかりませんでした。")
            End If
            JetFunctions.Register()
            Dim cs As String = "Data Source=" & sPath & ";Version=3;Pooling=False;Default Timeout=5;Synchronous=Normal"
            If mbReadOnly Then cs &= ";Read Only=True"
            Dim c As New SqliteConnection(cs)
            Try
                c.Open()
                Using cmd As SqliteCommand = c.CreateCommand()
                    ' Fails here when the file is no SQLite database.
                    cmd.CommandText = "SELECT COUNT(*) FROM sqlite_master"
                    cmd.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                c.Dispose()
                If ex.ErrorCode = SQLiteErrorCode.Busy OrElse ex.ErrorCode = SQLiteErrorCode.Locked Then
                    Throw JetError.Make(3045, "ファイル '" & msDataSource & "' は使用できません。既に使用されています。")
                End If
                Throw JetError.Make(3343, "データベースの形式 '" & msDataSource & "' を認識できません。")
            End Try
            Sqlite = c
            FilePath = sPath
            LinkStamp = -1
            Attached = False
            meState = ConnectionState.Open
            OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
        End Sub

        Public Overrides Sub Close()
            If meState = ConnectionState.Closed Then Return
            If Transaction IsNot Nothing Then
                Try
                    Transaction.Rollback()
                Catch
                End Try
            End If
            Transaction = Nothing
            Try
                Sqlite.Close()
                Sqlite.Dispose()
            Catch
            End Try
            Sqlite = Nothing
            meState = ConnectionState.Closed
            OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return BeginTransaction(IsolationLevel.ReadCommitted)
        End Function

        Public Shadows Function BeginTransaction(isolationLevel As IsolationLevel) As OleDbTransaction
            Return CType(BeginDbTransaction(isolationLevel), OleDbTransaction)
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            CheckOpen()
            If Transaction IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection does not support parallel transactions.")
            JetLinks.Sync(Me)
            Transaction = New OleDbTransaction(Me, isolationLevel)
            Return Transaction
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Friend Sub CheckOpen()
            If meState <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.")
        End Sub

        Public Overrides Function GetSchema() As DataTable
            ' MetaDataCollections is not one of the two names the overload below serves, so this
            ' throws ArgumentException. The real class returns the list of collections instead.
            Return GetSchema("MetaDataCollections", Nothing)
        End Function

        Public Overrides Function GetSchema(collectionName As String) As DataTable
            Return GetSchema(collectionName, Nothing)
        End Function

        ''' <summary>The "Tables" and "Columns" collections with the columns of Jet's schema rowsets.</summary>
        Public Overrides Function GetSchema(collectionName As String, restrictionValues As String()) As DataTable
            CheckOpen()
            JetLinks.Sync(Me)
            Select Case collectionName.ToUpperInvariant()
                Case "TABLES"
                    Return JetSchema.Tables(Me, restrictionValues)
                Case "COLUMNS"
                    Return JetSchema.Columns(Me, restrictionValues)
                Case Else
                    Throw New ArgumentException("The requested collection (" & collectionName & ") is not defined.")
            End Select
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New OleDbConnection(msConnectionString)
        End Function
    End Class

    ''' <summary>Jet's errors: a COMException whose HResult is the Jet error number, so Err.Number reports it.</summary>
    Friend NotInheritable Class JetError
        Friend Shared Function Make(number As Integer, message As String) As Exception
            ' These errors are COMException, not the real provider's OleDbException, so a Catch
            ' for OleDbException does not see them. The real exception carries an HRESULT in
            ' ErrorCode and the provider's number in its Errors' NativeError.
            Return New Runtime.InteropServices.COMException(message, number)
        End Function

        ''' <summary>Turns a SQLite failure into the Jet error the callers test for, where there is one.</summary>
        Friend Shared Function FromSqlite(ex As Exception, sql As String) As Exception
            Dim sq As SqliteException = TryCast(ex, SqliteException)
            If sq Is Nothing Then Return ex
            Select Case sq.ErrorCode
                Case SQLiteErrorCode.Busy, SQLiteErrorCode.Locked
                    Return Make(3218, "更新できません。現在ロックされています。")
                Case SQLiteErrorCode.ReadOnly
                    Return Make(3027, "更新できません。データベースまたはオブジェクトは読み取り専用です。")
                Case SQLiteErrorCode.Constraint
                    Return Make(3022, "インデックス、主キー、またはリレーションシップで値が重複しているので、テーブルを変更できませんでした。")
            End Select
            Dim msg As String = sq.Message
            If msg.Contains("no such table") Then
                Dim n As Integer = msg.IndexOf("no such table:")
                Dim t As String = If(n >= 0, msg.Substring(n + 14).Trim(), "")
                If t.Contains(".") Then t = t.Substring(t.LastIndexOf("."c) + 1)
                Return Make(3078, "入力テーブルまたはクエリ '" & t & "' が見つかりませんでした。")
            End If
            Return Make(3000, msg & " (" & sql & ")")
        End Function
    End Class

    ''' <summary>Windows paths of the code (\, drive letter, case-blind names) made into this machine's paths.</summary>
    Friend NotInheritable Class JetPath
        Friend Shared Function Resolve(p As String) As String
            Dim s As String = p.Trim()
            If Path.DirectorySeparatorChar = "/"c Then
                s = s.Replace("\"c, "/"c)
                If s.Length >= 2 AndAlso s(1) = ":"c AndAlso Char.IsLetter(s(0)) Then s = s.Substring(2)
                Do While s.Contains("//")
                    s = s.Replace("//", "/")
                Loop
                If Not File.Exists(s) AndAlso Not Directory.Exists(s) Then s = CaseBlind(s)
            End If
            Try
                Return Path.GetFullPath(s)
            Catch
                Return s
            End Try
        End Function

        Private Shared Function CaseBlind(s As String) As String
            Dim parts As String() = s.Split("/"c)
            Dim cur As String = If(s.StartsWith("/"), "/", Directory.GetCurrentDirectory())
            For i As Integer = 0 To parts.Length - 1
                If parts(i) = "" Then Continue For
                Dim nxt As String = Path.Combine(cur, parts(i))
                If Not File.Exists(nxt) AndAlso Not Directory.Exists(nxt) AndAlso Directory.Exists(cur) Then
                    For Each e As String In Directory.GetFileSystemEntries(cur)
                        If String.Equals(Path.GetFileName(e), parts(i), StringComparison.OrdinalIgnoreCase) Then nxt = e : Exit For
                    Next
                End If
                cur = nxt
            Next
            Return cur
        End Function
    End Class
End Namespace
