''' <summary>
''' These tests open the unit-price catalogue (FormIntoCri) from a special-price sheet through
''' ClassSpecialB.ShowForm, drive it in a callback and then check its grids or the databases it
''' writes. InCatalogue queues every form handler with OnForm before the call that shows that form.
''' The FormSpe handler is queued before ShowForm, and the FormIntoCri handler before the
''' double-click that opens the catalogue. Each test starts from databases made by MakeDatabases.
''' Results are read back from LpVal.mdb (Val150s), LpWork.mdb (_Public) or the visible CODE cells
''' of a grid.
''' </summary>
Public Class CatalogueTests

    <Fact>
    Public Sub PriceGrid_SearchTwoKeywords_UnitCheck_PutsPickedPriceInSheet()
        Dim sDir As String = MakeDatabases()
        Dim names As New List(Of String)
        ' Passing "ButtonOK" closes the catalogue and the sheet with OK, so sCode is the code
        ' ShowForm returns for the price placed in the sheet.
        Dim sCode As String = InCatalogue(NewSpe(sDir), Sub(c)
                                                            Ctl(Of TabControl)(c, "tabPage").SelectedIndex = 1
                                                            Ctl(Of ComboBox)(c, "cboFind0").Text = "作業員"
                                                            Ctl(Of ComboBox)(c, "cboFind1").Text = "特殊"
                                                            Ctl(Of ComboBox)(c, "cboCase").SelectedIndex = 1            ' OR, AND
                                                            Click(c, "cmdFind0")
                                                            Dim gf = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridFind")
                                                            ' Rows before Rows.Fixed are headers. An index
                                                            ' heading has no code, so it shows up as a name
                                                            ' followed by a bare "/".
                                                            For r As Integer = gf.Rows.Fixed To gf.Rows.Count - 1
                                                                names.Add(gf(r, "NAME") & "/" & gf(r, "CODE"))
                                                            Next
                                                            ' The last row is the price itself, below its
                                                            ' heading, so that price is the one picked.
                                                            gf.Row = gf.Rows.Count - 1
                                                            ' This is queued here, but the check dialog only
                                                            ' appears when InCatalogue's handler clicks ButtonOK
                                                            ' on the catalogue.
                                                            OnForm(Of FormIntoCriCheck)(Sub(k) Click(k, "ButtonOK"))   ' 人 ≠ 回
                                                        End Sub, "ButtonOK")
        Assert.Equal({"労務単価 / 労務 / 土木一般 / 特殊作業員/", "特殊作業員/8101000001"}, names)   ' index heading, then the price
        ' ShowForm's code keys the Val150s row, whose Code begins with the ten-digit code of the
        ' picked price.
        Assert.Contains("8101000001", Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT substr(Code,1,10) FROM Val150s WHERE ValCode='" & sCode & "'"))
        ' Both search keywords are kept in _Public, the first under ID 851 and the second under ID
        ' 901.
        Assert.Equal({"作業員", "特殊"}, Query(IO.Path.Combine(sDir, "LpWork.mdb"), "SELECT LclStr1 FROM _Public WHERE ID IN (851,901) ORDER BY ID"))
    End Sub

    ''' <summary>単価の組込画面を特殊代価の単価表から開き、act の後は両方を sButton で閉じる。戻り値は ShowForm の代価コード</summary>
    Private Shared Function InCatalogue(ByVal spe As ClassSpecialB, ByVal act As Action(Of FormIntoCri), Optional ByVal sButton As String = "ButtonCancel") As String
        OnForm(Of FormSpe)(Sub(f)
                               ' The grid is searched through all nested controls, and Single
                               ' fails unless exactly one control has that name.
                               Dim g As Control = f.Controls.Find("gridCri_1", True).Single()
                               OnForm(Of FormIntoCri)(Sub(c)
                                                          act(c)
                                                          ' closed once shown again: a click of act's that closed it is seen
                                                          OnForm(Of FormIntoCri)(Sub(c2) Click(c2, sButton))
                                                      End Sub)
                               ' The pointer moves to (30,25) before the double-click, so the
                               ' double-click acts on the cell there, and that opens the
                               ' catalogue.
                               Invoke(g, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 30, 25, 0))
                               Invoke(g, "OnDoubleClick", EventArgs.Empty)
                               ' Runs after the catalogue has closed, and closes the sheet with
                               ' the same button.
                               Click(f, sButton)
                           End Sub)
        Using parent As New Form
            ' Returns the code only after both forms are closed by the queued handlers; the parent
            ' form is disposed afterwards.
            Return spe.ShowForm("150100000001", "15010000002000301", parent, "", "", 0, "", "")
        End Using
    End Function

    ''' <summary>
    ''' Collects the CODE of each visible data row and joins them with commas. A heading row gives
    ''' an empty entry, so a heading followed by one price reads ",9700000001".
    ''' </summary>
    Private Shared Function Codes(ByVal g As C1.Win.C1FlexGrid.C1FlexGrid) As String
        Dim l As New List(Of String)
        For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
            If g.Rows(r).Visible Then l.Add(CStr(g(r, "CODE")))
        Next
        Return String.Join(",", l)
    End Function

    <Fact>
    Public Sub RelatedIndex_JumpsFromSekisanToKensetuIndex()
        Dim sKind As String = "", sList As String = ""
        InCatalogue(NewSpe(MakeDatabases()), Sub(c)
                                                 Dim g0 = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridCriGroup0")
                                                 g0.Row = 2                                           ' 材料単価 - 積算資料
                                                 Click(c, "cmdCriChangeViewKB")
                                                 ' After the view change, column 1 of the selected
                                                 ' row names the related index.
                                                 sKind = CStr(g0(g0.Row, 1))
                                                 sList = Codes(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridCriList"))
                                             End Sub)
        Assert.Equal("材料単価 - 建設物価", sKind)
        Assert.Equal("010100000000001", sList)
    End Sub

    <Fact>
    Public Sub MadeTab_StaffMode_ShowsUsedPricesOfChosenKind()
        Dim spe As ClassSpecialB = NewSpe(MakeDatabases())
        ' In StaffMode the MADE tab lists DataTableUsedCri, so the two rows added below are what
        ' it can show.
        spe.StaffMode = True
        spe.DataTableUsedCri.Rows.Add("8100000001", "普通作業員", "", "人", 19800)
        spe.DataTableUsedCri.Rows.Add("0101000001", "ポルトランドセメント", "普通 袋物 25kg", "袋", 780)
        Dim sMade As String = ""
        InCatalogue(spe, Sub(c)
                             Dim t = Ctl(Of TabControl)(c, "tabPage")
                             t.SelectedTab = t.TabPages.Cast(Of TabPage).Single(Function(p) CStr(p.Tag) = "MADE")
                             ' Choosing the material kind leaves the cement row and hides the
                             ' labour row 8100000001.
                             Ctl(Of RadioButton)(c, "optMade2").Checked = True               ' 材料
                             sMade = Codes(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridMade"))
                         End Sub)
        Assert.Equal("0101000001", sMade)
    End Sub

    <Fact>
    Public Sub EnterInSearchBox_SearchesAndKeepsTheCatalogueOpen()
        Dim sDir As String = MakeDatabases()
        Dim sFound As String = "", result As DialogResult
        InCatalogue(NewSpe(sDir), Sub(c)
                                      Dim t = Ctl(Of TabControl)(c, "tabPage")
                                      t.SelectedTab = t.TabPages.Cast(Of TabPage).Single(Function(p) CStr(p.Tag) = "FIND")   ' focuses cboFind0
                                      Dim cbo = Ctl(Of ComboBox)(c, "cboFind0")
                                      cbo.Text = "2t"
                                      cbo.PreProcessControlMessage(Message.Create(cbo.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))   ' Enter, as the message loop hands a key press on (WM_KEYDOWN)
                                      sFound = Codes(Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridFind"))
                                      result = c.DialogResult
                                  End Sub)
        ' Enter runs the search but does not close the catalogue, so no DialogResult is set.
        Assert.Equal(DialogResult.None, result)
        Assert.Equal(",9700000001", sFound)                                                      ' index heading, then the price
        ' The keyword typed before Enter is saved under ID 851, as in the search that uses the
        ' button.
        Assert.Equal({"2t"}, Query(IO.Path.Combine(sDir, "LpWork.mdb"), "SELECT LclStr1 FROM _Public WHERE ID=851"))
    End Sub

    <Fact>
    Public Sub UnitCheckCancelledAfterATabChange_KeepsTheCatalogueOpen()
        Dim sDir As String = MakeDatabases()
        Dim sCode As String = InCatalogue(NewSpe(sDir), Sub(c)
                                                            Dim t = Ctl(Of TabControl)(c, "tabPage")
                                                            ' The tab change from FIND back to CRI comes before
                                                            ' the pick, so the unit check is tested after a tab
                                                            ' change.
                                                            For Each sTag As String In {"FIND", "CRI"}
                                                                t.SelectedTab = t.TabPages.Cast(Of TabPage).Single(Function(p) CStr(p.Tag) = sTag)
                                                            Next
                                                            Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridCriGroup0").Row = 1   ' 労務単価
                                                            Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridCriGroup3").Row = 2   ' 特殊作業員 (人 ≠ 回)
                                                            ' The first check is cancelled, which must leave the
                                                            ' catalogue open. The second OK click raises the
                                                            ' check again, and that one is accepted.
                                                            OnForm(Of FormIntoCriCheck)(Sub(k) Click(k, "ButtonCancel"))
                                                            Click(c, "ButtonOK")
                                                            OnForm(Of FormIntoCriCheck)(Sub(k) Click(k, "ButtonOK"))
                                                        End Sub, "ButtonOK")
        Assert.Contains("8101000001", Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT substr(Code,1,10) FROM Val150s WHERE ValCode='" & sCode & "'"))
    End Sub

End Class
