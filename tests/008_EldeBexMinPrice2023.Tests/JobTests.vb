''' <summary>One test per job of the main window, from the program's start.</summary>
Public Class JobTests
    <Fact>
    Public Sub ConstInfoRefusesZeroPriceAndKeepsGivenOne()
        Dim f As FormHead = Start()
        Try
            ' said collects the texts of the messages that are answered with OK, and the assertion
            ' reads it later.
            Dim said = Answer(DialogResult.OK)
            WhenShown(Of DialogInfo)(Sub(d)
                                         ' The first OK with 0 is refused with one message and
                                         ' keeps the dialog open. The second OK with 12345678 is
                                         ' accepted and closes it.
                                         Ctl(Of TextBox)(d, "txtPrice").Text = "0"
                                         Click(d, "cmdOK")
                                         Ctl(Of TextBox)(d, "txtPrice").Text = "12345678"
                                         Click(d, "cmdOK")
                                     End Sub)
            Click(f, "ButtonConstInfo")
            Assert.Equal({"予定価格を入力してください"}, said.ToArray())
            ' The accepted price is shown with thousands separators.
            Assert.Contains("12,345,678", f.LabelConstInfo.Text)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub ExpensesAreWorkedBackToThePlannedPrice()
        Dim f As FormHead = StartWithJob()
        Try
            Assert.Contains("一般土木工事", f.LabelExpMain.Text)
            ' The largest direct cost whose 工事価格 stays within 10,000,000. By hand: 4,774,554 × 21% = 1,002,656 →
            ' 1,002,000 (thousands cut); 純工事費 5,776,554 × 42% → 2,426,000; 工事原価 8,202,554, rate
            ' -5 × log10(8,202,554) + 56.49 = 21.92% → 1,797,000; 工事価格 9,999,554; tax 10% 999,955.
            Assert.Equal(4774554D, LineTotal(f, "1000"))
            Assert.Equal(1002000D, LineTotal(f, "1001"))
            Assert.Equal(2426000D, LineTotal(f, "2001"))
            Assert.Equal(1797000D, LineTotal(f, "3001"))
            ' 8,202,554 + 1,797,000 = 9,999,554, the largest total that stays within the planned
            ' 10,000,000.
            Assert.Equal(9999554D, LineTotal(f, "4000"))
            ' 9,999,554 × 10% = 999,955.4, with the fraction cut.
            Assert.Equal(999955D, LineTotal(f, "4001"))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub MinPriceFormulaGivesTheMinimumPrice()
        Dim f As FormHead = StartWithJob()
        Try
            ' Standard 1 is picked from the minimum-price list.
            MinPrice(f, 1)
            ' 4,774,554 × 0.97 + 1,002,000 × 0.9 + 2,426,000 × 0.9 + 1,797,000 × 0.68 = 8,938,477.38; with tax Int(× 1.1).
            Assert.Contains("基準（例）", f.LabelMinPrice.Text)
            Assert.Contains("工事価格（税抜） = 8,938,477.38", ExplainText(f))
            ' 8,938,477.38 × 1.1 = 9,832,325.118, and Int keeps 9,832,325.
            Assert.Contains("工事費計（税込） = 9,832,325", ExplainText(f))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub MinPriceFormulaTakesTheFullNameOfAnItem()
        Dim f As FormHead = Start()
        Try
            ' The formula is changed before the job is built on a freshly started window, so it is
            ' already in place when the price is first worked out.
            Exec(AppDir & "File/2023年度/LpExp.mdb", "UPDATE MinPrice SET Text1='答え=工事価格（税抜）*0.9' WHERE Big=1 AND Sml=100")
            ConstInfo(f, "10000000")
            ExpMain(f)
            MinPrice(f, 1)
            ' 9,999,554 × 0.9, the name written as the list of items shows it.
            Assert.Contains("工事価格（税抜） = 8,999,598.6", ExplainText(f))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub MinPriceListAddsCopiesMovesAndDeletesStandards()
        Dim f As FormHead = StartWithJob()
        Dim exp As String = AppDir & "File/2023年度/LpExp.mdb"
        Try
            ' Deleting a standard asks a question, and this answer is queued for it before the
            ' list opens.
            Answer(DialogResult.Yes)
            MinPrice(f, 1, Sub(d)
                               Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "grid")
                               Click(d, "CmdAdd")                 ' new standard, Big 2
                               ' Copying asks first, and the Yes answer queued just before covers
                               ' it.
                               g.Row = 1 : Click(d, "cmdCopy")    ' copy of 基準（例）, Big 3 (asks first)
                               Answer(DialogResult.Yes)
                               g.Row = 2 : Click(d, "cmdDel")     ' the new one goes
                               g.Row = 1 : Click(d, "cmdLower")   ' 基準（例） below its copy
                           End Sub)
            ' After the delete, no row of standard 2 remains.
            Assert.Equal(Nothing, Scalar(exp, "SELECT Text1 FROM MinPrice WHERE Big=2"))
            Assert.Equal("基準（例）のコピー", Scalar(exp, "SELECT Text1 FROM MinPrice WHERE Big=3 AND Mdl=0 AND Sml=0"))
            ' The copy's formula row matches the original's text exactly.
            Assert.Equal(Scalar(exp, "SELECT Text1 FROM MinPrice WHERE Big=1 AND Sml=100"), Scalar(exp, "SELECT Text1 FROM MinPrice WHERE Big=3 AND Sml=100"))
            ' A lower SortOrder puts the copy above 基準（例） after 基準（例） was moved down.
            Assert.True(CLng(Scalar(exp, "SELECT SortOrder FROM MinPrice WHERE Big=3 AND Mdl=0 AND Sml=0")) < CLng(Scalar(exp, "SELECT SortOrder FROM MinPrice WHERE Big=1 AND Mdl=0 AND Sml=0")))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub AddedStandardIsSavedLastInTheList()
        Dim f As FormHead = StartWithJob()
        Dim exp As String = AppDir & "File/2023年度/LpExp.mdb"
        Try
            MinPrice(f, 1, Sub(d) Click(d, "CmdAdd"))
            ' Shown below 基準（例）, it is stored after it, so the list reopens in the same order.
            Assert.True(CLng(Scalar(exp, "SELECT SortOrder FROM MinPrice WHERE Big=2 AND Mdl=0 AND Sml=0")) > CLng(Scalar(exp, "SELECT SortOrder FROM MinPrice WHERE Big=1 AND Mdl=0 AND Sml=0")))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub EditedFormulaIsSavedAndRecalculated()
        Dim f As FormHead = StartWithJob()
        Dim exp As String = AppDir & "File/2023年度/LpExp.mdb"
        Try
            MinPrice(f, 1, Sub(d)
                               Ctl(Of C1FlexGrid)(d, "grid").Row = 1
                               ' The watcher is armed before cmdEdit is clicked because the edit
                               ' dialog is modal.
                               WhenShown(Of DialogExpMinPriceEdit)(Sub(x)
                                                                       Ctl(Of TextBox)(x, "txtMainName").Text = "基準（改）"
                                                                       Click(x, "ButtonOK")
                                                                   End Sub)
                               Click(d, "cmdEdit")
                           End Sub)
            Assert.Equal("基準（改）", Scalar(exp, "SELECT Text1 FROM MinPrice WHERE Big=1 AND Mdl=0 AND Sml=0"))
            ' Renaming the standard leaves its formula as it was, including its 入力1 term.
            Assert.Equal("答え=直接工事費計*0.97+共通仮設費*0.9+現場管理費計*0.9+一般管理費等計*0.68+入力1", Scalar(exp, "SELECT Text1 FROM MinPrice WHERE Big=1 AND Sml=100"))
            Assert.Contains("基準（改）", f.LabelMinPrice.Text)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub CopiedRuleTakesItsUnsavedEdits()
        Dim f As FormHead = StartWithJob()
        Try
            MinPrice(f, 1, Sub(d)
                               Ctl(Of C1FlexGrid)(d, "grid").Row = 1
                               WhenShown(Of DialogExpMinPriceEdit)(Sub(x)
                                                                       Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(x, "GridFormula")
                                                                       g.Select(0, 0)
                                                                       ' Cell 0,0 of GridFormula holds the formula. It is
                                                                       ' edited in place and the edit is ended without
                                                                       ' saving it first.
                                                                       g.StartEditing()
                                                                       g.Editor.Text = "答え=直接工事費計"
                                                                       g.FinishEditing()
                                                                       ' The copy asks before going ahead, and Yes lets
                                                                       ' ButtonCopy make rule 2.
                                                                       Answer(DialogResult.Yes)
                                                                       Click(x, "ButtonCopy")
                                                                       Click(x, "ButtonOK")
                                                                   End Sub)
                               Click(d, "cmdEdit")
                           End Sub)
            ' The copy (rule 2) has the formula as just edited, not as it was before.
            Assert.Equal("答え=直接工事費計", Scalar(AppDir & "File/2023年度/LpExp.mdb", "SELECT Text1 FROM MinPrice WHERE Big=1 AND Mdl=2 AND Sml=100"))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub CorrectionSettingIsSavedWithTheStandard()
        Dim f As FormHead = StartWithJob()
        Dim okShown As Boolean
        Try
            MinPrice(f, 1, Sub(d)
                               WhenShown(Of DialogExpMinPriceEdit)(Sub(x)
                                                                       WhenShown(Of DialogExpSettingCalcMinPrice)(Sub(s)
                                                                                                                      ' The OK button lies inside the dialog's client
                                                                                                                      ' area, so it is not cut off.
                                                                                                                      okShown = s.ClientRectangle.Contains(Ctl(Of Button)(s, "cmdOK").Bounds)
                                                                                                                      Ctl(Of CheckBox)(s, "CheckExpMinPriceCalcSetting1").Checked = True
                                                                                                                      Click(s, "cmdOK")
                                                                                                                  End Sub)
                                                                       Click(x, "ButtonSetting")
                                                                       Click(x, "ButtonOK")
                                                                   End Sub)
                               Click(d, "cmdEdit")
                           End Sub)
            Assert.True(okShown)
            ' The correction setting is stored in the row with Mdl -1 and Sml 1 of the standard.
            Assert.Equal("1", Scalar(AppDir & "File/2023年度/LpExp.mdb", "SELECT Text1 FROM MinPrice WHERE Big=1 AND Mdl=-1 AND Sml=1"))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub SavedJobIsLoadedBackAfterNew()
        Dim f As FormHead = StartWithJob()
        Dim p As String = TempDir() & "008test.MLMP"   ' a folder of its own: Mono's file dialog lists it, and /tmp changes meanwhile
        Try
            MinPrice(f, 1)
            AnswerFileDialog(p)
            Click(f, "ButtonSave")
            Assert.True(IO.File.Exists(p))
            Answer(DialogResult.Yes)
            Click(f, "ButtonInit")
            ' After ButtonInit the total reads -1, meaning the breakdown was cleared.
            Assert.Equal(-1D, LineTotal(f, "4000"))
            Assert.DoesNotContain("10,000,000", f.LabelConstInfo.Text)
            ' The same path is queued again, this time for the open dialog.
            AnswerFileDialog(p)
            Click(f, "ButtonLoad")
            Assert.Contains("10,000,000", f.LabelConstInfo.Text)
            Assert.Equal(9999554D, LineTotal(f, "4000"))
            Assert.Contains("基準（例）", f.LabelMinPrice.Text)
        Finally
            Finish(f)
            IO.File.Delete(p)
        End Try
    End Sub

    <Fact>
    Public Sub StackedCostsEnterTheBreakdown()
        Dim f As FormHead = StartWithJob()
        Try
            WhenShown(Of DialofExpTumiage)(Sub(d)
                                               Ctl(Of TextBox)(d, "txtKPrice").Text = "100000"
                                               Click(d, "cmdOK")
                                           End Sub)
            Click(f, "ButtonExpTumiage")
            Assert.Equal(100000D, LineTotal(f, "1003"))
            Assert.Equal(LineTotal(f, "1001") + 100000D, LineTotal(f, "1999"))
            ' Because the job is worked back to the same planned price, the extra stacked cost
            ' leaves a smaller direct cost.
            Assert.True(LineTotal(f, "1000") < 4774554D)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub ExpenseFormulasListShowsTheStandardAndRates()
        Dim f As FormHead = StartWithJob()
        Try
            Dim seen As String = ""
            Dim terms As String = ""
            WhenShown(Of DialogExpItiran)(Sub(d)
                                              ' Row 1, column 2 of GridExpFormula is read together
                                              ' with the standard's label, and row 2 below it
                                              ' gives that expense's terms.
                                              seen = Ctl(Of Label)(d, "LabelBig").Text & "|" & CStr(Ctl(Of C1FlexGrid)(d, "GridExpFormula")(1, 2))
                                              terms = CStr(Ctl(Of C1FlexGrid)(d, "GridExpFormula")(2, 2))
                                              Click(d, "ButtonOK")
                                          End Sub)
            Click(f, "ButtonExpItiran")
            ' 共通仮設費 as worked out: the direct cost, its rate, the amount.
            Assert.Matches("^省庁: 国土交通省\|4,774,554 × .*0\.21.*＝ 1,002,000$", seen)
            ' Its terms by the names the standard gives them: the rate and the place factor (1 for 一般).
            Assert.StartsWith("共通仮設費率 = 21％, 工事場所補正 = 1, ", terms)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub PrintPreviewLaysOutTheResult()
        Dim f As FormHead = StartWithJob()
        Try
            MinPrice(f, 1)
            ' The row whose first column reads exactly 計算式 is found, and its formula text in
            ' column 1 is kept for the printed output.
            Dim formula As String = f.GridExplain(f.GridExplain.FindRow("計算式", 0, 0, True, True, False), 1)
            ' The start time is set a second back so that Printed only looks at output from this
            ' preview.
            Dim since As Date = Date.Now.AddSeconds(-1)
            WhenShown(Of FormPrint)(Sub(d)
                                        AcceptDialog()
                                        ' All pages are printed from the preview, then the preview
                                        ' is closed, which returns control to the main window.
                                        d.tlbPrintAll.PerformClick()
                                        d.tlbClose.PerformClick()
                                    End Sub)
            Click(f, "ButtonPrint")
            Assert.True(Printed(since, "9,999,554"))
            ' The standard's formula row was measured one line high: on paper it is on one line, its tail not cut off.
            Assert.True(Printed(since, formula))
            ' 戻る gives the main window back: ① opens.
            ConstInfo(f, "12000000")
            Assert.Contains("12,000,000", f.LabelConstInfo.Text)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub CloseAsksBeforeDiscardingAJob()
        Dim f As FormHead = StartWithJob()
        Try
            Dim said = Answer(DialogResult.No)
            f.Close()
            ' DoEvents lets the close handling and its question run before the checks.
            Application.DoEvents()
            Assert.Equal({"入力した情報を破棄してもよろしいですか？"}, said.ToArray())
            Assert.True(f.Visible)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub SettingSwitchesToAnotherYearFolder()
        Dim f As FormHead = StartWithJob()
        Try
            ' A 2024 year folder gets copies of both year databases, so selecting it finds
            ' everything it needs.
            IO.Directory.CreateDirectory(AppDir & "File/2024年度")
            IO.File.Copy(AppDir & "File/2023年度/LpExp.mdb", AppDir & "File/2024年度/LpExp.mdb")
            IO.File.Copy(AppDir & "File/2023年度/LpCri.mdb", AppDir & "File/2024年度/LpCri.mdb")
            Dim okShown As Boolean
            WhenShown(Of DialogFileOpen)(Sub(d)
                                             okShown = d.ClientRectangle.Contains(Ctl(Of Button)(d, "cmdOK").Bounds)
                                             Ctl(Of ListBox)(d, "lst").SelectedItem = "2024年度"
                                             Click(d, "cmdOK")
                                         End Sub)
            Click(f, "ButtonSetting")
            Assert.True(okShown)
            ' The chosen year folder is stored in LpSetMinPrice's Setting table.
            Assert.Equal("2024年度", Scalar(AppDir & "File/LpSetMinPrice.mdb", "SELECT StrValue FROM Setting WHERE Name='制限価格DbPath2'"))
            Assert.Equal(-1D, LineTotal(f, "4000"))
            ' Switching years clears the totals to -1 but keeps the construction info.
            Assert.Contains("10,000,000", f.LabelConstInfo.Text)
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub CommandLineOpensAnMlmpFile()
        MakeFiles()
        Dim p As String = IO.Path.Combine(IO.Path.GetTempPath(), "008cmd.MLMP")
        IO.File.Copy(AppDir & "File/LpEmptyMinPrice.mdb", p, True)
        ' The file gets the year, the expense folder and a construction name in its Setting rows.
        Exec(p, "INSERT INTO Setting VALUES (2, '制限価格MakeYear', '', 2023), (2, '制限価格MakeKeihi', '2023年度', 0), (2, '制限価格msConstName', 'コマンド工事', 0);")
        Dim work As String = AppDir & "File/LpWorkMinPrice.mdb"
        Dim args As String = Chr(34) & AppDir & "EldeBexMinPrice2023.exe" & Chr(34) & " " & Chr(34) & p & Chr(34)
        ' The program runs under mono as a separate process with the file as its argument.
        Using pr As Process = Process.Start(New ProcessStartInfo("mono", args) With {.UseShellExecute = False})
            Dim name As Object = Nothing
            ' Polls up to 100 times at 200 ms, about 20 s in all, until the name appears in the
            ' work database. Errors while the file is busy or not yet there are skipped.
            For i As Integer = 1 To 100
                Threading.Thread.Sleep(200)
                Try
                    name = Scalar(work, "SELECT StrValue FROM Setting WHERE Name='制限価格msConstName'")
                Catch
                End Try
                If name IsNot Nothing Then Exit For
            Next
            ' The process is killed once the check is done, because it keeps its window open.
            pr.Kill()
            Assert.Equal("コマンド工事", name)
        End Using
        IO.File.Delete(p)
    End Sub
    <Fact>
    Public Sub ConditionsFormTakesACorrection()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            ExpMain(f, Sub(x)
                           ' Correct enters a 100,000 correction in the other-expenses dialog
                           ' opened from the conditions form.
                           WhenShown(Of DialogExpOther)(Sub(d) Correct(d, 100000))
                           Click(x, "ButtonHosei")
                       End Sub)
            ' The correction joins the direct cost before the 21% is taken and the result is cut
            ' to thousands.
            Assert.Equal(Math.Floor((LineTotal(f, "1000") + 100000D) * 0.21D / 1000D) * 1000D, LineTotal(f, "1001"))
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub ExpenseCorrectionIsTakenIntoTheRateBase()
        Dim f As FormHead = StartWithJob()
        Try
            WhenShown(Of DialogExpOther)(Sub(d) Correct(d, 100000))
            Click(f, "ButtonExpHosei")
            Assert.Contains("共通仮設費：補正あり", f.LabelExpHosei.Text)
            ' The 100,000 correction is added to the amount the 共通仮設費 rate (21%) is taken of.
            Assert.Equal(Math.Floor((LineTotal(f, "1000") + 100000D) * 0.21D / 1000D) * 1000D, LineTotal(f, "1001"))
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub ResultInputIsEditedAndRecalculated()
        Dim f As FormHead = StartWithJob()
        Try
            MinPrice(f, 1)
            Dim g As C1FlexGrid = f.GridExplain
            Dim r As Integer = -1
            For i As Integer = g.Rows.Fixed To g.Rows.Count - 1
                If CStr(g.Rows(i).UserData) <> "" Then r = i
            Next
            Assert.True(r > 0)
            g.Select(r, 1)
            g.StartEditing()
            g.Editor.Text = "1000"
            g.FinishEditing()
            ' 8,938,477.38 + 1,000
            Assert.Contains("工事価格（税抜） = 8,939,477.38", ExplainText(f))
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub SeasonCorrectionIsWorkedOutAndKept()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            ExpMain(f, Sub(x)
                           WhenShown(Of DialogExpCalcTouki)(Sub(d)
                                                                ' Winter is chosen, and the period runs from the
                                                                ' start of December to the 30th of January: 31
                                                                ' December days plus 30 January days make 61 days.
                                                                d.RadioWinter.Checked = True
                                                                d.DataPickWinterKikanA.Value = #12/1/2023#
                                                                d.DataPickWinterKikanB.Value = #1/30/2024#
                                                                Click(d, "ButtonOK")
                                                            End Sub)
                           Click(x, "ButtonTouki")
                       End Sub)
            ' 北海道's winter runs 11/01 to 03/31: all 61 days are winter days, rate 1.00 × factor 0.5 = 0.50.
            Assert.True(gclsDataExp.FindFirst(1, 21, -999999, -999999, 0))
            Assert.Equal(0.5D, CDec(gclsDataExp.Result))
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub MachineIndirectCostIsWorkedOutFromTheEngineersAndTheEquipment()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            Dim inside As Boolean, caption As Boolean
            Dim marks As New List(Of Drawing.Color)
            ExpMain(f, Sub(x)
                           Dim b As Button = Ctl(Of Button)(x, "ButtonKikiKansetu")
                           inside = b.Parent.ClientRectangle.Contains(b.Bounds)
                           ' Ticking CheckKikiKansetu comes before the caption check, since the
                           ' button's drawing is read in that state.
                           Ctl(Of CheckBox)(x, "CheckKikiKansetu").CheckState = CheckState.Checked
                           caption = Captioned(b)
                           WhenShown(Of DialogExpCalcKiki)(Sub(d)
                                                               Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "gridSetubiList")
                                                               For r As Integer = g.Rows.Fixed To g.Rows.Fixed + 1
                                                                   ' The pixel at 7,7 of each of the first two rows'
                                                                   ' option images is sampled so the chosen class's
                                                                   ' mark can be told apart.
                                                                   marks.Add(DirectCast(g.GetCellImage(r, g.Cols("Opt").Index), Drawing.Bitmap).GetPixel(7, 7))
                                                               Next
                                                               ' 2 engineers × 50,000 × 40% gives 40,000 on 2011,
                                                               ' and 1,000,000 × 3% gives 30,000 on 2012; together
                                                               ' they make 70,000 on 2010.
                                                               Ctl(Of TextBox)(d, "txtSetubiMan0").Text = "2"
                                                               Ctl(Of TextBox)(d, "txtRoumu1").Text = "50000"
                                                               Ctl(Of TextBox)(d, "txtKikiTantai").Text = "1000000"
                                                               Click(d, "cmdOK")
                                                           End Sub)
                           Click(x, "ButtonKikiKansetu")
                       End Sub)
            ' 機械設備 (the first 設備等分類) 40% of 2 × 50,000; 3% of the 1,000,000 equipment, which the rates leave out.
            Assert.Equal(40000D, LineTotal(f, "2011"))
            Assert.Equal(30000D, LineTotal(f, "2012"))
            Assert.Equal(70000D, LineTotal(f, "2010"))
            ' The 1,000,000 of equipment is taken out of the direct cost before the 21% rate is
            ' applied.
            Assert.Equal(Math.Floor((LineTotal(f, "1000") - 1000000D) * 0.21D / 1000D) * 1000D, LineTotal(f, "1001"))
            ' 3000 is 2000 plus 2999 plus the 70,000 machine indirect cost.
            Assert.Equal(LineTotal(f, "2000") + LineTotal(f, "2999") + 70000D, LineTotal(f, "3000"))
            Assert.True(inside)
            ' The button draws its caption at the height its layout gives it (Mono draws no line of text that does not fit whole).
            Assert.True(caption)
            ' The chosen equipment class's option mark is not the other's.
            Assert.NotEqual(marks(0), marks(1))
            Dim terms As String = ""
            WhenShown(Of DialogExpItiran)(Sub(d)
                                              Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "GridExpFormula")
                                              ' Terms sit on every second row from row 2 onward,
                                              ' in column 2, and one line is collected for each.
                                              For r As Integer = 2 To g.Rows.Count - 1 Step 2
                                                  terms &= CStr(g(r, 2)) & vbLf
                                              Next
                                              Click(d, "ButtonOK")
                                          End Sub)
            Click(f, "ButtonExpItiran")
            ' Every term of every expense, 機器間接費's two included, by its name: none starts a line or follows ", " bare.
            Assert.DoesNotMatch("(^|[\n,]) *= ", terms)
            Assert.Contains("機器管理費率 = 3％, 機器管理費補正 = 1", terms)
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub ContractGuaranteeOnItsOwnLineTakesItsRateAndRounding()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            Dim okShown, caption As Boolean
            ExpMain(f, Sub(x)
                           Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(x, "GridKeiyaku")
                           caption = Captioned(Ctl(Of Button)(x, "ButtonKeiyaku"))
                           ' The grid row whose Sml column reads exactly 2 is clicked.
                           ClickCell(g, g.FindRow("2", 0, g.Cols("Sml").Index, True, True, False))
                           WhenShown(Of DialogExpSettingKeiyaku)(Sub(d)
                                                                     okShown = d.ClientRectangle.Contains(Ctl(Of Button)(d, "cmdOK").Bounds)
                                                                     Ctl(Of RadioButton)(d, "opt2").Checked = True
                                                                     ' Index 4 cuts the guarantee to tens, matching the
                                                                     ' existing note.
                                                                     Ctl(Of ComboBox)(d, "cboPos").SelectedIndex = 4   ' 1の位: cut to tens
                                                                     Click(d, "cmdOK")
                                                                 End Sub)
                           Click(x, "ButtonKeiyaku")
                       End Sub)
            ' 金銭的保証: 0.04% of 工事原価, its ones cut, on its own line within 一般管理費等計.
            Assert.Contains("金銭的保証", f.LabelExpMain.Text)
            ' For example, a 工事原価 of 8,202,554 gives 3,281.02, which is cut to 3,280.
            Assert.Equal(Math.Floor(LineTotal(f, "3000") * 0.0004D / 10D) * 10D, LineTotal(f, "3010"))
            Assert.Equal(LineTotal(f, "3001") + LineTotal(f, "3010"), LineTotal(f, "3999"))
            Assert.True(okShown)
            Assert.True(caption)
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub ContractButtonLeavesTheGuaranteeRowsFree()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            Dim grid, button As Drawing.Rectangle
            ExpMain(f, Sub(x)
                           grid = Ctl(Of C1FlexGrid)(x, "GridKeiyaku").Bounds
                           button = Ctl(Of Button)(x, "ButtonKeiyaku").Bounds
                       End Sub)
            ' The group grows by the button's height, so the button sits below the grid, not over its last row.
            Assert.False(grid.IntersectsWith(button))
        Finally
            Finish(f)
        End Try
    End Sub

    <Theory>
    <InlineData(1)>
    <InlineData(5)>
    Public Sub MetropolitanComboSitsInThePlaceGroup(big As Integer)
        Dim f As FormHead = Start()
        Try
            Dim exp As String = AppDir & "File/2023年度/LpExp.mdb"
            ' Big 5 is listed first and copies every Big 1 expense row, plus the extra Mdl 4 Sml 7
            ' row.
            If big = 5 Then
                ' 土地改良, listed first: 国土交通省's rows, and Mdl 4 Sml 7 for its 2020 layout (place group 180px wide).
                Exec(exp, "INSERT INTO Exp_Ind (ID, Big, Name, Visible) VALUES (0, 5, '土地改良', -1)")
                Exec(exp, "INSERT INTO Expenses (Big, Mdl, Sml, 経費Name, 経費ToolTip, Name1, Field1, Field2, Field3, Field4, Field5, Field6, 式Name) SELECT 5, Mdl, Sml, 経費Name, 経費ToolTip, Name1, Field1, Field2, Field3, Field4, Field5, Field6, 式Name FROM Expenses WHERE Big = 1")
                Exec(exp, "INSERT INTO Expenses (Big, Mdl, Sml, 経費Name) VALUES (5, 4, 7, '')")
            End If
            ' The standard offers the 大都市 correction (Mdl 27); 国土交通省 keeps its 2019 layout (place group 170px wide).
            Exec(exp, "INSERT INTO Expenses (Big, Mdl, Sml, 経費Name, 経費ToolTip, Field1) VALUES (" & big & ", 27, -1, '大都市補正', '', ''), (" & big & ", 27, 0, 'なし', '', ''), (" & big & ", 27, 1, 'あり', '', '')")
            ConstInfo(f, "10000000")
            Dim combo As Drawing.Rectangle, group As Drawing.Size, shown As Boolean, needed As Integer
            ExpMain(f, Sub(x)
                           Dim c As ComboBox = Ctl(Of ComboBox)(x, "ComboDaitoshi")
                           shown = c.Visible
                           combo = c.Bounds
                           group = Ctl(Of GroupBox)(x, "GroupBasyo").ClientSize
                           ' The needed width is the text 大都市 plus a scroll bar width, standing in
                           ' for the drop-down button.
                           needed = TextRenderer.MeasureText("大都市", c.Font).Width + SystemInformation.VerticalScrollBarWidth
                       End Sub)
            ' Shown, inside its group and wide enough for 大都市 beside its drop-down button.
            Assert.True(shown)
            Assert.True(combo.Width >= needed)
            ' Bounds are given in the group's coordinates, so they are tested against the group's
            ' client area placed at the origin.
            Assert.True(New Drawing.Rectangle(Drawing.Point.Empty, group).Contains(combo))
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub CorrectionChecksChangeTheRatesTheyFeed()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            Dim sabou As Boolean
            ExpMain(f, Sub(x)
                           Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(x, "GridKousyu")
                           ' The row whose Sml is 8 is the 砂防工事 work type, and choosing it enables
                           ' the 砂防 check.
                           ClickCell(g, g.FindRow("8", 0, g.Cols("Sml").Index, True, True, False))
                           sabou = Ctl(Of CheckBox)(x, "CheckHoseiSabou").Enabled
                           ' All four correction checks are ticked, so the two rates below include
                           ' every factor.
                           For Each n As String In {"CheckHoseiSabou", "CheckHoseiIct", "CheckHisaiRoumu", "CheckHoseiHoliday"}
                               Ctl(Of CheckBox)(x, n).Checked = True
                           Next
                       End Sub)
            Assert.True(sabou)
            ' 砂防工事 23.10% × ICT 1.2 = 27.72, × 被災地 1.5 × 週休２日 1.02 = 42.41%;
            ' (46.20% + 砂防 2.00) × ICT 1.1 = 53.02, × 被災地 1.2 × 週休２日 1.05 = 66.81%.
            Assert.Equal(Math.Floor(LineTotal(f, "1000") * 0.4241D / 1000D) * 1000D, LineTotal(f, "1001"))
            Assert.Equal(Math.Floor(LineTotal(f, "2000") * 0.6681D / 1000D) * 1000D, LineTotal(f, "2001"))
            For Each c As String In {"工種区分：砂防工事", "砂防構造物の補正：対象", "被災地労働補正：対象", "週休２日補正：対象", "ICT導入補正：対象"}
                Assert.Contains(c, f.LabelExpMain.Text)
            Next
        Finally
            Finish(f)
        End Try
    End Sub

    <Fact>
    Public Sub ReopenedJobKeepsItsBreakdownLevels()
        Dim f As FormHead = StartWithJob()
        Dim p As String = TempDir() & "008levels.MLMP"   ' a folder of its own: Mono's file dialog lists it, and /tmp changes meanwhile
        Try
            ' The level text is the clip of columns 4 to 8 for rows 1 to 12, followed by the count
            ' of merged ranges, so both the text and the merges are compared.
            Dim levels = Function() String.Join("|", Enumerable.Range(1, 12).Select(Function(r) f.GridHead0.GetCellRange(r, 4, r, 8).Clip)) & "|" & f.GridHead0.MergedRanges.Cast(Of Object)().Count()
            Dim saved As String = levels()
            Assert.Contains("直接工事費" & vbTab & "直接工事費", saved)
            AnswerFileDialog(p)
            Click(f, "ButtonSave")
            AnswerFileDialog(p)
            Click(f, "ButtonLoad")
            Assert.Equal(saved, levels())
        Finally
            Finish(f)
            IO.File.Delete(p)
        End Try
    End Sub
    <Fact>
    Public Sub SavedJobKeepsTheFourthConstructionBasedPrice()
        Dim f As FormHead = Start()
        Dim d As String = TempDir()   ' a folder of its own: Mono's file dialog lists it
        Try
            IO.File.Copy(AppDir & "File/LpEmptyMinPrice.mdb", d & "used.MLMP")
            ' A job file is seeded with A0001's third and fourth construction-based prices.
            ' Loading it and saving it again must carry the fourth price over.
            Exec(d & "used.MLMP", "INSERT INTO Setting VALUES (2, '制限価格MakeYear', '', 2023), (2, '制限価格MakeKeihi', '2023年度', 0); INSERT INTO UsedEntry (Code, KUsedPrice3, KUsedPrice4) VALUES ('A0001', 300, 400);")
            AnswerFileDialog(d & "used.MLMP")
            Click(f, "ButtonLoad")
            AnswerFileDialog(d & "saved.MLMP")
            Click(f, "ButtonSave")
            Assert.Equal(400D, CDec(Scalar(d & "saved.MLMP", "SELECT KUsedPrice4 FROM UsedEntry WHERE Code='A0001'")))
        Finally
            Finish(f)
        End Try
    End Sub
    <Fact>
    Public Sub ExpenseConditionListsShowTheirNames()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            Dim name As String = "", shown As Integer = -1, needed As Integer = 0
            Dim marks As New List(Of Drawing.Color)
            ExpMain(f, Sub(x)
                           Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(x, "GridKousyu")
                           ' The first data row of the name column holds the work type's name.
                           name = CStr(g(g.Rows.Fixed, "Name"))
                           For r As Integer = g.Rows.Fixed To g.Rows.Fixed + 1
                               marks.Add(DirectCast(g.GetCellImage(r, g.Cols("Opt").Index), Drawing.Bitmap).GetPixel(7, 7))
                           Next
                           ' The cell's drawn width is compared with the measured text width, so a
                           ' clipped name fails the check.
                           shown = g.GetCellRect(g.Rows.Fixed, g.Cols("Name").Index).Width
                           needed = TextRenderer.MeasureText(name, g.Font).Width
                       End Sub)
            ' The name column (width 1) is the one the grid extends, not the hidden ToolTip column after it.
            Assert.Equal("一般土木工事", name)
            Assert.True(shown >= needed)
            ' The chosen work type's option mark is not the other's.
            Assert.NotEqual(marks(0), marks(1))
        Finally
            Finish(f)
        End Try
    End Sub
End Class
