''' <summary>The jobs from the program's start: name, choose the sources, combine, cancel.</summary>
Public Class WizardTests

    <Fact>
    Public Sub Name_ForbiddenCharactersBecomeFullWidthAndStep2Shows()
        Start()
        Try
            Dim g As C1.Win.C1FlexGrid.C1FlexGrid = frmCombine1.gridUsedName
            ' Start installs the older set as a folder beside 2023年度, so step 1 must list it among
            ' the names already used.
            Assert.Contains("2023年度旧版", Enumerable.Range(0, g.Rows.Count).Select(Function(r) CStr(g(r, 0))))
            ' The half-width colon is replaced in the text box itself. The wizard then moves on,
            ' showing step 2 and hiding step 1.
            ToStep2("新:1")
            Assert.Equal("新：1", frmCombine1.txtName.Text)
            Assert.True(frmCombine2.Visible)
            Assert.False(frmCombine1.Visible)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Choose_BaseFillsEverySourceAndPackageRowsFollowEachOther()
        Start()
        Try
            Dim f2 As FormCombine2 = ToStep2("選択")
            Dim g As C1.Win.C1FlexGrid.C1FlexGrid = f2.gridData
            f2.cboStandard.SelectedItem = "2023年度"
            ' Picking the base in the combo box sets every source row from 1 to 10, not just the
            ' empty ones.
            Assert.All(Enumerable.Range(1, 10), Sub(r) Assert.Equal("2023年度", CStr(g(r, 2))))
            ' the package price row (8) chosen through the grid's editor takes the package value row (3) along
            g.Select(8, 2)
            ' This goes through StartEditing, the editor and FinishEditing, so the grid's own edit
            ' path runs. The pairing of row 8 with row 3 is checked on that path, unlike the
            ' direct cell assignments in the combine tests.
            Assert.True(g.StartEditing())
            g.Editor.Text = "2023年度旧版"
            g.FinishEditing()
            Assert.Equal("2023年度旧版", CStr(g(8, 2)))
            Assert.Equal("2023年度旧版", CStr(g(3, 2)))
            ' Row 7 is not paired with row 8 and keeps the base.
            Assert.Equal("2023年度", CStr(g(7, 2)))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Combine_CopiesTheBaseAndReplacesTheChosenCategories()
        Dim sFile As String = Start()
        Try
            Dim f2 As FormCombine2 = ToStep2("結合")
            f2.cboStandard.SelectedItem = "2023年度"
            ' Rows 1, 5 and 6 stay with the base, and rows 1 and 6 are locked anyway. Every other
            ' row takes the older set.
            For Each r As Integer In {2, 3, 4, 7, 8, 9, 10}
                f2.gridData(r, 2) = "2023年度旧版"
            Next
            Dim said As List(Of String) = Answer(DialogResult.Yes, DialogResult.OK)
            f2.cmdNext.PerformClick()
            ' The first message is the confirmation and the second the closing message with
            ' 作成しました. Step 1 is then disposed, which ends the wizard.
            Assert.Equal(2, said.Count)
            Assert.Contains("作成しました", said(1))
            Assert.True(frmCombine1.IsDisposed)
            Dim d As String = sFile & "結合/"
            Assert.True(File.Exists(d & "Info2/soil.txt"))
            ' The temporary file CompactDataBase.tmp must be gone once the combine finishes.
            Assert.False(File.Exists(d & "CompactDataBase.tmp"))
            ' One query reads Price1 for three code families at once. Rows joins the three values
            ' with commas, in the order the subqueries appear.
            Assert.Equal("19000,780,350", Rows(d & "LpCri.mdb", "SELECT (SELECT Price1 FROM Cri WHERE Code='8100000001'), (SELECT Price1 FROM Cri WHERE Code='0101000001'), (SELECT Price1 FROM Cri WHERE Code='9600000001')"))
            Assert.Equal("10001,480", Rows(d & "LpCri.mdb", "SELECT PStandCode, Price FROM Cri_PackageStand"))
            Assert.Equal("2700", Rows(d & "LpCri.mdb", "SELECT Price1 FROM Cri_Base"))
            Assert.Equal("土工（旧）", Rows(d & "LpVal.mdb", "SELECT J1 FROM Special_Package"))
            Assert.Equal("6800", Rows(d & "LpVal.mdb", "SELECT ValPrice1 FROM Val190"))
            ' Rows whose Special starts with 1501 are left out. The remaining two must come out in
            ' code order.
            Assert.Equal("120000000001;190100000001", Rows(d & "LpVal.mdb", "SELECT Special FROM SpeExe WHERE Special NOT LIKE '1501%' ORDER BY Special"))
            Assert.Equal("共通仮設費（旧）", Rows(d & "LpExp.mdb", "SELECT [経費Name] FROM Expenses"))
            ' Rows returns an empty string when nothing matches, so this asserts that the
            ' LinkHikitugi table is absent from the result.
            Assert.Equal("", Rows(d & "LpCri.mdb", "SELECT name FROM sqlite_master WHERE name='LinkHikitugi'"))
            ' After renumbering, Cri_Ind must start at ID 1.
            Assert.Equal("1", Rows(d & "LpCri.mdb", "SELECT MIN(ID) FROM Cri_Ind"))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Combine_ACategoryThatFailsToCopyKeepsTheBaseRows()
        Dim sFile As String = Start()
        ' The base's Expenses has a required column that the older set's lacks, so the older rows can't go in.
        Exec(sFile & "2023年度/LpExp.mdb", "ALTER TABLE Expenses RENAME TO E0; CREATE TABLE [Expenses] ([ID] INTEGER PRIMARY KEY, [Big] INTEGER, [Mdl] INTEGER, [Sml] INTEGER," &
             "[Field1] TEXT(255), [Field2] TEXT(255), [Field3] TEXT(255), [Field4] TEXT(255), [Field5] TEXT(255), [Field6] TEXT(255), [Field7] TEXT(255)," &
             "[Name1] TEXT(255), [Name2] TEXT(255), [Name3] TEXT(255), [Name4] TEXT(255), [Line] INTEGER," &
             "[経費Name] TEXT(255), [経費ToolTip] TEXT(255), [式Name] TEXT(255), [経費環境] BIT, [Kind] INTEGER NOT NULL);" &
             "INSERT INTO Expenses SELECT *, 0 FROM E0; DROP TABLE E0;")
        ' The same for the labour index rows (Cri_Ind), which are copied on their own way.
        Exec(sFile & "2023年度/LpCri.mdb", "ALTER TABLE Cri_Ind RENAME TO I0; CREATE TABLE [Cri_Ind] ([ID] INTEGER PRIMARY KEY, [StrtCode] TEXT(20), [EndCode] TEXT(20)," &
             "[BigIndex] TEXT(255), [MdlIndex] TEXT(255), [SmlIndex] TEXT(255), [Kind] INTEGER NOT NULL); INSERT INTO Cri_Ind SELECT *, 0 FROM I0; DROP TABLE I0;")
        Try
            Dim f2 As FormCombine2 = ToStep2("経費")
            f2.cboStandard.SelectedItem = "2023年度"
            ' Rows 4 and 10 take the older set. Row 4 is labour, per the renumbering test; the
            ' assertions below tie row 10 to Expenses.
            f2.gridData(4, 2) = "2023年度旧版"
            f2.gridData(10, 2) = "2023年度旧版"
            Answer(DialogResult.Yes, DialogResult.OK)
            f2.cmdNext.PerformClick()
            ' The IDs must equal the base's exactly. The failed copy must leave the base rows and
            ' keep none of its own.
            Assert.Equal(Rows(sFile & "2023年度/LpExp.mdb", "SELECT group_concat([ID]) FROM Expenses"), Rows(sFile & "経費/LpExp.mdb", "SELECT group_concat([ID]) FROM Expenses"))
            Dim sLabour As String = "SELECT group_concat(StrtCode) FROM Cri_Ind WHERE StrtCode LIKE '81%'"
            ' Without this guard, two empty results would also compare equal and the check below
            ' would prove nothing.
            Assert.NotEqual("", Rows(sFile & "2023年度/LpCri.mdb", sLabour))
            Assert.Equal(Rows(sFile & "2023年度/LpCri.mdb", sLabour), Rows(sFile & "経費/LpCri.mdb", sLabour))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Cancel_AsksFirstThenClosesTheWizard()
        Start()
        Try
            ' Answering No keeps step 1 open. Answering Yes on the second click disposes it.
            Answer(DialogResult.No)
            frmCombine1.cmdCancel.PerformClick()
            Assert.True(frmCombine1.Visible)
            Answer(DialogResult.Yes)
            frmCombine1.cmdCancel.PerformClick()
            Assert.True(frmCombine1.IsDisposed)
        Finally
            Quit()
        End Try
        Start()
        Try
            Answer(DialogResult.Yes)
            ' Cancel from step 2 must dispose step 1 as well as step 2.
            ToStep2("中止").cmdCancel.PerformClick()
            Assert.True(frmCombine1.IsDisposed AndAlso frmCombine2.IsDisposed)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Back_OnStep2ShowsStep1Again()
        Start()
        Try
            ' Back must show step 1 again and hide step 2.
            ToStep2("戻る").cmdBack.PerformClick()
            Assert.True(frmCombine1.Visible)
            Assert.False(frmCombine2.Visible)
        Finally
            Quit()
        End Try
    End Sub
End Class
