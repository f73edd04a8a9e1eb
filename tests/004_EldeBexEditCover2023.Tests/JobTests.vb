''' <summary>One test per job of 表紙編集, each from the program's start (DialogSplash, its Load running mdlMain.Main).</summary>
Public Class JobTests

    <Fact>
    Public Sub StartLoadsTheChosenStyle()
        Using ui As New Ui
            Start(ui)
            ' The style chosen at the start puts 12 items on the paper.
            Assert.Equal(12, Items().Length)
            Assert.Equal("表紙 ｽﾀｲﾙ1 横", dlgStyle.StyleShortName)
            ' Item 2 shows a company name from the sample data.
            Assert.Contains("株式会社サンプル建設", Item(2).Data)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub StyleNameIsRenamedAndCutAt25()
        Using ui As New Ui
            ' Before the style loads, row 2's name cell in the style dialog is set to 30 名
            ' followed by two spaces.
            Start(ui, before:=Sub(d) EditCell(Ctl(Of C1FlexGrid)(d, "grid"), 2, 1, New String("名"c, 30) & "  "))
            ' The stored Ptn_Nm loses its trailing spaces and is cut to 25 characters: 30 名 become
            ' 25.
            Assert.Equal(New String("名"c, 25), Scalar(CoverMdb, "SELECT Ptn_Nm FROM 印刷 WHERE Ptn1=2 AND Ptn3=0 AND Flg=1"))
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub SaveBacksUpAndRewritesTheRows()
        Using ui As New Ui
            Start(ui)
            Dim u = Item(99)
            ' Selecting the text item and pressing Right moves it, which leaves an unsaved change
            ' for the save to write.
            Click(u)
            Raise(frmTop, "KeyDown", New KeyEventArgs(Keys.Right))
            ' The save asks where to write, and 上書き保存 overwrites the current slot.
            ui.OnDialog(Of DialogButtons)(Sub(d) ClickButton(d, "上書き保存"))
            frmMain.mnuFileSave_Click(Nothing, EventArgs.Empty)
            Assert.Contains("上書き保存が完了しました", ui.Messages)
            ' The save first copies the cover database to Backup\LpCover_ with today's date in
            ' yyyyMMdd form.
            Assert.True(File.Exists(Path.Combine(AppDir, "Backup", "LpCover_" & Now.ToString("yyyyMMdd") & ".mdb")))
            ' The current slot (Ptn1=1, Ptn2=2, Ptn3=1) still has 12 rows after the rewrite. Kind
            ' 99's X1 now matches the moved item and no longer reads 1134.
            Assert.Equal(12L, Scalar(CoverMdb, "SELECT COUNT(*) FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1"))
            Assert.Equal(CLng(u.X1Twip), Scalar(CoverMdb, "SELECT X1 FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1 AND [種別]=99"))
            Assert.NotEqual(1134L, Scalar(CoverMdb, "SELECT X1 FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1 AND [種別]=99"))
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub ItemsOfEachKindAreAdded()
        Using ui As New Ui
            Start(ui)
            Dim paper = frmTop.picPaper
            For Each tool In {genumToolButton.eText, genumToolButton.eLine, genumToolButton.eRect, genumToolButton.eTextDB, genumToolButton.ePicture}
                ' The DB text tool opens a kind picker before the item is placed. The handler is
                ' queued first and answers with 工事名.
                If tool = genumToolButton.eTextDB Then ui.OnDialog(Of DialogEditCoverItemKind)(Sub(d) PickKind(d, "工事名"))
                frmTool.ButtonIndex = tool
                ' Each tool in turn is chosen and the paper pressed at (310, 400), so five items
                ' are added.
                Mouse(paper, "Down", 310, 400)
            Next
            Dim added = Items().Skip(12).ToArray()
            ' The added kinds are text 99, line and rectangle both 0 (told apart by Flg 2 and 3),
            ' the picked DB item 6, and picture 98.
            Assert.Equal({99, 0, 0, 6, 98}, added.Select(Function(u) CInt(u.Kind)).ToArray())
            Assert.Equal({2, 3}, {added(1).Flg, added(2).Flg})
            Assert.Equal("テキスト", added(0).Data)
            ' The click point snaps to the 5 mm grid.
            Assert.Equal(0D, Decimal.Round(added(0).X1mm) Mod 5)
            ' Adding items marks the style as changed.
            Assert.Equal(1, glNeedSave0)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub PictureIsChosenSavedAndReloaded()
        Using ui As New Ui
            Start(ui)
            ' The picture lies outside Cover\, where the file dialog opens.
            Dim pic As String = TempDir() & "logo.png"
            Using b As New Bitmap(120, 80)
                b.Save(pic, Imaging.ImageFormat.Png)
            End Using
            frmTool.ButtonIndex = genumToolButton.ePicture
            ' Placing a picture item, selecting its ファイル名 row in the property grid and starting an
            ' edit opens the file dialog, which is answered with pic.
            Mouse(frmTop.picPaper, "Down", 310, 400)
            Dim g = Ctl(Of C1FlexGrid)(frmProp, "grid")
            g.Select(g.FindRow("ファイル名", g.Rows.Fixed, 1, False, True, False), 2)
            AnswerFileDialog(pic)
            g.StartEditing()
            ' The item's image takes the file's 120 × 80 size.
            Assert.Equal(New Size(120, 80), Ctl(Of PictureBox)(Item(98), "img").Image.Size)
            ui.OnDialog(Of DialogButtons)(Sub(d) ClickButton(d, "上書き保存"))
            frmMain.mnuFileSave_Click(Nothing, EventArgs.Empty)
            ' The saved row keeps the bare file name in Data, and its Logo column holds image
            ' bytes that decode back to 120 × 80.
            Assert.Equal("logo.png", Scalar(CoverMdb, "SELECT Data FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1 AND [種別]=98"))
            Using s As New MemoryStream(DirectCast(Scalar(CoverMdb, "SELECT Logo FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1 AND [種別]=98"), Byte())), img As Image = Image.FromStream(s)
                Assert.Equal(New Size(120, 80), img.Size)
            End Using
            ' The style dialog is the one shown at the start: a new Ui answers it again.
            Using again As New Ui
                ' Reloading style 1 from the File menu must rebuild the picture from the stored
                ' bytes, since the file lies outside Cover\.
                again.OnDialog(Of DialogStyle)(Sub(d) PickStyle(d, 1, False))
                frmMain.mnuFileStyle_Click(Nothing, EventArgs.Empty)
            End Using
            Assert.Equal(New Size(120, 80), Ctl(Of PictureBox)(Item(98), "img").Image.Size)
            Quit()
        End Using
    End Sub

    Private Shared Sub PickKind(d As DialogEditCoverItemKind, name As String)
        Dim g = Ctl(Of C1FlexGrid)(d, "grid")
        ' Finds the row whose Name column equals name and selects its TD cell. OK then returns
        ' that kind.
        g.Select(g.FindRow(name, g.Rows.Fixed, g.Cols("Name").Index, False, True, False), g.Cols("TD").Index)
        ClickButton(d, "OK")
    End Sub

    <Fact>
    Public Sub ItemsMoveAndResizeByMouseAndKeys()
        Using ui As New Ui
            Start(ui)
            Dim u = Item(99)
            Dim x = u.X1Twip
            ' Dragging from (2, 2) to (80, 2) inside the item moves it right, and Undo restores X1
            ' exactly.
            Drag(u, 2, 2, 80, 2)
            Assert.True(u.X1Twip > x)
            frmMain.mnuEditUndo_Click(Nothing, EventArgs.Empty)
            Assert.Equal(x, u.X1Twip)
            Click(u)
            Dim y = u.Y1Twip
            Dim ymm = u.Y1mm
            Raise(frmTop, "KeyDown", New KeyEventArgs(Keys.Down))
            Assert.True(u.Y1Twip > y)
            ' An arrow key moves by one 5 mm grid step (at most: the item first snaps to the grid).
            Assert.InRange(u.Y1mm - ymm, 0.5D, 5.5D)
            Dim w = u.Width
            ' The handle label tagged 3 is the one dragged below, and it changes the item's width.
            Dim edge = frmTop.picPaper.Controls.OfType(Of Label)().First(Function(l) TypeOf l.Tag Is Integer AndAlso CInt(l.Tag) = 3)
            ' Room right of the handle, off the scrolling margin, in a corner of the screen that the windows of other
            ' parts' tests (run at the same time on the same display) leave free.
            frmMain.SetBounds(500, 500, 1270, 1000)
            frmMain.BringToFront()
            Dim p = edge.PointToScreen(New Point(1, 1))
            ' The pointer moves 40 px right between press and release.
            Xdo($"mousemove {p.X} {p.Y} mousedown 1")
            Xdo($"mousemove {p.X + 40} {p.Y} mouseup 1")
            Assert.InRange(u.Width - w, 20, 40) ' 40 px, snapped down to the 5 mm grid
            ' Escape during a handle drag cancels it: the item keeps its size.
            w = u.Width
            p = edge.PointToScreen(New Point(1, 1))
            Xdo($"mousemove {p.X} {p.Y} mousedown 1")
            ' Escape arrives between the press and the release.
            Raise(frmTop, "KeyDown", New KeyEventArgs(Keys.Escape))
            Xdo($"mousemove {p.X + 40} {p.Y} mouseup 1")
            Assert.Equal(w, u.Width)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub PropertyGridEditsTheItem()
        Using ui As New Ui
            Start(ui)
            Dim u = Item(99)
            Click(u)
            ' Row 18 of the property grid is the font size. Setting 20 updates the item and raises
            ' one of the two change counters by one.
            Assert.True(EditCell(Ctl(Of C1FlexGrid)(frmProp, "grid"), 18, 2, "20"))
            Assert.Equal(20.0F, u.FontSize)
            Assert.Equal(1, glNeedSave0 + glNeedSave1)
            ' For a line, a broken style and a bold (thick) line exclude each other.
            Dim line = Item(0, 2)
            Click(line)
            Dim g = Ctl(Of C1FlexGrid)(frmProp, "grid")
            ' Row 20 is set to はい (bold) and then row 23 to 破線 (broken). The later choice wins:
            ' line style 1, and bold is cleared.
            Assert.True(EditCell(g, 20, 2, "はい"))
            Assert.True(EditCell(g, 23, 2, "破線"))
            Assert.Equal(1, CInt(line.Value(genumCovProp.eLineStyle)))
            Assert.False(line.FontBold)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub EditMenuCopiesDeletesAndUndoes()
        Using ui As New Ui
            Start(ui)
            Click(Item(99))
            ' The copy adds a 13th visible item with the same text as item 99.
            frmMain.mnuEditItemCopy_Click(Nothing, EventArgs.Empty)
            Assert.Equal(13, Items().Count(Function(u) u.Visible))
            Assert.Equal(2, Items().Count(Function(u) u.Kind = 99 AndAlso u.Data = "下記の通り御見積申し上げます。"))
            ' Yes answers the delete confirmation.
            ui.Answers.Enqueue(DialogResult.Yes)
            frmMain.mnuEditDel_Click(Nothing, EventArgs.Empty)
            Assert.Equal(12, Items().Count(Function(u) u.Visible))
            ' Undo brings the deleted item back.
            frmMain.mnuEditUndo_Click(Nothing, EventArgs.Empty)
            Assert.Equal(13, Items().Count(Function(u) u.Visible))
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub RightClickMenuShowsTheEditItems()
        Using ui As New Ui
            Start(ui)
            Dim u = Item(99)
            Click(u)
            Dim n = frmMain.mnuEdit.DropDownItems.Count
            ' Releasing the right button on the selected item opens the context menu.
            Raise(u, "MouseUp", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
            ' The edit menu's items are moved, not copied. mnuEditItemCopy's owner becomes the
            ' context menu, which holds as many items as the edit menu had.
            Dim menu = TryCast(frmMain.mnuEditItemCopy.Owner, ContextMenuStrip)
            Assert.True(menu IsNot Nothing AndAlso menu.Visible)
            Assert.Equal(n, menu.Items.Count)
            frmMain.mnuEditItemCopy.PerformClick()
            Assert.Equal(2, Items().Count(Function(x) x.Visible AndAlso x.Data = u.Data))
            ' The items go back to the edit menu on the form's timer.
            Dim t = Now.AddSeconds(5)
            Do Until frmMain.mnuEdit.DropDownItems.Count = n OrElse Now > t
                Application.DoEvents()
            Loop
            Assert.Same(frmMain.mnuEdit.DropDown, frmMain.mnuEditItemCopy.Owner)
            Assert.Equal(n, frmMain.mnuEdit.DropDownItems.Count)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub EditMenuLaysOutTheSelection()
        Using ui As New Ui
            Start(ui)
            Dim a = Item(6), b = Item(7), c = Item(8)
            ' b is moved 567 twips right, so left alignment has a difference to remove.
            b.X1Twip += 567
            ' A frame drawn round the three items selects them.
            Drag(frmTop.picPaper, a.Left - 10, a.Top - 10, b.Right + 10, c.Bottom + 10)
            frmMain.mnuEditFormLineLRLeft_Click(Nothing, EventArgs.Empty)
            Assert.Equal(a.X1Twip, b.X1Twip)
            ' With no vertical gap, c starts where b ends: b's Y1 plus its shown height.
            frmMain.mnuEditIntervalTBNone_Click(Nothing, EventArgs.Empty)
            Assert.Equal(CInt(b.Y1Twip + b.Y2ShowPosRealTwip), CInt(c.Y1Twip))
            ' Equal width makes c's right edge match a's.
            frmMain.mnuEditSizeWidth_Click(Nothing, EventArgs.Empty)
            Assert.Equal(a.X2Twip, c.X2Twip)
            ' In WinForms a smaller child index is nearer the front, so the selection ends in
            ' front of item 99.
            frmMain.mnuEditUCoverZOrder0_Click(Nothing, EventArgs.Empty)
            Dim papr = frmTop.picPaper.Controls
            Assert.True(papr.GetChildIndex(c) < papr.GetChildIndex(Item(99)))
            frmMain.mnuEditCenter_Click(Nothing, EventArgs.Empty)
            ' Centring puts a's left edge within 1 px of half the paper's spare width.
            Assert.InRange(a.Left - (frmTop.picPaper.Width - a.Width) \ 2, -1, 1)
            ' A locked item does not move when dragged.
            frmMain.mnuEditLock_Click(Nothing, EventArgs.Empty)
            Dim x = c.X1Twip
            Drag(c, 2, 2, 80, 2)
            Assert.Equal(x, c.X1Twip)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub TextIsEditedInPlace()
        Using ui As New Ui
            Start(ui)
            Dim u = Item(99)
            Click(u)
            ' F2 opens the in-place text box over the selected item.
            Raise(frmTop, "KeyDown", New KeyEventArgs(Keys.F2))
            Dim box = frmTop.picPaper.Controls.OfType(Of UserTextBox)().First(Function(t) t.Visible)
            box.Text(0) = "御請求申し上げます。"
            ' Setting Mode to eNone ends the editing, writes the text back to the item and marks
            ' it changed.
            box.Mode = genumUserTextMode.eNone
            Assert.Equal("御請求申し上げます。", u.Data)
            Assert.Equal(1, glNeedSave1)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub DocumentTypeChangesTheWords()
        Using ui As New Ui
            Start(ui)
            Dim price = Item(3, 4)
            Assert.StartsWith("御見積金額", price.Data)
            ' Index 1 of the document type changes the wording from 御見積 to 御請求.
            frmMain.cboSyoruiCover.SelectedIndex = 1
            Assert.StartsWith("御請求金額", price.Data)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub ZoomScalesThePaper()
        Using ui As New Ui
            Start(ui)
            Dim w = frmTop.picPaper.Width
            ' Zoom1 steps up to 1.25, and from there two steps of Zoom0 end at 0.9.
            frmMain.mnuViewZoom_Click(frmMain.mnuViewZoom1, EventArgs.Empty)
            Assert.Equal(1.25D, gcZoomEditPer)
            Assert.True(frmTop.picPaper.Width > w)
            frmMain.mnuViewZoom_Click(frmMain.mnuViewZoom0, EventArgs.Empty)
            frmMain.mnuViewZoom_Click(frmMain.mnuViewZoom0, EventArgs.Empty)
            Assert.Equal(0.9D, gcZoomEditPer)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub SidePanesToggle()
        Using ui As New Ui
            Start(ui)
            Assert.True(frmTool.Visible AndAlso frmProp.Visible)
            ' The toggle hides the tool, property and bar panes together, and a second toggle
            ' shows the tool and property panes again.
            frmMain.mnuViewTool_Click(Nothing, EventArgs.Empty)
            Assert.False(frmTool.Visible OrElse frmProp.Visible OrElse frmBar.Visible)
            frmMain.mnuViewTool_Click(Nothing, EventArgs.Empty)
            Assert.True(frmTool.Visible AndAlso frmProp.Visible)
            ' A main window so narrow that the paper pane is thinner than a scroll bar keeps the bar inside it.
            frmMain.Width -= frmTop.ClientSize.Width - 10
            Application.DoEvents()
            Assert.InRange(frmTop.ClientSize.Width, 1, SystemInformation.VerticalScrollBarWidth - 1)
            ' The bar sits at left 0 instead of running past the pane's left edge.
            Assert.Equal(0, Ctl(Of VScrollBar)(frmTop, "scrV").Left)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub OptionsAreSavedAndValuesLoadFromAnEstimate()
        Using ui As New Ui
            Start(ui)
            ' A copy of LpWork.mdb serves as an estimate file for the options dialog to load cover
            ' values from.
            Dim mit As String = Path.Combine(AppDir, "File", "test.ML8")
            File.Copy(Path.Combine(AppDir, "File", "LpWork.mdb"), mit, True)
            ui.OnDialog(Of DialogOption)(
                Sub(d)
                    ' Drag unit 2 is stored in SetEditCover under ID 1001 and read back through
                    ' DragUnit.
                    Ctl(Of TextBox)(d, "txtDragUnit").Text = "2"
                    AnswerFileDialog(mit)
                    Ctl(Of Button)(d, "cmdLoadMituFile").PerformClick()
                    Ctl(Of Button)(d, "cmdOK").PerformClick()
                End Sub)
            frmMain.mnuViewOption_Click(Nothing, EventArgs.Empty)
            Assert.Equal(2L, Scalar(Path.Combine(AppDir, "File", "LpSet.mdb"), "SELECT num FROM SetEditCover WHERE ID=1001"))
            Assert.Equal(2D, dlgOption.DragUnit)
            ' Loading the estimate replaces item 2's company text with the estimate's.
            Assert.Contains("△△不動産株式会社", Item(2).Data)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub CoverItemEditorAddsItemsAndSavesWording()
        Using ui As New Ui
            Start(ui)
            Dim okShown As Boolean
            ui.OnDialog(Of DialogCoverEditItem)(
                Sub(d)
                    okShown = d.ClientRectangle.Contains(Ctl(Of Button)(d, "ButtonOK").Bounds)
                    ' Tab 2 holds the extra items. ButtonExAdd asks for a name through an input
                    ' box, which is answered with 現場代理人.
                    Ctl(Of TabControl)(d, "vstTab").SelectedIndex = 2
                    ui.OnInputBox("現場代理人")
                    Ctl(Of Button)(d, "ButtonExAdd").PerformClick()
                    Ctl(Of TextBox)(d, "TextTaxNoneWord").Text = "税別"
                    ' The panel of a standard item writes back into its row.
                    Ctl(Of TabControl)(d, "vstTab").SelectedIndex = 1
                    Dim g = Ctl(Of C1FlexGrid)(d, "GridContentA")
                    g.Row = g.FindRow("工事名", g.Rows.Fixed, g.Cols("Name").Index, False, True, False)
                    Ctl(Of TextBox)(d, "TextName").Text = "工事件名"
                    Ctl(Of Button)(d, "ButtonOK").PerformClick()
                End Sub)
            frmMain.mnuViewCoverItems_Click(Nothing, EventArgs.Empty)
            Assert.True(okShown)
            ' The added extra item ends as CoverID 100, the standard item 工事名 (CoverID 9) is
            ' renamed, and the tax-excluded wording is written to LandSetting.xml.
            Assert.Equal("現場代理人", Scalar(CoverMdb, "SELECT Name FROM CoverItem WHERE CoverID=100"))
            Assert.Equal("工事件名", Scalar(CoverMdb, "SELECT Name FROM CoverItem WHERE CoverID=9"))
            Assert.Contains("<消費税表示含まず>税別</消費税表示含まず>", File.ReadAllText(Path.Combine(AppDir, "LandSetting.xml")))
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub CoverItemEditorMovesAnItemPastADeletedOne()
        Using ui As New Ui
            Start(ui)
            ui.OnDialog(Of DialogCoverEditItem)(
                Sub(d)
                    Ctl(Of TabControl)(d, "vstTab").SelectedIndex = 2
                    ' The three extra items are added in the order 甲, 乙, 丙.
                    For Each name In {"項目甲", "項目乙", "項目丙"}
                        ui.OnInputBox(name)
                        Ctl(Of Button)(d, "ButtonExAdd").PerformClick()
                    Next
                    Dim g = Ctl(Of C1FlexGrid)(d, "GridContentB")
                    g.Row = g.FindRow("項目乙", g.Rows.Fixed, g.Cols("Name").Index, False, True, False)
                    ui.Answers.Enqueue(DialogResult.Yes)
                    ' Yes answers the delete confirmation for 項目乙.
                    Ctl(Of Button)(d, "ButtonExDel").PerformClick()
                    ' 項目丙 is now selected; up moves it over the deleted row, above 項目甲.
                    Ctl(Of Button)(d, "ButtonExMove0").PerformClick()
                    Ctl(Of Button)(d, "ButtonOK").PerformClick()
                End Sub)
            frmMain.mnuViewCoverItems_Click(Nothing, EventArgs.Empty)
            ' 乙 is gone, 丙 is kept once, and its CoverOrder is now lower than 甲's.
            Assert.Equal(1L, Scalar(CoverMdb, "SELECT COUNT(*) FROM CoverItem WHERE Name='項目丙'"))
            Assert.Equal(0L, Scalar(CoverMdb, "SELECT COUNT(*) FROM CoverItem WHERE Name='項目乙'"))
            Assert.True(CLng(Scalar(CoverMdb, "SELECT CoverOrder FROM CoverItem WHERE Name='項目丙'")) <
                        CLng(Scalar(CoverMdb, "SELECT CoverOrder FROM CoverItem WHERE Name='項目甲'")))
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub PreviewPrintsAndReturns()
        Using ui As New Ui
            Start(ui)
            frmMain.mnuFilePreview_Click(Nothing, EventArgs.Empty)
            ' Preview switches the work mode and shows a single page.
            Assert.Equal(genumWorkMode.ePreview, geWorkMode)
            Assert.True(frmPrint.Visible)
            Assert.Equal(1, frmPrint.prev.PreviewPane.Pages.Count)
            ' since is set one second back, so the print check matches only output from this
            ' print.
            Dim since = Now.AddSeconds(-1)
            frmMain.mnuFilePrint_Click(Nothing, EventArgs.Empty)
            ' Only a landscape page keeps 担当 at its right.
            Assert.True(Printed(since, "担当"))
            ' Return goes back to design mode and shows the paper form again.
            frmMain.mnuFileReturn_Click(Nothing, EventArgs.Empty)
            Assert.Equal(genumWorkMode.eDesign, geWorkMode)
            Assert.True(frmTop.Visible)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub PrinterSettingKeepsThePaper()
        Using ui As New Ui
            Start(ui)
            frmMain.mnuFilePreview_Click(Nothing, EventArgs.Empty)
            ' The driver's properties turn the paper; OK puts it back as the style has it.
            ui.OnDialog(Of DialogPrinterSetting)(Sub(d)
                                                      frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape = False
                                                      ClickButton(d, "OK")
                                                  End Sub)
            frmMain.mnuFilePrinterSetting_Click(Nothing, EventArgs.Empty)
            ' OK refuses the paper change with a message and puts landscape back.
            Assert.Contains(ui.Messages, Function(m) m.StartsWith("用紙サイズと用紙の向きは変更できません。"))
            Assert.True(frmPrint.prev.PreviewPane.PrinterSettings.DefaultPageSettings.Landscape)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub VersionInfoShowsTheTitle()
        Using ui As New Ui
            Start(ui)
            Dim text As String = Nothing
            ui.OnDialog(Of DialogVersionInfo)(Sub(d)
                                                   text = Ctl(Of Label)(d, "lblInfo0").Text
                                                   d.Close()
                                               End Sub)
            frmMain.mnuHelpVersion_Click(Nothing, EventArgs.Empty)
            ' lblInfo0 carries the program's title and version.
            Assert.Equal("表紙管理2023 Version 1.0.0", text)
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub StaffDialogListsTheStyle()
        Using ui As New Ui
            ' An LpStaff file in the program folder starts it in staff mode. The file is deleted
            ' in Finally so the other tests start normally.
            File.WriteAllText(Path.Combine(AppDir, "LpStaff"), "")
            Try
                Start(ui)
                Assert.EndsWith("スタッフモード", gsTitle)
                Dim rows As Integer
                ui.OnDialog(Of DialogStaff)(Sub(d)
                                                 rows = Ctl(Of C1FlexGrid)(d, "grid").Rows.Count
                                                 d.Close()
                                             End Sub)
                frmMain.GetTlbButton("STAFF").PerformClick()
                ' The staff dialog's grid has 13 rows for a style of 12 items.
                Assert.Equal(13, rows)
                Quit()
            Finally
                File.Delete(Path.Combine(AppDir, "LpStaff"))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveAndCompacts()
        Using ui As New Ui
            Start(ui)
            Click(Item(99))
            ui.Answers.Enqueue(DialogResult.Yes)
            ' Delete, confirmed with Yes, removes the text item and leaves an unsaved change.
            Raise(frmTop, "KeyDown", New KeyEventArgs(Keys.Delete))
            ui.Answers.Enqueue(DialogResult.No)
            ' Closing asks whether to save. No discards the change, so the slot keeps its 12 rows.
            ' Closing still compacts the database and leaves LpCoverBackup.mdb in Cover.
            frmMain.mnuFileClose_Click(Nothing, EventArgs.Empty)
            Assert.Contains(ui.Messages, Function(m) m.Contains("変更を保存しますか"))
            Assert.True(File.Exists(Path.Combine(AppDir, "Cover", "LpCoverBackup.mdb")))
            Assert.Equal(12L, Scalar(CoverMdb, "SELECT COUNT(*) FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1"))
        End Using
    End Sub

    ' ---- rules and error paths the jobs rest on ----

    <Fact>
    Public Sub SaveToAnotherSlotWritesThatStyle()
        Using ui As New Ui
            Start(ui)
            ' Cancel in the slot list saves nothing, so the change stays unsaved.
            Click(Item(99))
            Raise(frmTop, "KeyDown", New KeyEventArgs(Keys.Right))
            ' The first button dialog picks 保存先を選択, and the second, the slot list, is answered
            ' with キャンセル.
            ui.OnDialog(Of DialogButtons)(Sub(d) ClickButton(d, "保存先を選択"))
            ui.OnDialog(Of DialogButtons)(Sub(d) ClickButton(d, "キャンセル"))
            frmMain.mnuFileSave_Click(Nothing, EventArgs.Empty)
            ' The change is still counted as unsaved.
            Assert.Equal(1, glNeedSave0)
            ui.OnDialog(Of DialogButtons)(Sub(d) ClickButton(d, "保存先を選択"))
            ' 表紙3横 writes the style to slot Ptn1=3, while slot 1 keeps its own 12 rows.
            ui.OnDialog(Of DialogButtons)(Sub(d) ClickButton(d, "表紙3横"))
            frmMain.mnuFileSave_Click(Nothing, EventArgs.Empty)
            Assert.Contains("保存が完了しました", ui.Messages)
            Assert.Equal(12L, Scalar(CoverMdb, "SELECT COUNT(*) FROM 印刷 WHERE Ptn1=3 AND Ptn2=2 AND Ptn3=1"))
            Assert.Equal(12L, Scalar(CoverMdb, "SELECT COUNT(*) FROM 印刷 WHERE Ptn1=1 AND Ptn2=2 AND Ptn3=1"))
            Quit()
        End Using
    End Sub

    <Fact>
    Public Sub EstimateWithoutCoverRowsIsRefused()
        Using ui As New Ui
            Start(ui)
            Dim mit As String = Path.Combine(AppDir, "File", "empty.ML8")
            File.Copy(Path.Combine(AppDir, "File", "LpWork.mdb"), mit, True)
            ' Removing every ID 4 row of SaveData leaves the estimate with no cover data.
            Exec(mit, "DELETE FROM SaveData WHERE ID=4")
            ui.OnDialog(Of DialogOption)(Sub(d)
                                              AnswerFileDialog(mit)
                                              Ctl(Of Button)(d, "cmdLoadMituFile").PerformClick()
                                              Ctl(Of Button)(d, "cmdCancel").PerformClick()
                                          End Sub)
            frmMain.mnuViewOption_Click(Nothing, EventArgs.Empty)
            ' The load is refused with this message, and item 2 keeps its original text.
            Assert.Contains("指定ファイルから表紙データを読み込めませんでした。", ui.Messages)
            Assert.Contains("株式会社サンプル建設", Item(2).Data)
            Quit()
        End Using
    End Sub
End Class
