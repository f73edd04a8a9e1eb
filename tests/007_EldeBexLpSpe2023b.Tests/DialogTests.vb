''' <summary>特殊代価の画面の中の仕事（上書き前の代価表・Info2・既定の履歴・グリッドのクリップボード）</summary>
Public Class DialogTests

    ''' <summary>
    ''' Shows the generic sheet for one fixed pair of codes, passing sBeforeVal as the earlier sheet
    ''' code, and returns what ShowForm returns. The OnForm watcher is armed first because ShowForm
    ''' blocks in its modal loop. act then runs on the open FormSpe, and if act left the form
    ''' visible, Cancel closes it so that ShowForm can return.
    ''' </summary>
    Private Shared Function Run(ByVal spe As ClassSpecialB, ByVal sBeforeVal As String, ByVal act As Action(Of FormSpe)) As String
        OnForm(Of FormSpe)(Sub(f)
                               act(f)
                               If f.Visible Then Click(f, "ButtonCancel")
                           End Sub)
        Using parent As New Form
            Return spe.ShowForm("150100000001", "15010000002000301", parent, "", "", 0, sBeforeVal, "")
        End Using
    End Function

    <Fact>
    Public Sub BeforeValButton_ShowsHostSheet()
        ' The host's tables stand for the earlier sheet: its header row, one breakdown row using
        ' code 8100000001 with quantity 0.5, and that code's name and unit. The earlier-sheet view
        ' joins these into its grid row.
        Dim spe As ClassSpecialB = NewSpe(MakeDatabases())
        spe.DataTableValCode.Rows.Add("15010000002000300", "特殊掘削", "旧条件", "", "1", "m3")
        spe.DataTableValSave.Rows.Add("15010000002000300", "8100000001", 2, "0.5")
        spe.DataTableUsedCri.Rows.Add("8100000001", "普通作業員", "", "人")
        Dim sName As String = "", sRow As String = ""
        Run(spe, "15010000002000300", Sub(f)
                                          Click(f, "ButtonShowBeforeVal")
                                          Dim b As FormBeforeVal = Application.OpenForms.OfType(Of FormBeforeVal)().Single()
                                          sName = b.LabelMakeValName.Text
                                          Dim g = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(b, "GridMakeVal")
                                          ' Row 2 of GridMakeVal is the breakdown row here. Its
                                          ' columns 0, 2 and 3 give the name, unit and quantity
                                          ' that the assertion expects, joined by slashes.
                                          sRow = g(2, 0) & "/" & g(2, 2) & "/" & g(2, 3)
                                      End Sub)
        Assert.Equal("特殊掘削", sName)
        Assert.Equal("普通作業員/人/0.5", sRow)
        Assert.Empty(Application.OpenForms.OfType(Of FormBeforeVal)())   ' unloaded at the end of ShowForm
    End Sub

    <Fact>
    Public Sub TitleWithInfo2_OpensExplanation()
        Dim sDir As String = MakeDatabases()
        ' Info2 sits under the year folder of the test databases. The explanation file is copied
        ' from the repository so that the title label has some text to open.
        IO.Directory.CreateDirectory(IO.Path.Combine(sDir, "2023年度", "Info2"))
        IO.File.Copy(IO.Path.Combine(RepoRoot, "File", "2023年度", "Info2", "soil.txt"), IO.Path.Combine(sDir, "2023年度", "Info2", "soil.txt"))
        Dim sText As String = ""
        Run(NewSpe(sDir), "", Sub(f)
                                  ' Calling OnClick through reflection runs the label's click
                                  ' handling as a user click would, since Label has no
                                  ' PerformClick.
                                  Invoke(Ctl(Of Label)(f, "lblTitle_2"), "OnClick", EventArgs.Empty)
                                  sText = Ctl(Of TextBox)(Application.OpenForms.OfType(Of FormInfo2)().Single(), "TextInfo").Text
                              End Sub)
        Assert.StartsWith("普通土：", sText)
    End Sub

    <Fact>
    Public Sub MakeDefaultHistory_WritesHistoryOfOpenSheet()
        Dim sDir As String = MakeDatabases()
        Dim spe As ClassSpecialB = NewSpe(sDir)
        Run(spe, "", Sub(f) spe.MakeDefaultHistory("150100000001", "15010000002000301"))
        ' LEN(History)>0 counts only rows whose history was actually filled in, not merely rows
        ' that exist.
        Assert.Equal({"150100000001"}, Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT Special FROM SpeHistory WHERE Code='15010000002000301' AND LEN(History)>0"))
    End Sub

    <Fact>
    Public Sub PriceGrid_CtrlC_CopiesCell_CtrlV_PastesIntoEditor()
        Dim sText As String = "", sPasted As String = ""
        Run(NewSpe(MakeDatabases()), "", Sub(f)
                                             Dim g = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "gridCri_1")
                                             g.Select(1, g.Cols("NAME").Index)
                                             Invoke(g, "OnKeyDown", New KeyEventArgs(Keys.C Or Keys.Control))
                                             sText = Clipboard.GetText()
                                             g.Select(1, g.Cols("PRICE").Index)
                                             ' The clipboard is set only after the copied text was
                                             ' read back, so the paste gets 15000 and not the
                                             ' copied row.
                                             Clipboard.SetText("15000")
                                             Invoke(g, "OnKeyDown", New KeyEventArgs(Keys.V Or Keys.Control))
                                             sPasted = g.Editor.Text
                                             ' Ending the edit closes the editor before Run's
                                             ' Cancel closes the form.
                                             g.FinishEditing(True)
                                         End Sub)
        Assert.Equal(String.Join(vbTab, "1", "9700000001", "トラック運搬", "2t", "回", "12,000"), sText)   ' the grid selects whole rows
        Assert.Equal("15000", sPasted)
    End Sub

End Class
