''' <summary>One short test per job, each through the running program's own menus and forms.</summary>
Public Class JobTests
    ''' <summary>
    ''' xUnit builds a new JobTests for every Fact, so this initializer runs once per test and each
    ''' test works on the main form that Program returns at that point.
    ''' </summary>
    Private ReadOnly main As frmMain = Program()

    <Fact>
    Public Sub BrowseKindBigMiddleSmallList()
        ' The opened year's folder name shows in the main form's caption, so this checks which
        ' data set was loaded.
        Assert.Contains("2023年度", main.Text)
        Pick(frmTop.gridGroup0, "材料単価 - 積算資料")
        Pick(frmTop.gridGroup2, "生コンクリート")
        ' Column 3 of the small-index grid's current row holds the small group's name, and picking
        ' the big group is expected to select this one first.
        Assert.Equal("普通コンクリート", frmTop.gridGroup3(frmTop.gridGroup3.Row, 3))
        Assert.Contains("0102000001", Column("Code"))
    End Sub

    <Fact>
    Public Sub FilterHidesUserRows()
        Pick(frmTop.gridGroup0, "材料単価 - 積算資料")
        frmTop.chkFilter2User.CheckState = CheckState.Unchecked
        ' IndexOf plus one turns a position in Column's list into a gridList row, as throughout
        ' this class; a missing code would give -1 and so row 0.
        Dim r As Integer = Column("Code").IndexOf("010100000001") + 1
        ' With the user filter off, the user-added row stays in the grid but is hidden; turning
        ' the filter back on shows the same row again.
        Assert.False(frmTop.gridList.Rows(r).Visible)
        frmTop.chkFilter2User.CheckState = CheckState.Checked
        Assert.True(frmTop.gridList.Rows(r).Visible)
    End Sub

    <Fact>
    Public Sub AddPriceRowThroughDialog()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' The handler is registered before the menu click so that it is in place when the add
        ' command shows the dialog.
        WhenShown(Of dlgEditCri)(Sub(d)
                                     Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "grid")
                                     ' Name and price are set straight into the cells, but the
                                     ' merged 規格 cell goes through Type so that the value lands in
                                     ' the right third of the merge.
                                     g(0, 1) = "玉砂利"
                                     Type(g, 1, 3, "粗目")   ' the right third of the merged 規格 cell
                                     g(3, 1) = "5500"
                                     Click(d, "cmdOK")
                                 End Sub)
        main.mnuEditLineAdd.PerformClick()
        ' Live reads from the open database, so the new row is visible here without saving.
        Assert.Equal("5500", Live("SELECT Price1 FROM Cri WHERE cName='玉砂利'"))
        Assert.Equal("粗目", Live("SELECT cStand FROM Cri WHERE cName='玉砂利'"))
    End Sub

    <Fact>
    Public Sub EditDialogRefusesBadPrice()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = 1
        ' taken starts True so that, if the dialog never opens, Assert.False(taken) fails rather
        ' than passing by default.
        Dim said As List(Of String) = Nothing, taken As Boolean = True
        WhenShown(Of dlgEditCri)(Sub(d)
                                     ' Answer is set before the bad value is typed so that the
                                     ' refusal message is answered OK and its text is kept in
                                     ' said.
                                     said = Answer(DialogResult.OK)
                                     taken = Type(Ctl(Of C1FlexGrid)(d, "grid"), 3, 1, "-5")
                                     ' FinishEditing(True) cancels the refused edit that is still
                                     ' open, and Cancel then closes the dialog without keeping
                                     ' anything.
                                     Ctl(Of C1FlexGrid)(d, "grid").FinishEditing(True)
                                     Click(d, "cmdCancel")
                                 End Sub)
        main.mnuEditLineEdit.PerformClick()
        ' Type returns False when the grid refuses the value; the message must be the single one
        ' shown.
        Assert.False(taken)
        Assert.Equal("０以上の値を入力してください。", said.Single())
    End Sub

    <Fact>
    Public Sub DeleteMovesRowToTrash()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = Column("Code").IndexOf("989000000002") + 1
        ' OK answers the delete confirmation.
        Answer(DialogResult.OK)
        main.mnuEditLineDel.PerformClick()
        ' An empty result means the row is gone from the live Cri table; the next line finds it in
        ' the trash database's own Cri table.
        Assert.Equal("", Live("SELECT Code FROM Cri WHERE Code='989000000002'"))
        Assert.Equal("砂", gclsDbBox.ExecuteScalarStr("SELECT bName FROM Cri WHERE Code='989000000002'"))
    End Sub

    <Fact>
    Public Sub SaveCommitsAndCloseAsks()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' The row is found by its code, the column by name ("cUnit"), and editing it through the
        ' grid sets gbNeedSave.
        Assert.True(Type(frmTop.gridList, Column("Code").IndexOf("989000000001") + 1, frmTop.gridList.Cols("cUnit").Index, "袋"))
        Assert.True(gbNeedSave)
        ' Cancel on the save question must stop the close, so the main form stays visible and the
        ' question text is recorded.
        Dim said As List(Of String) = Answer(DialogResult.Cancel)
        main.Close()
        Assert.True(main.Visible)
        Assert.Contains("変更を保存しますか", said.Single())
        Answer(DialogResult.OK)
        ' Saving with OK writes the change, and Saved reads the year's LpCri.mdb file on disk
        ' rather than the live connection.
        main.mnuFileSave.PerformClick()
        Assert.Equal("袋", Saved("2023年度/LpCri.mdb", "SELECT cUnit FROM Cri WHERE Code='989000000001'"))
    End Sub

    <Fact>
    Public Sub InCellPriceEditReachesDatabase()
        Pick(frmTop.gridGroup0, "労務単価")
        ' Editing a price in row 1 of the labour list must reach the database at once, and it also
        ' stamps the row's PriceDay with the program's current gsPriceDay.
        Assert.True(Type(frmTop.gridList, 1, frmTop.gridList.Cols("Price2").Index, "20500"))
        Assert.Equal("20500", Live("SELECT Price2 FROM Cri WHERE Code='8100000001'"))
        Assert.Equal(gsPriceDay, Live("SELECT PriceDay FROM Cri WHERE Code='8100000001'"))
    End Sub

    <Fact>
    Public Sub FindTwoKeywords()
        main.mnuEditFind.PerformClick()
        ' Two keywords in two boxes must both match, so the plain cement code (…0001) is left out
        ' while the early-strength one (…0002) is found.
        Ctl(Of ComboBox)(dlgFindTemp, "cbo0").Text = "セメント"
        Ctl(Of ComboBox)(dlgFindTemp, "cbo1").Text = "早強"
        Click(dlgFindTemp, "cmdFind")
        Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(dlgFindTemp, "grid")
        Dim codes As New List(Of String)
        ' Every cell of every non-fixed result row is collected, so the test does not rely on
        ' which column holds the code.
        For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
            For c As Integer = 0 To g.Cols.Count - 1
                codes.Add(CStr(g(r, c)))
            Next
        Next
        Assert.Contains("0101000002", codes)
        Assert.DoesNotContain("0101000001", codes)
        ' A double-click on the result jumps the list to it, from another kind.
        Pick(frmTop.gridGroup0, "労務単価")
        Mouse(g, "Move", g.Rows.Count - 1, 1, MouseButtons.None) ' the result; the rows above are its headings
        Raise(g, "DoubleClick", EventArgs.Empty)
        Assert.Equal("0101000002", CStr(frmTop.gridList(frmTop.gridList.Row, "Code")))
        ' The find dialog is hidden, not closed, so that the next test's main form does not
        ' inherit an open search.
        dlgFindTemp.Hide()
    End Sub

    <Fact>
    Public Sub VersionDialogShowsTitle()
        Dim text As String = Nothing
        WhenShown(Of DialogVersion)(Sub(d)
                                        text = Ctl(Of Label)(d, "LabelName1").Text
                                        ' The dialog is closed from inside the handler, so the
                                        ' menu click returns once the title has been read.
                                        d.Close()
                                    End Sub)
        main.mnuHelpVersion.PerformClick()
        Assert.StartsWith("単価管理2023 Version", text)
    End Sub

    <Fact>
    Public Sub BulkPriceCopyByRate()
        Pick(frmTop.gridGroup0, "労務単価")
        WhenShown(Of dlgUniformly)(Sub(d)
                                       ' Index 3 of the target box is the fourth entry, and the
                                       ' assertion below reads its result from Price4.
                                       Ctl(Of ComboBox)(d, "_cboTarget_0").SelectedIndex = 3
                                       Ctl(Of ComboBox)(d, "cboRate").Text = "110"
                                       Ctl(Of CheckBox)(d, "chkTargetRoumu").Checked = True
                                       Answer(DialogResult.OK)
                                       Click(d, "cmdOK")
                                       ' If OK left the dialog open, Cancel closes it so the menu
                                       ' click can return and the test fails on its assertion
                                       ' instead of hanging.
                                       If d.Visible Then Click(d, "cmdCancel")
                                   End Sub)
        main.mnuEditUniform.PerformClick()
        ' Precision 0 rounds both sides to whole units before comparing, e.g. a Price1 of 20000
        ' must give a Price4 of 22000.
        Assert.Equal(CDbl(Live("SELECT Price1 FROM Cri WHERE Code='8101000001'")) * 1.1, CDbl(Live("SELECT Price4 FROM Cri WHERE Code='8101000001'")), 0)
    End Sub

    <Fact>
    Public Sub PriceColumnNamesSavedOnSave()
        WhenShown(Of dlgPriceName)(Sub(d)
                                       ' Row 4 of the name grid is the fourth price name: it maps
                                       ' to gsPriceName(3) and to ID 4 in the saved 地区名 table.
                                       Type(Ctl(Of C1FlexGrid)(d, "gridCriName"), 4, 1, "札幌")
                                       Click(d, "cmdOK")
                                   End Sub)
        main.mnuEditPriceName.PerformClick()
        Assert.Equal("札幌", gsPriceName(3))
        Answer(DialogResult.OK)
        main.mnuFileSave.PerformClick()
        ' The new name reaches the file only on save, so the table is read from disk after
        ' mnuFileSave.
        Assert.Equal("札幌", Saved("2023年度/LpCri.mdb", "SELECT 地区名 FROM 地区名 WHERE ID=4"))
    End Sub

    <Fact>
    Public Sub TrashRestoresRow()
        WhenShown(Of dlgGomi)(Sub(d)
                                  Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "grid")
                                  ' FindRow searches column 3 from the first non-fixed row for the
                                  ' name; the mouse press on that row selects it for cmdUndo.
                                  Mouse(g, "Down", g.FindRow("栗石", g.Rows.Fixed, 3, False), 3)
                                  Answer(DialogResult.OK)
                                  Click(d, "cmdUndo")
                                  Click(d, "cmdClose")
                              End Sub)
        main.mnuFileTrash.PerformClick()
        ' The restored row is back in the live Cri under a user code (9890…), and the trash
        ' database no longer holds it.
        Assert.Equal("栗石", Live("SELECT cName FROM Cri WHERE Code LIKE '9890%' AND cName='栗石'"))
        Assert.Equal("", gclsDbBox.ExecuteScalarStr("SELECT bName FROM Cri WHERE bName='栗石'"))
    End Sub

    <Fact>
    Public Sub TrashKeepsAndRestoresRowWithEmptyPrice()
        ' Price2 is first set to NULL with direct SQL, so the trash has to store and restore a row
        ' that has an empty price.
        gclsDbCri.Execute("UPDATE Cri SET Price2=NULL WHERE Code='989000000002'")
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = Column("Code").IndexOf("989000000002") + 1
        Answer(DialogResult.OK)
        main.mnuEditLineDel.PerformClick()
        Assert.Equal("砂", gclsDbBox.ExecuteScalarStr("SELECT bName FROM Cri WHERE Code='989000000002'"))
        WhenShown(Of dlgGomi)(Sub(d)
                                  Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "grid")
                                  ' Here the row is found by code in column 1, because it is the
                                  ' code that this test follows through the trash.
                                  Mouse(g, "Down", g.FindRow("989000000002", g.Rows.Fixed, 1, False), 3)
                                  Answer(DialogResult.OK)
                                  Click(d, "cmdUndo")
                                  Click(d, "cmdClose")
                              End Sub)
        main.mnuFileTrash.PerformClick()
        Assert.Equal("砂", Live("SELECT cName FROM Cri WHERE Code='989000000002'"))
    End Sub

    <Fact>
    Public Sub UserIndexAdd()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim n As Integer = frmTop.gridGroup3.Rows.Count
        ' User small indexes have IDs from 60001 up to, but not including, 60100; counting them
        ' before and after shows exactly one was added.
        Dim m As Integer = CInt(Live("SELECT COUNT(*) FROM Cri_Ind WHERE [ID]>=60001 AND [ID]<60100"))
        frmTop._cmdIndexAdd_3.PerformClick()
        ' The small-index grid must gain one row together with the one database row.
        Assert.Equal(n + 1, frmTop.gridGroup3.Rows.Count)
        Assert.Equal(CStr(m + 1), Live("SELECT COUNT(*) FROM Cri_Ind WHERE [ID]>=60001 AND [ID]<60100"))
    End Sub

    <Fact>
    Public Sub PrintWritesTheListedPrices()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' This name is far too long for one printed row; the last assertion checks that its
        ' wrapped tail is not printed.
        Assert.True(Type(frmTop.gridList, 1, frmTop.gridList.Cols("cName").Index, "再生クラッシャーラン砂利混合骨材（粒度調整済み）道路舗装用路盤材料・歩道及び駐車場の基層用、公園園路及び広場の下層路盤用"))
        For i As Integer = 10 To 69     ' rows enough for three pages
            ' Codes 989000000010 to 989000000069 (i is always two digits) add 60 rows with Index
            ' equal to i, enough for the three pages checked below.
            gclsDbCri.Execute("INSERT INTO Cri (Code, cName, [Index]) VALUES (?, ?, ?)", "9890000000" & i, "砂" & i, i)
        Next
        ' since marks the start of this print, less a second, so that PrintedPdf can pick the file
        ' written by this test.
        Dim since As Date = Now.AddSeconds(-1)
        WhenShown(Of dlgPrintSet)(Sub(d)
                                      Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "gridPrice")
                                      For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
                                          ' Ticking column 0 on every non-fixed row selects every
                                          ' price kind, so the tenth price is printed too.
                                          g.SetCellCheck(r, 0, CheckEnum.Checked)
                                      Next
                                      Click(d, "cmdPrint0")
                                  End Sub)
        main.mnuFilePrint.PerformClick()
        Dim text As String = PdfText(PrintedPdf(since, "細目"))
        ' The group's title row: one cell spanning the row from the hidden (zero-width) HC column.
        Assert.Contains("ユーザー小分類", text)
        ' The default landscape A4: each of the three pages upright and whole, out to the tenth price.
        Assert.Equal(3, Split(text, vbFormFeed).Count(Function(p) p.Contains("単価10")))
        ' The long name is kept to its 15pt row: its lines below the row are not printed over the next row.
        Assert.DoesNotContain("下層路盤用", text)
    End Sub

    <Fact>
    Public Sub PrintPreviewOpensOnScreen()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' Both handlers are set before the menu click: the print dialog starts the preview with
        ' cmdPrint1, and the preview closes itself once shown.
        WhenShown(Of formPrint)(Sub(p) p.Close())
        WhenShown(Of dlgPrintSet)(Sub(d) Click(d, "cmdPrint1"))
        main.mnuFilePrint.PerformClick()
        ' The preview, centred on the print dialog, keeps its toolbar on the screen.
        Assert.True(frmPrint.Left >= 0 AndAlso frmPrint.Top >= 0, frmPrint.Location.ToString())
    End Sub

    <Fact>
    Public Sub EditWoodAndWoodSubRows()
        Pick(frmTop.gridGroup0, "樹木単価 - 積算資料")
        ' The row is chosen by its code in the wood list before the edit dialog opens on it.
        frmTop.gridList.Row = Column("Code").IndexOf("12010000001") + 1
        WhenShown(Of dlgEditWood)(Sub(d)
                                      ' Row 2, column 1 of the dialog grid is the standard text,
                                      ' which is saved to Woody.cStand.
                                      Type(Ctl(Of C1FlexGrid)(d, "grid"), 2, 1, "H3.0 C0.15 W0.9")
                                      Click(d, "cmdOK")
                                  End Sub)
        main.mnuEditLineEdit.PerformClick()
        Assert.Equal("H3.0 C0.15 W0.9", Live("SELECT cStand FROM Woody WHERE Code='12010000001'"))
        ' The empty boxes were saved as 00000; they open empty again (0 is refused).
        Dim c As String = Nothing
        WhenShown(Of dlgEditWood)(Sub(d)
                                      ' _txtBasic_1 is one of the boxes left empty on the first
                                      ' save; reopening must show it empty, not as zero.
                                      c = Ctl(Of TextBox)(d, "_txtBasic_1").Text
                                      Click(d, "cmdCancel")
                                  End Sub)
        main.mnuEditLineEdit.PerformClick()
        Assert.Equal("", c)
        Pick(frmTop.gridGroup0, "規格樹木")
        frmTop.gridList.Row = Column("Code").IndexOf("30000010001") + 1
        WhenShown(Of dlgEditWoodSub)(Sub(d)
                                         ' The sub-row dialog writes its standard to the WoodySub
                                         ' table, not to Woody.
                                         Type(Ctl(Of C1FlexGrid)(d, "grid"), 2, 1, "H3.0 株立")
                                         Click(d, "cmdOK")
                                     End Sub)
        main.mnuEditLineEdit.PerformClick()
        Assert.Equal("H3.0 株立", Live("SELECT cStand FROM WoodySub WHERE Code='30000010001'"))
    End Sub

    <Fact>
    Public Sub CopyAndPasteRow()
        Pick(frmTop.gridGroup0, "その他の単価")
        frmTop.gridList.Row = 1
        ' Copy and paste on the same row leaves two rows with this name in Cri.
        main.mnuEditLineCopy.PerformClick()
        main.mnuEditLinePut.PerformClick()
        Assert.Equal("2", Live("SELECT COUNT(*) FROM Cri WHERE cName='トラック運搬'"))
    End Sub

    <Fact>
    Public Sub CutAndPasteRenamesPlantCode()
        Pick(frmTop.gridGroup0, "材料単価 - 積算資料")
        Pick(frmTop.gridGroup2, "生コンクリート")
        ' Row 1 of the ready-mixed concrete list is copied and pasted at the end of the cement
        ' list to make a fresh code.
        frmTop.gridList.Row = 1
        main.mnuEditLineCopy.PerformClick()
        Pick(frmTop.gridGroup2, "セメント")
        frmTop.gridList.Row = frmTop.gridList.Rows.Count - 1
        Dim before As List(Of String) = Column("Code")
        main.mnuEditLinePut.PerformClick()
        ' A plant breakdown names the pasted copy, which is then cut and pasted among the ready-mixed concrete.
        Dim code As String = Column("Code").Except(before).Single()
        ' A PlantTable row naming the new code with the ";1" suffix is written straight into
        ' LpVal.mdb, so the cut and paste must rename it.
        Exec(Path.Combine(DataDir, "2023年度", "LpVal.mdb"), "INSERT INTO PlantTable (ID, Code) VALUES (99, '" & code & ";1')")
        frmTop.gridList.Row = Column("Code").IndexOf(code) + 1
        ' Cut is only offered in staff mode, so staff mode is on just around the cut and the
        ' following paste.
        gbStaffMode = True
        main.mnuEditLineCut.PerformClick()
        Pick(frmTop.gridGroup2, "生コンクリート")
        frmTop.gridList.Row = frmTop.gridList.Rows.Count - 1
        before = Column("Code")
        main.mnuEditLinePut.PerformClick()
        gbStaffMode = False
        ' The code that was pasted is the one new code in the ready-mixed list, and the plant row
        ' must now name it with ";1".
        code = Column("Code").Except(before).Single()
        Pick(frmTop.gridGroup2, "セメント")
        Answer(DialogResult.OK)
        main.mnuFileSave.PerformClick()
        Assert.Equal(code & ";1", Saved("2023年度/LpVal.mdb", "SELECT Code FROM PlantTable WHERE ID=99"))
    End Sub

    <Fact>
    Public Sub OpenOtherYearSet()
        ' Each of the three databases is copied into two new year folders, so both years appear as
        ' complete sets to open.
        For Each f As String In {"LpCri", "LpVal", "LpBox"}
            For Each y As String In {"2024年度", "2019年度"}
                Directory.CreateDirectory(Path.Combine(DataDir, y))
                File.Copy(Path.Combine(DataDir, "2023年度", f & ".mdb"), Path.Combine(DataDir, y, f & ".mdb"), True)
            Next
        Next
        ' A year of another version is refused, and the dialog stays open for another choice.
        Exec(Path.Combine(DataDir, "2019年度", "LpCri.mdb"), "UPDATE Version SET Ver='2019,1,0'")
        Dim said As List(Of String) = Nothing
        WhenShown(Of dlgFileOpen)(Sub(d)
                                      Ctl(Of ListBox)(d, "lst").SelectedItem = "2019年度"
                                      ' The answer taken here is the version warning for the 2019
                                      ' set, whose Version row was changed just above.
                                      said = Answer(DialogResult.OK)
                                      Click(d, "cmdOK")
                                      ' The second handler is registered only from inside the
                                      ' first, so it handles the next showing of dlgFileOpen,
                                      ' after the refused choice.
                                      WhenShown(Of dlgFileOpen)(Sub(d2)
                                                                    Ctl(Of ListBox)(d2, "lst").SelectedItem = "2024年度"
                                                                    Click(d2, "cmdOK")
                                                                End Sub)
                                  End Sub)
        main.mnuFileOpen.PerformClick()
        Assert.Contains("バージョンが違う", said.Single())
        ' Success is shown both by the chosen folder and by the Cri connection's file path.
        Assert.Equal("2024年度", gsMdbDir)
        Assert.EndsWith("2024年度\LpCri.mdb", gclsDbCri.ConnectionPath)
    End Sub

    <Fact>
    Public Sub RenumberIndexInStaffMode()
        gbStaffMode = True
        Dim countShown As Boolean
        WhenShown(Of dlgRowNumber)(Sub(d)
                                       ' The count label must lie wholly inside the dialog's
                                       ' client area, not be cut off by its edges.
                                       countShown = d.ClientRectangle.Contains(Ctl(Of Label)(d, "lbl").Bounds)
                                       Click(d, "cmdOK")
                                   End Sub)
        main.mnuEditRowNumber.PerformClick()
        gbStaffMode = False
        Assert.True(countShown)
        ' After renumbering, the first standard row of this range gets Index 1.
        Assert.Equal("1", Live("SELECT [Index] FROM Cri WHERE Code='0101010001'"))
        ' Cri is read in key order: the user row 010100000001 comes first in its range.
        Assert.Equal("1", Live("SELECT [Index] FROM Cri WHERE Code='010100000001'"))
    End Sub

    <Fact>
    Public Sub RenumberReachesRowsAddedLater()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' Row 1 of both the small index and the list is selected, so the new row is added at the
        ' top of the first user group.
        frmTop.gridGroup3.Row = 1
        frmTop.gridList.Row = 1
        Dim before As List(Of String) = Column("Code")
        WhenShown(Of dlgEditCri)(Sub(d) Click(d, "cmdOK"))
        main.mnuEditLineAdd.PerformClick()
        Dim code As String = Column("Code").Except(before).Single()
        gbStaffMode = True
        WhenShown(Of dlgRowNumber)(Sub(d) Click(d, "cmdOK"))
        main.mnuEditRowNumber.PerformClick()
        gbStaffMode = False
        ' Added at the top, numbered by its place among the range's codes.
        Assert.Equal(CStr(before.Where(Function(c) c <> "" AndAlso String.CompareOrdinal(c, code) < 0).Count() + 1), Live("SELECT [Index] FROM Cri WHERE Code='" & code & "'"))
    End Sub

    <Fact>
    Public Sub IndexKindLabel()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' The 機械 kind item is found by name under the first item of the user-index popup, and its
        ' Tag gives the stored value.
        Dim kikai As ToolStripItem = DirectCast(main.MenuPopEditUserIndex.DropDownItems(0), ToolStripMenuItem).DropDownItems("MenuPopEditUserIndexKindKikai")
        RightClick(frmTop.gridGroup3, 1, 1, AddressOf kikai.PerformClick)
        ' The kind is kept in Cri_Memo as "KIND" followed by the item's Tag, keyed by the code in
        ' cell (1,1) of the small-index grid.
        Assert.Equal("KIND" & kikai.Tag.ToString(), Live("SELECT MemoLand FROM Cri_Memo WHERE Code='" & CStr(frmTop.gridGroup3(1, 1)) & "'"))
        ' Setting the kind marks the data as changed, so closing must ask whether to save; Cancel
        ' keeps the form open.
        Dim said As List(Of String) = Answer(DialogResult.Cancel)
        main.Close()
        Assert.Contains("変更を保存しますか", said.Single())
    End Sub

    <Fact>
    Public Sub WoodSettingNames()
        Dim shown As String = Nothing
        ' The handler for the settings dialog is registered first, because that dialog is opened
        ' from within the wood dialog by cmdUserSetting.
        WhenShown(Of dlgEditWoodUser)(Sub(d)
                                          shown = Ctl(Of TextBox)(d, "txtBunrui9").Text
                                          Ctl(Of TextBox)(d, "txtBunrui35").Text = "実の色"
                                          Click(d, "cmdOK")
                                      End Sub)
        Pick(frmTop.gridGroup0, "樹木単価 - 積算資料")
        frmTop.gridList.Row = 1
        WhenShown(Of dlgEditWood)(Sub(d)
                                      ' The settings button sits on the second tab, which is
                                      ' selected first.
                                      d.Controls.OfType(Of TabControl)().Single().SelectedIndex = 1
                                      Click(d, "cmdUserSetting")
                                      Click(d, "cmdCancel")
                                  End Sub)
        main.mnuEditLineEdit.PerformClick()
        ' The name typed into txtBunrui35 is stored in the set database's Environ table under this
        ' ID.
        Assert.Equal("実の色", gclsDbSet.ExecuteScalarStr("SELECT SetName FROM Environ WHERE [ID]=101009"))
        ' Group 2's first name, read by position: each group needs its nine rows.
        Assert.Equal("選択2-1", shown)
    End Sub

    <Fact>
    Public Sub UserIndexDelete()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        ' The group is picked by its name in column 3 of the small-index grid.
        Pick(frmTop.gridGroup3, "ユーザー小分類2", 3)
        Answer(DialogResult.OK)
        ' OK answers the confirmation, and the deleted group must disappear from Cri_Ind.
        frmTop._cmdIndexDelete_3.PerformClick()
        Assert.Equal("", Live("SELECT SmlIndex FROM Cri_Ind WHERE SmlIndex='ユーザー小分類2'"))
    End Sub

    <Fact>
    Public Sub ImportPricesFromOtherLpCri()
        ' The other LpCri is a copy of this year's file, with one labour price changed so that the
        ' import can be traced.
        Dim src As String = Path.Combine(DataDir, "old", "LpCri.mdb")
        Directory.CreateDirectory(Path.GetDirectoryName(src))
        File.Copy(Path.Combine(DataDir, "2023年度", "LpCri.mdb"), src, True)
        Exec(src, "UPDATE Cri SET Price1=12345 WHERE Code='8101000001'")
        Using ui As New Ui
            ui.OnDialog(Of dlgImport)(Sub(d)
                                          AnswerFileDialog(src)
                                          Click(d, "cmdReference")
                                          ' Index 1 of the fifth source box sends a source price
                                          ' into Price5, where the changed value must land.
                                          Ctl(Of ComboBox)(d, "cboSource4").SelectedIndex = 1
                                          ui.Answers.Enqueue(DialogResult.Yes)
                                          Click(d, "cmdOK")
                                      End Sub)
            main.mnuEditImport.PerformClick()
        End Using
        Assert.Equal("12345", Live("SELECT Price5 FROM Cri WHERE Code='8101000001'"))
    End Sub

    <Fact>
    Public Sub PrinterSetupListsThePrinters()
        Dim listed As String = Nothing
        WhenShown(Of dlgPrinterSetting)(Sub(d)
                                            Dim c As ComboBox = Ctl(Of ComboBox)(d, "cboPrinter")
                                            ' The names of all listed printers are joined and
                                            ' followed by the selected one, so "PDF/PDF" means a
                                            ' single printer, PDF, which is also selected.
                                            listed = String.Join(",", c.Items.Cast(Of String)()) & "/" & c.Text
                                            Click(d, "cmdOK")
                                        End Sub)
        main.mnuFilePrinter.PerformClick()
        Assert.Equal("PDF/PDF", listed)
    End Sub

    <Fact>
    Public Sub CopyToOtherIndexStartsAtCurrentKind()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = Column("Code").IndexOf("989000000001") + 1
        Dim kind As Object = Nothing
        WhenShown(Of dlgCriIndex)(Sub(d)
                                      Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "gridGroup0")
                                      ' UserData of the kind grid's current row shows the kind
                                      ' selected when the dialog opened, before another kind is
                                      ' picked.
                                      kind = g.Rows(g.Row).UserData
                                      Pick(g, "その他の単価")
                                      Click(d, "cmdOK")
                                  End Sub)
        main.mnuEditCopyOtherIndex.PerformClick()
        Assert.Equal(CObj(genumCriKind.eUser), kind)
        ' The copy keeps the name and gets a code in the other kind's range (970000…).
        Assert.Equal("砂利", Live("SELECT cName FROM Cri WHERE Code LIKE '970000%' AND cName='砂利'"))
    End Sub

    <Fact>
    Public Sub MoveToOtherIndex()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = Column("Code").IndexOf("989000000001") + 1
        WhenShown(Of dlgCriIndex)(Sub(d)
                                      ' Moving to another user group removes the old code and
                                      ' gives the row a code in that group's range (98900010…).
                                      Pick(Ctl(Of C1FlexGrid)(d, "gridGroup3"), "ユーザー小分類2", 3)
                                      Click(d, "cmdOK")
                                  End Sub)
        main.mnuEditMoveOtherIndex.PerformClick()
        Assert.Equal("", Live("SELECT cName FROM Cri WHERE Code='989000000001'"))
        Assert.Equal("砂利", Live("SELECT cName FROM Cri WHERE Code LIKE '98900010%'"))
    End Sub

    <Fact>
    Public Sub CsvExportWritesUserPricesAndCloses()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridGroup3.Row = 1
        Dim csv As String = Path.Combine(DataDir, "user.csv")
        Using ui As New Ui
            AnswerFileDialog(csv)
            ui.Answers.Enqueue(DialogResult.No)
            ui.OnDialog(Of dlgPrintSet)(Sub(d) Click(d, "cmdSaveCSV"))
            main.mnuFilePrint.PerformClick()
        End Using
        ' After export, the main form must be enabled again, not left disabled by the print
        ' dialog.
        Assert.True(main.Enabled)
        ' The file has quoted fields, name then standard, for the group's first row.
        Assert.Contains("""砂利"",""再生 RC-40""", File.ReadAllText(csv))
    End Sub
    <Fact>
    Public Sub CsvExportToALockedFileSaysNotSaved()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridGroup3.Row = 1
        Dim csv As String = Path.Combine(DataDir, "user.csv")
        ' FileShare.None holds the file for the whole Using block, so the program's write fails
        ' while the message is checked.
        Using lk As New FileStream(csv, FileMode.Create, FileAccess.ReadWrite, FileShare.None), ui As New Ui
            AnswerFileDialog(csv)
            ui.OnDialog(Of dlgPrintSet)(Sub(d) Click(d, "cmdSaveCSV"))
            main.mnuFilePrint.PerformClick()
            Assert.Contains("ファイルを保存できませんでした", ui.Messages.Last())
        End Using
        ' Even after the failed save, the main form must be enabled again.
        Assert.True(main.Enabled)
    End Sub
    <Fact>
    Public Sub CsvExportToAFullDiskSaysNotSaved()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridGroup3.Row = 1
        ' A small file system filled up: the CSV file is made, and every line written to it fails.
        Dim full As String = Path.Combine(DataDir, "full")
        Directory.CreateDirectory(full)
        ' A 64 KB tmpfs mounted on the folder gives a file system that can be filled at will.
        Process.Start("mount", "-t tmpfs -o size=64k tmpfs """ & full & """").WaitForExit()
        Try
            ' Sixteen 4 KB blocks fill the 64 KB mount, so the CSV can be created but no line
            ' written to it fits.
            Process.Start("dd", "if=/dev/zero of=""" & Path.Combine(full, "filler") & """ bs=4k count=16").WaitForExit()
            Using ui As New Ui
                AnswerFileDialog(Path.Combine(full, "user.csv"))
                ui.OnDialog(Of dlgPrintSet)(Sub(d) Click(d, "cmdSaveCSV"))
                main.mnuFilePrint.PerformClick()
                Assert.Contains("ファイルを保存できませんでした", ui.Messages.Last())
            End Using
        Finally
            ' Unmounting in Finally frees the folder even when an assertion above fails.
            Process.Start("umount", """" & full & """").WaitForExit()
        End Try
        Assert.True(main.Enabled)
    End Sub
    <Fact>
    Public Sub UserIndexRename()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridGroup3.Row = 1
        ' The edit button starts editing the current small-index row, so its editor can take the
        ' new name.
        frmTop._cmdIndexEdit_3.PerformClick()
        frmTop.gridGroup3.Editor.Text = "舗装材"
        Assert.True(frmTop.gridGroup3.FinishEditing())
        ' ID 60001 is the first user small index, the row selected above.
        Assert.Equal("舗装材", Live("SELECT SmlIndex FROM Cri_Ind WHERE [ID]=60001"))
    End Sub

    <Fact>
    Public Sub ListPopupShowsEditItemsAndRunsThem()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim g As C1FlexGrid = frmTop.gridList
        Dim shown As Boolean
        ' The action runs while the popup is open: it records whether Copy is shown, runs it, then
        ' closes the popup that owns the item.
        RightClick(g, 1, g.Cols("cName").Index, Sub()
                                                      shown = main.mnuEditLineCopy.Visible
                                                      main.mnuEditLineCopy.PerformClick()
                                                      DirectCast(main.mnuEditLineCopy.Owner, ToolStripDropDown).Close()
                                                  End Sub)
        Assert.True(shown)
        ' After Copy, the Paste item's text names the copied row.
        Assert.Contains(CStr(g(1, "cName")), main.mnuEditLinePut.Text)
        ' Seventeen items under the Edit menu show that the popup's items went back to it when the
        ' popup closed.
        Assert.Equal(17, main.mnuEdit.DropDownItems.Count)
    End Sub

    <Fact>
    Public Sub ListPopupClosesOnEscapeClickOutsideAndRightClickOnItem()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim g As C1FlexGrid = frmTop.gridList
        ' The real pointer and keys are sent with xdotool, so the main form must be the active
        ' window first.
        main.Activate()
        ' The menu opens down and right of the right click, near the right edge of row 1's name; the click outside
        ' is a right click on row 2's name, left of the menu, which without the grab opened a second menu. A right
        ' click on an item hid the menu unclosed; Down and Enter did nothing (four Downs reach 行コピー: 行切り取り shows
        ' in staff mode only).
        Dim r1 As Drawing.Rectangle = g.RectangleToScreen(g.GetCellRect(1, g.Cols("cName").Index))
        Dim r2 As Drawing.Rectangle = g.RectangleToScreen(g.GetCellRect(2, g.Cols("cName").Index))
        ' Four ways of closing are tried in turn on the same popup: Escape, a right click on row
        ' 2, a right click on an item, and keys that run 行コピー.
        For Each closer As Action In {Sub() Xdo("key Escape"), Sub() Xdo($"mousemove {r2.X + 3} {r2.Y + 3} click 3"),
                                      Sub() Xdo($"mousemove {At(main.mnuEditLineCopy)} click 3"), Sub() Xdo("key Down Down Down Down Return")}
            ' The popup is opened by a right click 5 pixels inside the right edge of row 1's name
            ' cell, and must close with the Edit menu intact after each closer.
            Assert.True(Closes($"mousemove {r1.Right - 5} {r1.Y + 3} click 3", main.mnuEditLineAdd, closer))
            Assert.Equal(17, main.mnuEdit.DropDownItems.Count)
        Next
        ' The last closer ran 行コピー by keys, so Paste names row 1's item.
        Assert.Contains(CStr(g(1, "cName")), main.mnuEditLinePut.Text)
    End Sub

    <Fact>
    Public Sub IndexPopupClosesOnEscapeAndClickOutside()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        main.Activate()
        Dim kind As ToolStripMenuItem = main.MenuPopEditUserIndexKind
        Dim r As Drawing.Rectangle = frmTop.gridGroup3.RectangleToScreen(frmTop.gridGroup3.GetCellRect(1, 3))
        ' Cell (1,2) of the list lies outside the index popup, and a right click there is the
        ' outside click.
        Dim list As Drawing.Rectangle = frmTop.gridList.RectangleToScreen(frmTop.gridList.GetCellRect(1, 2))
        ' Closed by Escape and by a right click on the list (which opened the list's menu over it), then the same with its
        ' submenu open (the pointer on 目次に科目を設定), whose item a click still chooses.
        Dim outside As String = $"mousemove {list.X + 3} {list.Y + 3} click 3"
        ' The first pair closes the popup itself, the next pair does so with the kind submenu
        ' open, and the last closer picks 樹木 from the submenu.
        For Each closer As Action In {Sub() Xdo("key Escape"), Sub() Xdo(outside),
                                      Sub() Xdo($"mousemove {At(kind)} sleep 1 key Escape"), Sub() Xdo($"mousemove {At(kind)} sleep 1 {outside}"),
                                      Sub()
                                          Xdo($"mousemove {At(kind)}")
                                          Xdo($"mousemove {At(kind.DropDownItems("MenuPopEditUserIndexKindWood"))} click 1")
                                      End Sub}
            Assert.True(Closes($"mousemove {r.X + 3} {r.Y + 3} click 3", kind, closer))
        Next
        ' Only the last closer chooses an item, so row 1's kind must read 樹木 afterwards.
        Assert.Equal("樹木", frmTop.gridGroup3(1, 4))
    End Sub

    ''' <summary>
    ''' Opens a right-click menu (item's) with the real pointer and works closer on it while the program waits on it: True
    ''' when the menu was open and closer closed it, ending the wait, and no strip holds Mono's keyboard (its message loop
    ''' reads that strip at every mouse press: a disposed menu there threw and ended the program). A wait still on 4 s after
    ''' (the menu open, hidden unclosed, or a second one opened) is ended by closing the menu, so a test fails, not hangs.
    ''' </summary>
    Private Function Closes(open As String, item As ToolStripItem, closer As Action) As Boolean
        Dim opened, leftOpen As Boolean
        ' act runs the closer one second after the opening click, and watch ends a wait that is
        ' still going on after four seconds.
        Dim act As New Timer With {.Interval = 1000}, watch As New Timer With {.Interval = 4000}
        AddHandler act.Tick, Sub()
                                 act.Stop()
                                 ' The item counts as open only when a context menu strip owns it
                                 ' and that strip is visible.
                                 opened = TypeOf item.Owner Is ContextMenuStrip AndAlso item.Owner.Visible
                                 closer()
                             End Sub
        AddHandler watch.Tick, Sub()
                                   leftOpen = True
                                   ' The menu is shown before it is closed so that Close also acts
                                   ' on a menu left hidden but not closed.
                                   item.Owner.Visible = True
                                   DirectCast(item.Owner, ToolStripDropDown).Close()
                               End Sub
        act.Start() : watch.Start()
        Xdo(open)
        ' Both timers are disposed here so that neither can fire during a later test.
        act.Dispose() : watch.Dispose()
        ' KeyboardCapture is a non-public static property of Application, and it must read Nothing
        ' once the menu is gone.
        Return opened AndAlso Not leftOpen AndAlso GetType(Application).GetProperty("KeyboardCapture", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing) Is Nothing
    End Function

    ''' <summary>An item of an open menu as a place for xdotool ("x y" on the screen).</summary>
    Private Function At(item As ToolStripItem) As String
        ' The point is 30 pixels in from the item's left edge and halfway down it, e.g. bounds Y
        ' 20 and height 22 give y 31, turned into screen coordinates through the owning menu.
        Dim p As Drawing.Point = item.Owner.PointToScreen(New Drawing.Point(item.Bounds.X + 30, item.Bounds.Y + item.Bounds.Height \ 2))
        Return $"{p.X} {p.Y}"
    End Function

    <Fact>
    Public Sub EnterOnIndexGridSkipsHiddenSmallToList()
        Pick(frmTop.gridGroup0, "労務単価")
        ' In the labour kind the small-index grid is hidden, so Enter on the big-index grid must
        ' move the focus straight to the list.
        Raise(frmTop.gridGroup2, "KeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Same(frmTop.gridList, frmTop.ActiveControl)
    End Sub

    <Fact>
    Public Sub ListEditCommitsBeforeKindChange()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim g As C1FlexGrid = frmTop.gridList
        ' Selecting the cell first lets StartEditing open the editor on this row's unit.
        g.Select(Column("Code").IndexOf("989000000001") + 1, g.Cols("cUnit").Index)
        g.StartEditing()
        g.Editor.Text = "kg"
        ' The user's click on the kind grid: it takes the focus, then changes the row.
        frmTop.gridGroup0.Focus()
        Pick(frmTop.gridGroup0, "労務単価")
        Assert.Equal("kg", Live("SELECT cUnit FROM Cri WHERE Code='989000000001'"))
        ' The list now shows labour prices, so the edited unit is in the database but not among
        ' the shown cells.
        Assert.DoesNotContain("kg", Column("cUnit"))
    End Sub
    <Fact>
    Public Sub PrintDialogDrawsThePriceBoxes()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim shot As Drawing.Bitmap = Nothing, colW As Integer, rowH As Integer
        WhenShown(Of dlgPrintSet)(Sub(d)
                                      Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "gridPrice")
                                      ' Column 0's width and row 0's shown height set the area
                                      ' sampled below.
                                      colW = g.Cols(0).Width : rowH = g.Rows(0).HeightDisplay
                                      shot = New Drawing.Bitmap(g.ClientSize.Width, g.ClientSize.Height)
                                      Using gr As Drawing.Graphics = Drawing.Graphics.FromImage(shot)
                                          ' Raising Paint with a Graphics on the bitmap draws the
                                          ' grid into it without taking a screen shot.
                                          Raise(g, "Paint", New PaintEventArgs(gr, g.ClientRectangle))
                                      End Using
                                      Click(d, "cmdCancel")
                                  End Sub)
        main.mnuFilePrint.PerformClick()
        ' The first price kind's box is drawn inside its 20-pixel column (no tree indent: no row is a node).
        Dim colors As New HashSet(Of Integer)
        ' The sample keeps away from the cell borders: with a 20-pixel column x runs from 1 to 16,
        ' and y from 2 to three pixels above the row's bottom.
        For x As Integer = 1 To colW - 4
            For y As Integer = 2 To rowH - 3
                colors.Add(shot.GetPixel(x, y).ToArgb())
            Next
        Next
        ' A single colour would mean an empty cell; more than one shows that the check box was
        ' drawn.
        Assert.True(colors.Count > 1)
    End Sub

    <Fact>
    Public Sub PrefPricePrintPreviewShowsPrices()
        Pick(frmTop.gridGroup0, "県単価")
        WhenShown(Of formPrint)(Sub(p) p.Close())
        WhenShown(Of dlgPrintSet)(Sub(d)
                                      Click(d, "cmdPrint1")
                                      ' If the dialog is still open after the preview, Cancel
                                      ' closes it so that the menu click returns.
                                      If d.Visible Then Click(d, "cmdCancel")
                                  End Sub)
        main.mnuFilePrint.PerformClick()
        ' Rows: the header, the group 東京都 / 土木資材 / 骨材, then 再生砕石 with its first price.
        Dim rt As C1.C1Preview.RenderTable = CType(frmPrint.doc.Body.Children.First(), C1.C1Preview.RenderTable)
        ' Cells(2,4) is the third row, the first price line, and the price is shown with a
        ' thousands separator.
        Assert.Equal("2,900", rt.Cells(2, 4).Text)
    End Sub
End Class
