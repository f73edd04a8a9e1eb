' Part of the stand-in for the Jet OLE DB provider (see OleDbConnection.vb): Jet's linked tables and external
' [path;PWD=..].Table references. A linked table (made by the DAO library, LpHandleDao.ClassHandleDao.MakeLinkTable)
' is kept in a process-wide registry (AppDomain data, shared by every assembly that compiles these files in), keyed by
' the target database file. Each connection to that file ATTACHes the source database and shows the link as a
' temporary view of the link's name, made again whenever the connection is (re)opened or the registry changes.
' Statements that write to a link (INSERT INTO/UPDATE/DELETE FROM link) are pointed at the source table itself;
' DROP TABLE link removes it from the registry; a CREATE VIEW over links becomes a temporary view.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetLinks
        Private Const RegistryKey As String = "EldeBex.OleDb.JetLinks"
        Private Const StampKey As String = "EldeBex.OleDb.JetLinks.Stamp"

        ''' <summary>target file (full path, upper case) -> links {name, source file, source table}</summary>
        Private Shared Function Registry() As Dictionary(Of String, List(Of String()))
            Dim d As AppDomain = AppDomain.CurrentDomain
            SyncLock GetType(AppDomain)
                Dim r As Dictionary(Of String, List(Of String())) = TryCast(d.GetData(RegistryKey), Dictionary(Of String, List(Of String())))
                If r Is Nothing Then
                    r = New Dictionary(Of String, List(Of String()))
                    d.SetData(RegistryKey, r)
                    d.SetData(StampKey, 0)
                End If
                Return r
            End SyncLock
        End Function

        Private Shared Function Stamp() As Integer
            Registry()
            Return CInt(AppDomain.CurrentDomain.GetData(StampKey))
        End Function

        Private Shared Sub Bump()
            SyncLock GetType(AppDomain)
                AppDomain.CurrentDomain.SetData(StampKey, Stamp() + 1)
            End SyncLock
        End Sub

        Private Shared Function KeyOf(path As String) As String
            Return JetPath.Resolve(path).ToUpperInvariant()
        End Function

        ''' <summary>Links of a database file (a copy).</summary>
        Friend Shared Function LinksOf(targetPath As String) As List(Of String())
            Dim r = Registry()
            SyncLock r
                Dim l As List(Of String()) = Nothing
                If r.TryGetValue(KeyOf(targetPath), l) Then Return New List(Of String())(l)
            End SyncLock
            Return New List(Of String())
        End Function

        Friend Shared Function FindLink(targetPath As String, name As String) As String()
            For Each l As String() In LinksOf(targetPath)
                If String.Equals(l(0), name, StringComparison.OrdinalIgnoreCase) Then Return l
            Next
            Return Nothing
        End Function

        ''' <summary>Makes (or replaces) link <paramref name="name"/> in the target file to sourceTable of sourcePath.</summary>
        Friend Shared Sub Register(targetPath As String, name As String, sourcePath As String, sourceTable As String)
            Dim r = Registry()
            SyncLock r
                Dim k As String = KeyOf(targetPath)
                If Not r.ContainsKey(k) Then r(k) = New List(Of String())
                r(k).RemoveAll(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase))
                r(k).Add(New String() {name, JetPath.Resolve(sourcePath), sourceTable})
            End SyncLock
            Bump()
        End Sub

        Friend Shared Function Unregister(targetPath As String, name As String) As Boolean
            Dim r = Registry()
            Dim n As Integer
            SyncLock r
                Dim l As List(Of String()) = Nothing
                If Not r.TryGetValue(KeyOf(targetPath), l) Then Return False
                n = l.RemoveAll(Function(x) String.Equals(x(0), name, StringComparison.OrdinalIgnoreCase))
            End SyncLock
            If n > 0 Then Bump()
            Return n > 0
        End Function

        ''' <summary>Schema name of a database file ATTACHed to the connection (attached on first use).</summary>
        Friend Shared Function Attach(con As OleDbConnection, sourcePath As String) As String
            Dim full As String = JetPath.Resolve(sourcePath)
            con.Attached = True
            Using cmd As SqliteCommand = con.Sqlite.CreateCommand()
                cmd.CommandText = "PRAGMA database_list"
                Dim used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim nm As String = r.GetString(1)
                        used.Add(nm)
                        Dim f As String = If(r.IsDBNull(2), "", r.GetString(2))
                        If nm.StartsWith("jet") AndAlso String.Equals(f, full, StringComparison.Ordinal) Then Return nm
                    End While
                End Using
                If Not File.Exists(full) Then Throw JetError.Make(3024, "ファイル '" & sourcePath & "' が見つかりませんでした。")
                Dim i As Integer = 1
                While used.Contains("jet" & i.ToString())
                    i += 1
                End While
                Dim sAlias As String = "jet" & i.ToString()
                cmd.CommandText = "ATTACH DATABASE ? AS " & sAlias
                Dim p As New SqliteParameter()
                p.Value = full
                cmd.Parameters.Add(p)
                cmd.ExecuteNonQuery()
                Return sAlias
            End Using
        End Function

        ''' <summary>An external [path;PWD=..].Table reference: the schema to name the table with.</summary>
        Friend Shared Function External(con As OleDbConnection, path As String, table As String) As String
            Return Attach(con, path)
        End Function

        ''' <summary>Brings the connection's temporary link views in line with the registry.</summary>
        Friend Shared Sub Sync(con As OleDbConnection)
            If con Is Nothing OrElse con.Sqlite Is Nothing Then Return
            Dim st As Integer = Stamp()
            If con.LinkStamp = st Then Return
            SyncLock con
                SyncCore(con, st)
            End SyncLock
        End Sub

        Private Shared Sub SyncCore(con As OleDbConnection, st As Integer)
            If con.LinkStamp = st OrElse con.Sqlite Is Nothing Then Return
            con.LinkStamp = st
            Dim links As List(Of String()) = LinksOf(con.FilePath)
            ' Nothing attached yet and no link to show: nothing to do.
            If links.Count = 0 AndAlso Not con.Attached Then Return
            Dim temps As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Using cmd As SqliteCommand = con.Sqlite.CreateCommand()
                cmd.CommandText = "SELECT name, sql FROM sqlite_temp_master WHERE type='view'"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        temps(r.GetString(0)) = If(r.IsDBNull(1), "", r.GetString(1))
                    End While
                End Using
                For Each l As String() In links
                    Try
                        Dim sAlias As String = Attach(con, l(1))
                        Dim body As String = "SELECT * FROM " & sAlias & ".[" & l(2) & "]"
                        Dim sql As String = "CREATE TEMP VIEW [" & l(0) & "] AS " & body
                        Dim have As String = Nothing
                        If temps.TryGetValue(l(0), have) Then
                            temps.Remove(l(0))
                            If have = sql Then Continue For
                            cmd.CommandText = "DROP VIEW temp.[" & l(0) & "]"
                            cmd.ExecuteNonQuery()
                        End If
                        cmd.CommandText = sql
                        cmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next
                ' Views of links that are gone.
                For Each kv As KeyValuePair(Of String, String) In temps
                    If kv.Value.Contains(" AS SELECT * FROM jet") Then
                        Try
                            cmd.CommandText = "DROP VIEW temp.[" & kv.Key & "]"
                            cmd.ExecuteNonQuery()
                        Catch
                        End Try
                    End If
                Next
                ' Databases no link needs any more are let go (SQLite attaches at most 10); inside a transaction SQLite
                ' keeps them, which is harmless.
                Dim used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                cmd.CommandText = "SELECT sql FROM sqlite_temp_master WHERE type='view'"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim v As String = If(r.IsDBNull(0), "", r.GetString(0))
                        Dim n As Integer = v.IndexOf(" AS SELECT * FROM jet")
                        If n >= 0 Then used.Add(v.Substring(n + 18).Split("."c)(0))
                    End While
                End Using
                Dim names As New List(Of String)
                cmd.CommandText = "PRAGMA database_list"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If r.GetString(1).StartsWith("jet") AndAlso Not used.Contains(r.GetString(1)) Then names.Add(r.GetString(1))
                    End While
                End Using
                For Each n As String In names
                    Try
                        cmd.CommandText = "DETACH DATABASE " & n
                        cmd.ExecuteNonQuery()
                    Catch
                    End Try
                Next
            End Using
        End Sub

        ''' <summary>DROP TABLE of a link, CREATE VIEW over links. True when the statement was dealt with here.</summary>
        Friend Shared Function HandleDdl(con As OleDbConnection, sql As String) As Boolean
            Dim t As List(Of JetSql.Tok) = JetSql.Tokenize(sql).FindAll(Function(x) x.Kind <> JetSql.TK.Space)
            If t.Count >= 3 AndAlso t(0).IsWord("DROP") AndAlso t(1).IsWord("TABLE") Then
                Dim name As String = t(2).Text.Trim("["c, "]"c)
                If FindLink(con.FilePath, name) IsNot Nothing Then
                    Unregister(con.FilePath, name)
                    Sync(con)
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>Names of the links of the connection's file that a statement names.</summary>
        Friend Shared Function NamesLink(con As OleDbConnection, name As String) As String()
            Return FindLink(con.FilePath, name.Trim("["c, "]"c))
        End Function
    End Class
End Namespace
