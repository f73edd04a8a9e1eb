''' <summary>One test per job of 代価管理, each from the program's start (frmMain, its Load running mdlMain.Main).</summary>
Public Class JobTests
    Private ReadOnly mVal As String = Path.Combine(SetDir, "LpVal.mdb")

    <Fact>
    Public Sub StartAndOpenPassTheVersionGate()
        Using ui As New Ui
            MakeData()
            For Each d In {"2022年度", "2024年度"}
                Directory.CreateDirectory(Path.Combine(AppDir, "File", d))
                File.Copy(mVal, Path.Combine(AppDir, "File", d, "LpVal.mdb"))
            Next
            Dim old As New classHandleDatabase
            old.ConnectionPath = Path.Combine(AppDir, "File", "2022年度", "LpVal.mdb")
            old.Execute("UPDATE Version SET Ver='2022,1,0'")
            ' Three folders: the start asks; the old one is refused, the default one opens.
            ui.OnDialog(Of dlgFileOpen)(Sub(d) Pick(d, "2022年度", "2023年度"))
            Fresh()
            Dim f As frmMain = Global.EldeBex.ValMaster2023.My.MyProject.Forms.frmMain
            f.Show()
            Assert.Contains(ui.Messages, Function(m) m.Contains("LpVal.mdb (代価)") AndAlso m.Contains("バージョンが違う"))
            Assert.Equal("2023年度", gsMdbDir)
            ' 開く switches to another folder and reloads the list from it.
            ui.OnDialog(Of dlgFileOpen)(Sub(d) Pick(d, "2024年度"))
            f.mnuFileOpen_Click(Nothing, EventArgs.Empty)
            Assert.Equal("2024年度", gsMdbDir)
            Assert.EndsWith("File\2024年度", f.Text)
            Assert.Equal("機械掘削", Grid(f, "gridValList")(2, 2))
        End Using
    End Sub

    Private Shared Sub Pick(d As Form, ParamArray names() As String)
        For Each n In names
            Ctl(Of ListBox)(d, "lst").SelectedItem = n
            Ctl(Of Button)(d, "cmdOK").PerformClick()
        Next
    End Sub

    <Fact>
    Public Sub SaveCommitsTheSession()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Assert.True(EditCell(Grid(f, "gridValList"), 2, 5, "1200"))
            Assert.True(gbNeedSave)
            Assert.Equal(1000D, CDec(Saved(mVal, "SELECT ValPrice1 FROM Val150 WHERE Code='1501000000100010'")))
            f.mnuFileSave_Click(Nothing, EventArgs.Empty)
            Assert.Equal(1200D, CDec(Saved(mVal, "SELECT ValPrice1 FROM Val150 WHERE Code='1501000000100010'")))
            Assert.False(gbNeedSave)
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksAndNoRollsBack()
        Using ui As New Ui
            Dim f As frmMain = Start()
            EditCell(Grid(f, "gridValList"), 2, 5, "1200")
            ui.Answers.Enqueue(DialogResult.Cancel)
            f.Close()
            Assert.True(f.Visible)
            ui.Answers.Enqueue(DialogResult.No)
            f.mnuFileExit_Click(Nothing, EventArgs.Empty)
            Assert.All(ui.Messages, Sub(m) Assert.Contains("変更を保存しますか", m))
            Assert.Equal(2, ui.Messages.Count)
            Assert.Null(gclsDbVal)
            Assert.Equal(1000D, CDec(Saved(mVal, "SELECT ValPrice1 FROM Val150 WHERE Code='1501000000100010'")))
        End Using
    End Sub

    <Fact>
    Public Sub BrowseDownToTheUserItems()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Assert.Equal("機械掘削", Grid(f, "gridValList")(2, 2))
            Ctl(Of ComboBox)(f, "cboSuperTopValIndex").SelectedIndex = 1
            Assert.Equal("ユーザー設定", Ctl(Of ComboBox)(f, "cboTopValIndex").Text)
            Assert.Equal("ユーザー大分類", Grid(f, "gridBigValIndex")(1, 1))
            Dim list = Grid(f, "gridValList")
            Assert.Equal({"ユーザー代価A", "ユーザー代価B"}, {list(2, 2), list(3, 2)})
            Assert.Equal("23,000", list(2, 5))
            Assert.True(Ctl(Of Button)(f, "cmdIndexAdd1").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub EditPricesAndRateWithRangeChecks()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim list = Grid(f, "gridValList")
            Assert.False(EditCell(list, 2, 5, "200000000"))
            Assert.Contains("0～100,000,000の範囲で入力してください", ui.Messages)
            Assert.True(EditCell(list, 2, 6, "1234567"))
            Assert.Equal("1,234,567", list(2, 6))
            Assert.True(EditCell(list, 2, 7, "85.6"))
            Assert.False(EditCell(list, 2, 8, "ABCDEFGHIJKLMNOP"))
            Assert.Equal(1234567D, CDec(Live("SELECT ValPrice2 FROM Val150 WHERE Code='1501000000100010'")))
            Assert.Equal(85L, CLng(Live("SELECT JPer FROM Val150 WHERE Code='1501000000100010'")))
            Assert.Equal("U-001", Live("SELECT UserCode FROM Val150 WHERE Code='1501000000100010'"))
        End Using
    End Sub

    <Fact>
    Public Sub StaffMovesAnItemBetweenItsNeighbours()
        Using ui As New Ui
            Dim f As frmMain = Start(staff:=True)
            Assert.True(gbStaffMode)
            Assert.StartsWith("代価管理2023 - スタッフモード - ", f.Text)
            Dim list = Grid(f, "gridValList")
            ' 移動元指定 from the menu a right click on the item opens, then 移動実行 on the same row.
            Dim edit = DirectCast(Ctl(Of MenuStrip)(f, "mnuMain").Items("mnuEdit"), ToolStripMenuItem)
            Dim cut As ToolStripItem = edit.DropDownItems("mnuEditLineCut"), shown As Boolean
            Dim pick As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler pick.Tick,
                Sub()
                    pick.Stop()
                    shown = cut.Visible
                    cut.PerformClick()
                    DirectCast(cut.Owner, ToolStripDropDown).Close()
                End Sub
            Mouse(list, "MouseMove", MouseButtons.None, 2, 3)
            Mouse(list, "MouseUp", MouseButtons.Right, 2, 3)
            ' Shown in the menu, and back in 編集 once it closes.
            Assert.True(shown)
            Assert.Same(edit.DropDown, cut.Owner)
            f.mnuEditLinePut_Click(Nothing, EventArgs.Empty)
            Assert.True(gbNeedSave)
            ' Midway between its own code and the end of the small group: 100010 and 200000 give 150005.
            Assert.Equal("1501000000150005", list(2, 1))
            Assert.Equal(1L, CLng(Live("SELECT COUNT(*) FROM Val150s WHERE Code='1501000000150005'")))
            Assert.Equal("1501000000150005;1", Saved(Path.Combine(AppDir, "File", "LpSet.mdb"), "SELECT Code FROM PlantTable"))
        End Using
    End Sub

    <Fact>
    Public Sub StaffMenuClosesOnEscapeAndOnAnyClickAndChoosesByKeys()
        Using ui As New Ui
            Dim f As frmMain = Start(staff:=True)
            Dim list = Grid(f, "gridValList")
            Dim edit = DirectCast(Ctl(Of MenuStrip)(f, "mnuMain").Items("mnuEdit"), ToolStripMenuItem)
            Dim cut As ToolStripItem = edit.DropDownItems("mnuEditLineCut")
            Dim name = list.GetCellRect(2, 2)
            Dim first = list.PointToScreen(New Drawing.Point(name.Right - 5, name.Y + 5))
            Dim second = list.PointToScreen(New Drawing.Point(name.X + 5, name.Y + 5)) ' left of the first menu
            Dim blank = list.PointToScreen(New Drawing.Point(list.Width \ 2, list.Height - 30))
            ' A right click on the item's name and Escape; again, and a click on the grid's blank part; again, and a
            ' slow right click on the menu's first item (移動元指定); again, and Down and Enter (choosing 移動元指定). The
            ' program waits in the right click, so the hand runs on its own, the events taken by a message loop as the
            ' program's (Application.Run: where Mono would trip over a menu that kept hold of the keyboard).
            Dim hand = Process.Start("xdotool", $"mousemove {first.X} {first.Y} click 3 sleep 1 key Escape sleep 1 mousemove {second.X} {second.Y} click 3 sleep 1 mousemove {blank.X} {blank.Y} click 1 sleep 1 " &
                                     $"mousemove {first.X} {first.Y} click 3 sleep 1 mousemove {first.X + 40} {first.Y + 12} mousedown 3 sleep 0.5 mouseup 3 sleep 1 mousemove {first.X} {first.Y} click 3 sleep 1 key Down Return sleep 1")
            Dim opened As New List(Of ToolStrip), leftOpen As Integer, pump As New ApplicationContext
            Using watch As New Timer With {.Interval = 100, .Enabled = True}
                AddHandler watch.Tick,
                    Sub()
                        If TypeOf cut.Owner Is ContextMenuStrip AndAlso Not opened.Contains(cut.Owner) Then opened.Add(cut.Owner)
                        If Not hand.HasExited Then Return
                        ' Menus still open (or hidden unclosed) once the hand is done are closed here, ending the
                        ' program's wait; then the loop ends (asked on each tick: a wait loop's DoEvents may swallow it).
                        If TypeOf cut.Owner Is ContextMenuStrip Then
                            leftOpen += 1
                            DirectCast(cut.Owner, ToolStripDropDown).Show()
                            DirectCast(cut.Owner, ToolStripDropDown).Close()
                        Else
                            pump.ExitThread()
                        End If
                    End Sub
                Application.Run(pump)
            End Using
            Assert.Equal(0, leftOpen)
            Assert.Equal(4, opened.Count)
            Assert.Equal(6, edit.DropDownItems.Count)
            Assert.Same(edit.DropDown, cut.Owner)
            Assert.True(edit.DropDownItems("mnuEditLinePut").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithTwoKeywords()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim found As New List(Of String)
            ui.OnDialog(Of dlgFilter)(
                Sub(d)
                    Try
                        ' A keyword box holding only spaces counts as empty.
                        For Each w In {({"埋戻し", "AND", "  "}), ({"掘削", "AND", "人力"}), ({"タンパ", "OR", "人力"})}
                            Ctl(Of ComboBox)(d, "_cbo_0").Text = w(0)
                            Ctl(Of ComboBox)(d, "cboJoken").Text = w(1)
                            Ctl(Of ComboBox)(d, "_cbo_1").Text = w(2)
                            Ctl(Of Button)(d, "cmdFind").PerformClick()
                            found.Add(CStr(Grid(d, "grid")(1, 1)))
                        Next
                        ' A double click on the second hit (埋戻し) shows it in the main window.
                        Mouse(Grid(d, "grid"), "MouseMove", MouseButtons.None, 3, 1)
                        Raise(Grid(d, "grid"), "DoubleClick", EventArgs.Empty)
                    Finally
                        d.Close()
                    End Try
                End Sub)
            f.mnuEditFind_Click(Nothing, EventArgs.Empty)
            Assert.Equal({"一般代価 (1件)", "一般代価 (1件)", "一般代価 (2件)"}, found)
            Dim list = Grid(f, "gridValList")
            Assert.Equal("1501000000300010", list(list.Row, 1))
        End Using
    End Sub

    <Fact>
    Public Sub CompoundPricesAreCalculatedAndCleared()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim price = Function(t As String, c As String) Live("SELECT ValPrice1 FROM " & t & " WHERE Code='" & c & "'")
            Dim closeShown As Boolean
            ui.OnDialog(Of dlgCalcPrice)(Sub(d)
                closeShown = d.ClientRectangle.Contains(Ctl(Of Button)(d, "cmdClose").Bounds)
                Ctl(Of Button)(d, "cmdCalc").PerformClick()
                d.Close()
            End Sub)
            f.mnuEditCalcPrice_Click(Nothing, EventArgs.Empty)
            Assert.True(closeShown)
            ' Labour/machine from LpCri Cri, a same-table composite, a Val190 composite and a Woody price.
            Assert.Equal(1100D, CDec(price("Val150", "1501000000100010")))
            Assert.Equal(5250D, CDec(price("Val150", "1501000000300010")))
            Assert.Equal(7050D, CDec(price("Val190", "1901000000100010")))
            Assert.Equal(16395D, CDec(price("Val150", "1502000000100010")))
            Assert.Equal("1,100", Grid(f, "gridValList")(2, 5))
            ' 計算 and 削除 each leave the data to be saved, so 終了 asks.
            Assert.True(gbNeedSave)
            f.mnuFileSave_Click(Nothing, EventArgs.Empty)
            ui.OnDialog(Of dlgCalcPrice)(Sub(d)
                Ctl(Of Button)(d, "cmdDel").PerformClick()
                d.Close()
            End Sub)
            f.mnuEditCalcPrice_Click(Nothing, EventArgs.Empty)
            Assert.Equal(0L, CLng(Live("SELECT COUNT(ValPrice1) FROM Val150")))
            Assert.True(gbNeedSave)
            ' A Woody price counts in a table without linked tables too (Val190): 7,050 + 2 × 450.
            gclsDbVal.Execute("INSERT INTO Val190s (ValCode, Code, Zappi, ID, Quantity) VALUES ('1901000000100010', '13010000001', '', 2, 2)")
            ui.OnDialog(Of dlgCalcPrice)(Sub(d)
                Ctl(Of Button)(d, "cmdCalc").PerformClick()
                d.Close()
            End Sub)
            f.mnuEditCalcPrice_Click(Nothing, EventArgs.Empty)
            Assert.Equal(7950D, CDec(price("Val190", "1901000000100010")))
        End Using
    End Sub

    <Fact>
    Public Sub UserIndexAddRenameMoveDelete()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Ctl(Of ComboBox)(f, "cboSuperTopValIndex").SelectedIndex = 1
            Dim sml = Grid(f, "gridSmlValIndex")
            Dim count = Function() CLng(Live("SELECT COUNT(*) FROM Val160_Ind"))
            Ctl(Of Button)(f, "cmdIndexAdd3").PerformClick()
            ' The new small group goes in above the current one, which moves down a place.
            Assert.Equal(3L, count())
            Assert.Equal({"-", "ユーザー小分類"}, {sml(1, 3), sml(2, 3)})
            Assert.True(EditCell(sml, 1, 3, "新しい小分類"))
            Assert.Equal(10001L, CLng(Live("SELECT ID FROM Val160_Ind WHERE SmlIndex='新しい小分類'")))
            Ctl(Of Button)(f, "cmdIndexLower3").PerformClick()
            Assert.Equal(10002L, CLng(Live("SELECT ID FROM Val160_Ind WHERE SmlIndex='新しい小分類'")))
            ui.Answers.Enqueue(DialogResult.Yes)
            Ctl(Of Button)(f, "cmdIndexDelete3").PerformClick()
            Assert.Equal(2L, count())
            Assert.Equal(0L, CLng(Live("SELECT COUNT(*) FROM Val160_Ind WHERE SmlIndex='新しい小分類'")))
            ' With the big group gone the index is empty; 追加 starts it again at ID 10001.
            ui.Answers.Enqueue(DialogResult.Yes)
            Ctl(Of Button)(f, "cmdIndexDelete1").PerformClick()
            Assert.Equal(0L, count())
            ui.Messages.Clear()
            Ctl(Of Button)(f, "cmdIndexAdd1").PerformClick()
            Assert.Empty(ui.Messages)
            Assert.Equal(10001L, CLng(Live("SELECT ID FROM Val160_Ind")))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewAndPrintTheCurrentGroup()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim since As Date = Date.Now.AddSeconds(-1)
            ui.OnDialog(Of dlgPrintSet)(Sub(d) Ctl(Of Button)(d, "cmdPrint1").PerformClick())
            ui.OnDialog(Of frmPrint)(
                Sub(p)
                    p.tlbPrintAll.PerformClick()
                    p.tlbClose.PerformClick()
                End Sub)
            f.mnuFilePrint_Click(Nothing, EventArgs.Empty)
            Assert.True(Printed(since, "機械掘削"))
            Assert.True(Printed(since, "1,000")) ' the price column shows its value whole, not squeezed into a sliver
        End Using
    End Sub

    <Fact>
    Public Sub PrintB5ThenReprintWithoutPageNumbers()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim pdf As String = Nothing
            For Each numbered In {True, False}
                Dim since As Date = Date.Now
                ui.OnDialog(Of dlgPrintSet)(
                    Sub(d)
                        Ctl(Of RadioButton)(d, "optOrientationTate").Checked = True
                        Ctl(Of RadioButton)(d, "optSizeB5").Checked = True
                        Ctl(Of CheckBox)(d, "chkPage").Checked = numbered
                        Ctl(Of Button)(d, "cmdPrint0").PerformClick()
                    End Sub)
                f.mnuFilePrint_Click(Nothing, EventArgs.Empty)
                pdf = PrintedPdf(since, "機械掘削")
                Assert.NotNull(pdf)
            Next
            ' The reprint is one page of the PDF printer's B5 (JIS) (518 x 727 pt, as Mono rounds it), without the
            ' page number "1" the first print had.
            Assert.Contains("/MediaBox [0 0 517 726]", File.ReadAllText(pdf))
            Assert.Equal(2, Split(PdfText(pdf), vbFormFeed).Length)
            Assert.DoesNotContain("1", Split(PdfText(pdf), vbLf))
        End Using
    End Sub

    <Fact>
    Public Sub PrinterSetupListsInstalledPrinters()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim listed As Integer = -1
            ui.OnDialog(Of dlgPrinterSetting)(Sub(d)
                listed = Ctl(Of ComboBox)(d, "ComboBox1").Items.Count
                Ctl(Of Button)(d, "cmdOK").PerformClick()
            End Sub)
            f.mnuFilePrinter_Click(Nothing, EventArgs.Empty)
            Assert.Equal(Drawing.Printing.PrinterSettings.InstalledPrinters.Count, listed)
        End Using
    End Sub

    <Fact>
    Public Sub VersionInfoShowsTheFileVersion()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim shown As String = ""
            ui.OnDialog(Of dlgVersion)(Sub(d)
                shown = Ctl(Of Label)(d, "_lbl_0").Text & "/" & Ctl(Of Label)(d, "_lbl_1").Text
                d.Close()
            End Sub)
            f.mnuHelpVersion_Click(Nothing, EventArgs.Empty)
            ' The version is the running executable's (the test host here).
            Assert.Matches("^代価管理2023 Version [0-9.]+/for 見積ランド2023$", shown)
        End Using
    End Sub

    <Fact>
    Public Sub ReferenceHeaderShowsItsTip()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim list = Grid(f, "gridValList")
            Mouse(list, "MouseMove", MouseButtons.None, 0, 9)
            Assert.True(Ctl(Of Panel)(f, "PicTip").Visible)
            Assert.Contains("[IndB] → 大分類", Ctl(Of Label)(f, "LabelTip").Text)
        End Using
    End Sub
End Class
