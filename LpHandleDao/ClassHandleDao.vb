' The maker's DAO library (absent from the project), written over the OleDb stand-in (stubs/OleDb): a .mdb is a SQLite
' file. Only the members the parts call: linked tables, table cloning, compaction and re-pointing a copied database's links.

Public Class ClassHandleDao

    ''' <summary>
    ''' Links table sSourceTable of database sSourceMdb into database sTargetMdb under the name sLinkName: every connection
    ''' to sTargetMdb (also one opened later) reads, writes, joins and drops it as one of its own tables.
    ''' </summary>
    Public Sub MakeLinkTable(ByVal sSourceMdb As String, ByVal sTargetMdb As String, ByVal sSourceTable As String, ByVal sLinkName As String)
        If Not File.Exists(JetPath.Resolve(sSourceMdb)) Then Throw New FileNotFoundException(sSourceMdb)
        If Not File.Exists(JetPath.Resolve(sTargetMdb)) Then Throw New FileNotFoundException(sTargetMdb)
        JetLinks.Register(sTargetMdb, sLinkName, sSourceMdb, sSourceTable)
    End Sub

    ''' <summary>Creates in sTargetMdb an empty table sTargetTable with the columns, key and indexes of sSourceTable of sSourceMdb.</summary>
    Public Sub CloneTable(ByVal sSourceMdb As String, ByVal sTargetMdb As String, ByVal sSourceTable As String, ByVal sTargetTable As String)
        Dim sCreate As String = Nothing
        Dim lIndexes As New List(Of String())
        Using con As SqliteConnection = Open(sSourceMdb)
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = "SELECT type, name, sql FROM sqlite_master WHERE tbl_name = ? COLLATE NOCASE AND sql IS NOT NULL"
                cmd.Parameters.Add(New SqliteParameter With {.Value = sSourceTable})
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        If r.GetString(0) = "table" Then
                            sCreate = r.GetString(2)
                        ElseIf r.GetString(0) = "index" Then
                            lIndexes.Add(New String() {r.GetString(1), r.GetString(2)})
                        End If
                    End While
                End Using
            End Using
        End Using
        If sCreate Is Nothing Then Throw New COMException("オブジェクト '" & sSourceTable & "' が見つかりませんでした。", 3011)
        Using con As SqliteConnection = Open(sTargetMdb)
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = "SELECT COUNT(*) FROM sqlite_master WHERE name = ? COLLATE NOCASE"
                cmd.Parameters.Add(New SqliteParameter With {.Value = sTargetTable})
                If CLng(cmd.ExecuteScalar()) > 0 Then Throw New COMException("テーブル '" & sTargetTable & "' は既に存在します。", 3010)
                cmd.Parameters.Clear()
                cmd.CommandText = "CREATE TABLE [" & sTargetTable & "] " & sCreate.Substring(sCreate.IndexOf("("c))
                cmd.ExecuteNonQuery()
                For Each idx As String() In lIndexes
                    ' CREATE [UNIQUE] INDEX name ON table (...): index names are unique in the whole database.
                    Dim sql As String = idx(1)
                    Dim nOn As Integer = sql.ToUpperInvariant().IndexOf(" ON ")
                    Dim sHead As String = sql.Substring(0, sql.ToUpperInvariant().IndexOf("INDEX") + 5)
                    cmd.CommandText = sHead & " [" & sTargetTable & "_" & idx(0) & "] ON [" & sTargetTable & "] " & sql.Substring(sql.IndexOf("("c, nOn))
                    cmd.ExecuteNonQuery()
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Compacts sDir & sMdbName through the work file sDir & sTempName; when sBackupPath is given the uncompacted file is
    ''' kept there first.
    ''' </summary>
    Public Sub CompactDB(ByVal sDir As String, ByVal sMdbName As String, ByVal sTempName As String, ByVal sBackupPath As String)
        Dim sMdb As String = JetPath.Resolve(Combine(sDir, sMdbName))
        Dim sTemp As String = JetPath.Resolve(Combine(sDir, sTempName))
        If File.Exists(sTemp) Then File.Delete(sTemp)
        Using con As SqliteConnection = Open(sMdb)
            Using cmd As SqliteCommand = con.CreateCommand()
                cmd.CommandText = "VACUUM INTO ?"
                cmd.Parameters.Add(New SqliteParameter With {.Value = sTemp})
                cmd.ExecuteNonQuery()
            End Using
        End Using
        If Len(sBackupPath) > 0 Then File.Copy(sMdb, JetPath.Resolve(sBackupPath), True)
        File.Delete(sMdb)
        File.Move(sTemp, sMdb)
    End Sub

    ''' <summary>
    ''' A database copied from the media keeps links to the media's folder; they are pointed at the database of the same
    ''' name beside the copy.
    ''' </summary>
    Public Sub ChangeMdb(ByVal sMdbPath As String)
        Dim sDir As String = Path.GetDirectoryName(JetPath.Resolve(sMdbPath))
        For Each l As String() In JetLinks.LinksOf(sMdbPath)
            Dim sNear As String = Path.Combine(sDir, Path.GetFileName(l(1)))
            If Not File.Exists(l(1)) AndAlso File.Exists(sNear) Then JetLinks.Register(sMdbPath, l(0), sNear, l(2))
        Next
    End Sub

    Private Shared Function Combine(ByVal sDir As String, ByVal sName As String) As String
        If sDir.EndsWith("\") OrElse sDir.EndsWith("/") Then Return sDir & sName
        Return sDir & "\" & sName
    End Function

    Private Shared Function Open(ByVal sMdb As String) As SqliteConnection
        Dim sPath As String = JetPath.Resolve(sMdb)
        If Not File.Exists(sPath) Then Throw New COMException("ファイル '" & sMdb & "' が見つかりませんでした。", 3024)
        Dim con As New SqliteConnection("Data Source=" & sPath & ";Version=3;Pooling=False;Default Timeout=5")
        con.Open()
        Return con
    End Function
End Class
