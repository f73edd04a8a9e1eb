''' <summary>The carry-over engine (steps S1-S8) and the restore, run as the wizard's last page runs them.</summary>
Public Class EngineTests

    ''' <summary>
    ''' Seeds one recognisable row in every source database and settings file, and turns every carry
    ''' box on. It then checks that each value reaches the target. Last, it checks that the target's
    ''' settings database and conversion ini were set aside as timestamped .old files.
    ''' </summary>
    <Fact>
    Public Sub EightSteps_CarryA2022SourceInto2023()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        ' d is the source's per-year data folder. The box, expenses, price, value and
        ' find-dictionary databases live under it, while the cover, settings and estimate-index
        ' databases sit one level up.
        Dim d As String = src & "File/2022年度/"
        Exec(src & "Cover/LpCover.mdb", "INSERT INTO CoverItem (CoverID, Name) VALUES (102, '旧表紙項目');")
        Exec(src & "File/LpSet.mdb", "INSERT INTO Setting ([Type], [Name], StrValue) VALUES (1, '旧設定', 'x');")
        File.WriteAllText(src & "LandSetting.xml", "<Root><旧設定><幅>12</幅></旧設定></Root>")
        Exec(src & "File/LpEstIndex.mdb", "INSERT INTO EstIndex (EstCode, EstFileName) VALUES (7, '旧見積.ml8');")
        Exec(d & "LpBox.mdb", "INSERT INTO Val (Code) VALUES ('旧ボックス');")
        Exec(d & "LpExp.mdb", "INSERT INTO Expenses ([ID], Big, Mdl, Sml, Name1) VALUES (900, 11, 1, 1, '旧経費');")
        Exec(d & "LpCri.mdb", "INSERT INTO Cri (Code, cName) VALUES ('U00000000001', '旧単価');")
        ' The target already holds the same price code, so the later check on cName shows which
        ' side's name the carry keeps for a code both installs hold.
        Exec(tgt & "File/2023年度/LpCri.mdb", "INSERT INTO Cri (Code, cName) VALUES ('U00000000001', '新単価');")
        Exec(d & "LpVal.mdb", "INSERT INTO PlantTable ([ID], Kind, Col, HC, Code) VALUES (50, '901', 1, 0.1, 'A');")
        Exec(d & "LpFind.mdb", "INSERT INTO FindDictionary ([ID], Word, DefaultValue) VALUES (5, '旧語句', 0);")
        ' The target's existing ini is expected to be moved aside as a CSVConvIni20*.old file
        ' whose content is byte for byte what was written here, as the last assertion checks.
        File.WriteAllText(tgt & "CSVConv.ini", "[Val]" & vbCrLf)
        ' Every gbSave flag is set, so no step is left out by its box.
        SaveAll(True)

        ' Carry leaves endDialog False, which sets gbCommandNoMessage, so the run ends without the
        ' end dialog and without message boxes.
        Carry(src, tgt)

        Dim n As String = tgt & "File/2023年度/"
        Assert.Equal("旧表紙項目", Scalar(tgt & "Cover/LpCover.mdb", "SELECT Name FROM CoverItem WHERE CoverID=102"))
        Assert.Equal("x", Scalar(tgt & "File/LpSet.mdb", "SELECT StrValue FROM Setting WHERE [Name]='旧設定'"))
        Assert.Contains("<幅>12</幅>", File.ReadAllText(tgt & "LandSetting.xml"))
        Assert.Equal("旧見積.ml8", Scalar(tgt & "File/LpEstIndex.mdb", "SELECT EstFileName FROM EstIndex WHERE EstCode=7"))
        Assert.Equal(1L, Scalar(n & "LpBox.mdb", "SELECT COUNT(*) FROM Val WHERE Code='旧ボックス'"))
        Assert.Equal("旧経費", Scalar(n & "LpExp.mdb", "SELECT Name1 FROM Expenses WHERE [ID]=900"))
        Assert.Equal("旧単価", Scalar(n & "LpCri.mdb", "SELECT cName FROM Cri WHERE Code='U00000000001'"))
        Assert.Equal("A", Scalar(n & "LpVal.mdb", "SELECT Code FROM PlantTable WHERE Kind='901'"))
        Assert.Equal("旧語句", Scalar(n & "LpFind.mdb", "SELECT Word FROM FindDictionary WHERE [ID]=5"))
        ' Exactly one stamped LpSet backup shows the settings step set the target's settings
        ' database aside once.
        Assert.Single(Directory.GetFiles(tgt & "File", "LpSet20*.old"))
        Assert.Equal("[Val]" & vbCrLf, File.ReadAllText(Directory.GetFiles(tgt, "CSVConvIni20*.old").Single()))
    End Sub

    <Fact>
    Public Sub EstimateIndex_ATableTheNewSchemaRefusesKeepsItsRows()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        Exec(src & "File/LpEstIndex.mdb", "INSERT INTO EstCoverItem VALUES (2, '旧項目');")
        ' The new install's table has a required column that the old one lacks, so the old rows can't go in.
        Exec(tgt & "File/LpEstIndex.mdb", "DROP TABLE EstCoverItem; CREATE TABLE EstCoverItem ([CoverID] INTEGER PRIMARY KEY, [Title] TEXT(255), [Kind] INTEGER NOT NULL);" &
             "INSERT INTO EstCoverItem VALUES (1, '新項目', 0);")
        ' Only gbSaveSetting is set. The expected result below shows the estimate index is carried
        ' under that box.
        SaveAll(False)
        gbSaveSetting = True
        ' Run through the engine, the refused row does not stop the carry. With messages off,
        ' nothing is told.
        Carry(src, tgt)
        ' The target ends with its own 新項目 row alone. The old row breaks the NOT NULL Kind column
        ' and is left out, and the target's existing row is not lost.
        Assert.Equal("新項目", Scalar(tgt & "File/LpEstIndex.mdb", "SELECT group_concat(Title) FROM EstCoverItem"))
    End Sub

    <Fact>
    Public Sub EstimateIndex_ATableThatFailsToCopyFailsTheConversion()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        Exec(src & "File/LpEstIndex.mdb", "INSERT INTO EstCoverItem VALUES (2, '旧項目');")
        Exec(tgt & "File/LpEstIndex.mdb", "DROP TABLE EstCoverItem; CREATE TABLE EstCoverItem ([CoverID] INTEGER PRIMARY KEY, [Title] TEXT(255), [Kind] INTEGER NOT NULL);")
        ' ClassEst is driven directly here, so a table that will not copy surfaces as an exception
        ' rather than as a message.
        Dim est As New ClassEst With {.SourcePath = src & "File\LpEstIndex.mdb", .TargetPath = tgt & "File\LpEstIndex.mdb",
                                      .WorkSourcePath = src & "File\LpEstWork.mdb", .WorkTargetPath = tgt & "File\LpEstWork.mdb",
                                      .SourceYear = 2022, .TargetYear = 2023}
        ' OldToNew runs with a wait form in place, as it does inside the engine. Disposing it in
        ' Finally keeps it from reaching later tests.
        frmWait = New FormWait()
        Try
            ' The index's EstCoverItem refuses the old row, so OldToNew throws instead of going
            ' on.
            Assert.ThrowsAny(Of Exception)(Sub() est.OldToNew())
            ' The same for the work index, once the index itself copies.
            Exec(tgt & "File/LpEstIndex.mdb", "DROP TABLE EstCoverItem; CREATE TABLE EstCoverItem ([CoverID] INTEGER PRIMARY KEY, [Title] TEXT(255));")
            ' The index's table now accepts the row, so the next throw can only come from the work
            ' index's EstCoverItem.
            Exec(src & "File/LpEstWork.mdb", "INSERT INTO EstCoverItem VALUES (2, '旧項目');")
            Exec(tgt & "File/LpEstWork.mdb", "DROP TABLE EstCoverItem; CREATE TABLE EstCoverItem ([CoverID] INTEGER PRIMARY KEY, [Title] TEXT(255), [Kind] INTEGER NOT NULL);")
            ' This time the index copies first and the work index then fails.
            Assert.ThrowsAny(Of Exception)(Sub() est.OldToNew())
            ' The index copy that succeeded before the work index failed stays in the target. The
            ' recreated, empty table now holds the old 旧項目 row.
            Assert.Equal("旧項目", Scalar(tgt & "File/LpEstIndex.mdb", "SELECT group_concat(Title) FROM EstCoverItem"))
        Finally
            frmWait.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AStepThatFails_IsToldInsteadOfTheEndDialog()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        Exec(src & "File/LpEstIndex.mdb", "INSERT INTO EstCoverItem VALUES (2, '旧項目');")
        Exec(tgt & "File/LpEstIndex.mdb", "DROP TABLE EstCoverItem; CREATE TABLE EstCoverItem ([CoverID] INTEGER PRIMARY KEY, [Title] TEXT(255), [Kind] INTEGER NOT NULL);")
        ' A price row gives a later step something to carry, so the test can show that the steps
        ' after the failure still run.
        Exec(src & "File/2022年度/LpCri.mdb", "INSERT INTO Cri (Code, cName) VALUES ('U00000000001', '旧単価');")
        SaveAll(False)
        gbSaveSetting = True
        gbSaveCri = True
        ' RunTold answers every message box with OK, records each text, and notes whether the end
        ' dialog appeared.
        Dim r = RunTold(Sub() Carry(src, tgt, endDialog:=True))
        ' A failed step is told in exactly one message, and the end dialog is not shown.
        Assert.False(r.Ended)
        Assert.Single(r.Said)
        ' The steps after the failed one still ran.
        Assert.Equal("旧単価", Scalar(tgt & "File/2023年度/LpCri.mdb", "SELECT cName FROM Cri WHERE Code='U00000000001'"))
    End Sub

    <Fact>
    Public Sub AllLastYearData_ADatabaseMissingFromTheMediaIsTold()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        ' The install media: Land2023\File\2022年度\ with every data file but LpFind.mdb.
        Dim cd As String = TempDir()
        ' The media copy is built from the repository's File scripts, with every 2023年度 path
        ' renamed to 2022年度, under Land2023 inside cd.
        Install(Path.Combine(RepoRoot, "File"), cd & "Land2023/File", Function(rel) rel.Replace("2023年度", "2022年度"))
        ' Removing one database from the media gives the find-dictionary step, the only box set
        ' below, a file it cannot find.
        File.Delete(cd & "Land2023/File/2022年度/LpFind.mdb")
        SaveAll(False)
        gbSaveFindDic = True
        ' gsCdDir points the all-last-year step at this media copy.
        gsCdDir = cd
        Dim r = RunTold(Sub() Carry(src, tgt, endDialog:=True, allLastYear:=True))
        ' The price database still reaches the target's 2022年度 folder, so the media's other
        ' databases are copied despite the missing one.
        Assert.True(File.Exists(tgt & "File/2022年度/LpCri.mdb"))
        Assert.False(r.Ended)
        ' The missing database is told once, in place of the end dialog.
        Assert.Single(r.Said)
    End Sub

    ''' <summary>Each data kind's database, the box that carries it over, and a row of the old install's to carry.</summary>
    Private Shared ReadOnly Kinds As (Db As String, Carry As Action, Row As String)() = {
        ("Cover/LpCover.mdb", Sub() gbSaveCover = True, "INSERT INTO CoverItem (CoverID, Name) VALUES (102, '旧');"),
        ("File/LpSet.mdb", Sub() gbSaveSetting = True, "INSERT INTO Setting ([Type], [Name], StrValue) VALUES (1, '旧', 'x');"),
        ("File/{0}/LpBox.mdb", Sub() gbSaveSetting = True, "INSERT INTO Val (Code) VALUES ('旧');"),
        ("File/{0}/LpExp.mdb", Sub() gbSaveExp = True, "INSERT INTO Expenses ([ID], Big, Mdl, Sml, Name1) VALUES (900, 11, 1, 1, '旧');"),
        ("File/{0}/LpCri.mdb", Sub() gbSaveCri = True, "INSERT INTO Cri (Code, cName) VALUES ('U00000000001', '旧');"),
        ("File/{0}/LpVal.mdb", Sub()
                                   ' The value kind's row is a plant-table row of kind 901. The
                                   ' soil rule in RuleTests shows gbSavePlantManure carries that
                                   ' kind, so both boxes are set.
                                   gbSaveVal = True
                                   gbSavePlantManure = True
                               End Sub, "INSERT INTO PlantTable ([ID], Kind, Col, HC, Code) VALUES (50, '901', 1, 0.1, 'A');"),
        ("File/{0}/LpFind.mdb", Sub() gbSaveFindDic = True, "INSERT INTO FindDictionary ([ID], Word, DefaultValue) VALUES (5, '旧', 0);")}

    ''' <summary>Marks the database file read-only (its header's write version above 2), as a file no one may write is.</summary>
    Private Shared Sub MakeReadOnly(mdb As String)
        Using f As New FileStream(mdb, FileMode.Open)
            ' Offset 18 of an SQLite file header is its write version. A value above 2 makes
            ' SQLite open the file only for reading.
            f.Position = 18
            f.WriteByte(3)
        End Using
    End Sub

    ''' <summary>Runs the engine with the end dialog; whether that was shown and what message boxes said.</summary>
    Private Shared Function RunTold(run As Action) As (Ended As Boolean, Said As List(Of String))
        Dim ended As Boolean
        ' The end dialog's handler records that it appeared and presses OK, so a run that reaches
        ' it is not left waiting.
        WhenShown(Of FormEndMsg)(Sub(m)
                                     ended = True
                                     Ctl(Of Button)(m, "cmdOk").PerformClick()
                                 End Sub)
        ' The list collects the text of each message box that is answered with OK while run
        ' executes.
        Dim said As List(Of String) = Answer(DialogResult.OK)
        run()
        StopWaiting()
        Return (ended, said)
    End Function

    <Fact>
    Public Sub CarryOver_AReadOnlyDatabaseOfAnyDataKindIsTold()
        For Each k In Kinds
            Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
            ' k.Db has {0} where the year folder goes. The source side uses 2022年度.
            Exec(src & String.Format(k.Db, "2022年度"), k.Row)
            ' Only the target's copy of this one kind is made read-only, so the step for that kind
            ' is the one that must fail.
            MakeReadOnly(tgt & String.Format(k.Db, "2023年度"))
            SaveAll(False)
            ' SaveAll(False) followed by k.Carry leaves set only the boxes that carry this kind.
            k.Carry()
            Dim r = RunTold(Sub() Carry(src, tgt, endDialog:=True))
            Assert.False(r.Ended, k.Db)
            ' The single message must name the read-only condition (読み取り専用). The assertion above
            ' passes k.Db so that a failure names the kind.
            Assert.Contains("読み取り専用", r.Said.Single())
        Next
    End Sub

    <Fact>
    Public Sub Restore_AReadOnlyDatabaseOfAnyDataKindIsTold()
        For Each k In Kinds
            Dim tgt As String = MakeInstall("2023年度"), db As String = tgt & String.Format(k.Db, "2023年度")
            Exec(db, k.Row)
            ' The backup name is the database path without its extension plus the stamp
            ' 202301021530 and .old. The menu's restore list shows that stamp as 2023/01/02 15:30.
            File.Copy(db, Path.ChangeExtension(db, Nothing) & "202301021530.old")
            MakeReadOnly(db)
            UseTarget(tgt)
            ' In restore mode the source and the target are the same install and year, as the next
            ' lines set them.
            geHikitugiType = genmHikitugiType.insFukugen
            gsCaption = "データの復元"
            gnSourceYear = gnCurrentYear
            gsSourceAppPath = tgt
            gsSourceDataPath = gsTargetDataPath
            ' gsToday carries the backup's stamp for this run and is cleared afterwards, so no
            ' later test sees it.
            gsToday = "202301021530"
            ' Messages stay on so that the read-only error reaches RunTold's list.
            gbCommandNoMessage = False
            Dim r = RunTold(AddressOf HikitugiFukugen)
            gsToday = ""
            Assert.False(r.Ended, k.Db)
            Assert.Contains("読み取り専用", r.Said.Single())
        Next
    End Sub

    <Fact>
    Public Sub ExecuteSql_AStatementThatFailsUndoesTheOnesBeforeIt()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        Exec(tgt & "File/LpEstIndex.mdb", "INSERT INTO EstCoverItem VALUES (1, '新項目');")
        Dim h1 As New ClassHandleDatabase, h2 As New ClassHandleDatabase
        ' The failure and the contents are checked on h2, so the statements are expected to act on
        ' the target database.
        h1.ConnectionPath = src & "File/LpEstIndex.mdb" : h1.ConnectionOpen()
        h2.ConnectionPath = tgt & "File/LpEstIndex.mdb" : h2.ConnectionOpen()
        ' The second statement repeats the key 1.
        ExecuteSQL(h1, h2, "EstCoverItem", "UPDATE EstCoverItem SET Title='変更';", "INSERT INTO EstCoverItem (CoverID, Title) VALUES (1, '重複');")
        ' The failure shows as a nonzero error number on the target handle, not as an exception.
        Assert.NotEqual(0, h2.GetLastErrNumber)
        h1.ConnectionClose() : h1.ConnectionDispose()
        h2.ConnectionClose() : h2.ConnectionDispose()
        ' The UPDATE that succeeded first is undone: the target still reads 新項目, not 変更.
        Assert.Equal("新項目", Scalar(tgt & "File/LpEstIndex.mdb", "SELECT group_concat(Title) FROM EstCoverItem"))
    End Sub

    <Fact>
    Public Sub EstimateIndex_From2019_ReadsEachEstimateFileInAWorkerTask()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        ' Each SaveData row pairs an item number (Field1) with its text (Field3). Item 6 (No.15)
        ' and item 39 (緑化建設) become EstData1 and EstData2. Item 9's 1,200円 is stored as 1200,
        ' without the comma and the currency sign.
        Exec(src & "見積.ml8", "CREATE TABLE SaveData ([ID] INTEGER, Field1 TEXT(255), Field2 TEXT(255), Field3 TEXT(255));" &
             "INSERT INTO SaveData VALUES (4, '6', '', 'No.15'), (4, '39', '', '緑化建設'), (4, '9', '', '1,200円'), (4, '999', '12', '');")
        ' The work index lists the estimate file by folder (EstPath) and by name, which is how the
        ' conversion finds it.
        Exec(src & "File/LpEstWork.mdb", "INSERT INTO EstIndex (EstCode, EstPath, EstFileName) VALUES (3, '" & src & "', '見積.ml8');")
        SaveAll(False)
        gbSaveSetting = True
        UseTarget(tgt)
        ' A 2019 source year selects the conversion that opens each listed estimate file and fills
        ' EstIndex and EstContents from it.
        gnSourceYear = 2019
        gsSourceAppPath = src
        geHikitugiType = genmHikitugiType.insHikitugi
        gbCommandNoMessage = True
        HikitugiFukugen()
        Dim w As String = tgt & "File/LpEstWork.mdb"
        ' || concatenates in SQLite, so the row must read EstData1, a space, then EstData2.
        Assert.Equal("No.15 緑化建設", Scalar(w, "SELECT EstData1 || ' ' || EstData2 FROM EstIndex WHERE EstFileName='見積.ml8'"))
        Assert.Equal("緑化建設", Scalar(w, "SELECT Data FROM EstContents WHERE [ID]=39"))
        Assert.Equal("1200", Scalar(w, "SELECT Data FROM EstContents WHERE [ID]=9"))
    End Sub

    <Fact>
    Public Sub Settings_From2010_RescaleTheCsvConvColumnWidths()
        Dim src As String = MakeSource(), tgt As String = MakeInstall("2023年度")
        File.WriteAllText(src & "CSVConv.ini", "[Val]" & vbCrLf & "WIDTH=10,20,30,60" & vbCrLf)
        SaveAll(False)
        gbSaveSetting = True
        UseTarget(tgt)
        ' A 2010 source year selects the width rescaling checked below.
        gnSourceYear = 2010
        gsSourceAppPath = src
        geHikitugiType = genmHikitugiType.insHikitugi
        gbCommandNoMessage = True
        HikitugiFukugen()
        ' Each old width is tripled (10→30, 20→60, 30→90, 60→180), two leading 0 columns are
        ' added, and the result lands in CSVConv.xml.
        Assert.Contains("<Val>0,0,30,60,90,180</Val>", File.ReadAllText(tgt & "CSVConv.xml"))
    End Sub
End Class
