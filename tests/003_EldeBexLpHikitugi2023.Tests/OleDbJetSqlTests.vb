''' <summary>
''' The Jet SQL 003 sends, run through its own ClassHandleDatabase and mdlProc on LpCri/LpEstIndex databases built from
''' the shipped scripts (the OleDb stand-in turns it into SQLite's); transactions; a link made by MakeLinkTable.
''' </summary>
Public Class OleDbJetSqlTests
    Implements IDisposable

    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "003jet-" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mDir, True)
    End Sub

    ''' <summary>A fresh database from File/…/script, opened through ClassHandleDatabase.</summary>
    Private Function Db(script As String, name As String) As ClassHandleDatabase
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "EldeBex.sln")) : root = Path.GetDirectoryName(root) : Loop
        Dim mdb As String = Path.Combine(mDir, name)
        Directory.CreateDirectory(mDir)
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = File.ReadAllText(Path.Combine(root, "File", script))
            cmd.ExecuteNonQuery()
        End Using
        Dim h As New ClassHandleDatabase
        h.ConnectionPath = mdb
        Return h
    End Function

    <Fact>
    Public Sub JetFormsReadAndChangeRows()
        Dim cri As ClassHandleDatabase = Db("2023年度/LpCri.sql", "LpCri.mdb")
        ' & LEFT LEN (ClassVal.vb:466), IIF/ISNULL with True (ClassVal.vb:345), MOD, DELETE * (mdlProc.vb:341).
        cri.Execute("UPDATE Cri SET Code='97000'&[Code] WHERE LEFT([Code],4)='8100' AND LEN([Code])=10;")
        Assert.Equal("普通作業員", cri.ExecuteScalarString("SELECT cName FROM Cri WHERE Code='970008100000001'"))
        cri.Execute("UPDATE Cri SET cStand=NULL WHERE Code='8101000001'")
        Assert.Equal(1, cri.ExecuteScalarInteger("SELECT COUNT(*) FROM Cri WHERE IIF(ISNULL(cStand),True,LEN(cStand)=0) AND [Index] MOD 2=1 AND LEFT(Code,4)='8101'"))
        Assert.Equal(790D, cri.ExecuteScalarDecimal("SELECT ROUND((Price1+Price2)/2,0) FROM Cri WHERE Code='0101000001'"))
        cri.Execute("DELETE * FROM Cri WHERE LEN(Code)=15;")
        Assert.Equal(0, cri.ExecuteScalarInteger("SELECT COUNT(*) FROM Cri WHERE Code='970008100000001'"))
        ' SELECT TOP 1 * … WHERE FALSE and the [ ] command builder (AddNew/AddUpdate).
        cri.AddNew("Cri")
        cri.AddData("Code", "0199000001") : cri.AddData("cName", "試験") : cri.AddData("Price1", 12.5)
        cri.AddUpdate()
        Assert.Equal(12.5D, cri.ExecuteScalarDecimal("SELECT TOP 1 Price1 FROM Cri WHERE cName='試験'"))
        ' #dates# (ClassEstGetCover.vb:232) read back as dates.
        Dim idx As ClassHandleDatabase = Db("LpEstIndex.sql", "LpEstIndex.mdb")
        idx.Execute("INSERT INTO EstIndex (EstCode,EstCreationTime) VALUES (7,#04/30/2023 13:05:09#)")
        Assert.Equal(New Date(2023, 4, 30, 13, 5, 9), CDate(idx.DataTable("SELECT EstCreationTime FROM EstIndex WHERE EstCode=7").Rows(0)(0)))
        cri.ConnectionDispose() : idx.ConnectionDispose()
    End Sub

    <Fact>
    Public Sub RollbackUndoesAndCommitKeeps()
        Dim cri As ClassHandleDatabase = Db("2023年度/LpCri.sql", "LpCri.mdb")
        Dim n As Integer = cri.ExecuteScalarInteger("SELECT COUNT(*) FROM Cri")
        cri.BeginTrans()
        cri.Execute("DELETE * FROM Cri")
        Assert.Equal(0, cri.ExecuteScalarInteger("SELECT COUNT(*) FROM Cri"))
        cri.Rollback()
        Assert.Equal(n, cri.ExecuteScalarInteger("SELECT COUNT(*) FROM Cri"))
        cri.BeginTrans()
        cri.Execute("UPDATE Cri SET Price1=1 WHERE Code='0101000001'")
        cri.CommitTrans()
        Dim other As New ClassHandleDatabase
        other.ConnectionPath = cri.ConnectionPath
        Assert.Equal(1, other.ExecuteScalarInteger("SELECT Price1 FROM Cri WHERE Code='0101000001'"))
        cri.ConnectionDispose() : other.ConnectionDispose()
    End Sub

    <Fact>
    Public Sub LinkReadsAndWritesSourceTable()
        Dim oldCri As ClassHandleDatabase = Db("2023年度/LpCri.sql", "Old.mdb")
        Dim newCri As ClassHandleDatabase = Db("2023年度/LpCri.sql", "LpCri.mdb")
        oldCri.Execute("UPDATE Cri SET Price1=999 WHERE Code='0101000001'")
        ' UPDATE … INNER JOIN LinkHikitugi … SET through ExecuteSQL (ClassCri.vb:718).
        ExecuteSQL(oldCri, newCri, "Cri", "UPDATE Cri AS Cri INNER JOIN LinkHikitugi ON (Cri.Code=LinkHikitugi.Code) SET Cri.Price1=LinkHikitugi.Price1;")
        Assert.Equal(999, newCri.ExecuteScalarInteger("SELECT Price1 FROM Cri WHERE Code='0101000001'"))
        Assert.False(newCri.IsExistTable("LinkHikitugi"))
        ' Writing into the other database through a link (ClassVal.vb:1922).
        MakeLinkTable(oldCri.ConnectionPath, newCri, "Cri", "LinkOldCriCri")
        newCri.Execute("INSERT INTO LinkOldCriCri (Code,cName) VALUES ('0199000002','リンク')")
        newCri.Execute("UPDATE LinkOldCriCri SET Price1=5 WHERE Code='0199000002'")
        newCri.Execute("DROP Table LinkOldCriCri;")
        Assert.Equal(5, oldCri.ExecuteScalarInteger("SELECT Price1 FROM Cri WHERE cName='リンク'"))
        Assert.False(newCri.IsExistTable("LinkOldCriCri"))
        oldCri.ConnectionDispose() : newCri.ConnectionDispose()
    End Sub
End Class
