''' <summary>
''' Drives the generic sheet FormSpe for SPE_CODE and VAL_CODE through ShowForm, answering it from
''' OnForm watchers armed before each modal call. OK writes a 120-character code with its Val150
''' row, its breakdown and a SpeHistory row, and in staff mode a second history row in LpWork's
''' _SpeHistory. Cancel returns "" and writes nothing. "AUTO" and book-condition text compute the
''' sheet without a dialog. The remaining tests cover a child sheet opened from a parent's button
''' and a saved code reopened with its inputs.
''' </summary>
Public Class SpecialTests

    Private Const SPE_CODE As String = "150100000001"
    Private Const VAL_CODE As String = "15010000002000301"

    <Fact>
    Public Sub Generic_DialogOk_WritesSheetHistoryAndUsedPricesThroughTheHostsConnections()
        Dim sDir As String = MakeDatabases()
        ' Two separate database folders are built. The assertions read sDir, which only the
        ' handed-in connections point to, so every row they find was written through those
        ' connections.
        Dim spe As ClassSpecialB = NewSpe(MakeDatabases())   ' its paths name other databases than the connections
        spe.StaffMode = True   ' the history also goes to LpWork, for the year LpSet gives
        Dim cons = {"2023年度/LpVal", "2023年度/LpCri", "LpSet", "LpWork"}.Select(Function(s) New ClassHandleDatabase With {.ConnectionPath = IO.Path.Combine(sDir, s & ".mdb")}.GetCon()).ToArray()   ' the library's own OleDb type
        ' The connections are opened before they are handed over with the SetDb calls.
        For Each c In cons : c.Open() : Next
        spe.SetDbLpVal(cons(0)) : spe.SetDbLpCri(cons(1)) : spe.SetDbLpSet(cons(2)) : spe.SetDbLpWork(cons(3))
        Dim said As New List(Of String)
        ' Progress messages are collected so the test can check that the history step reported
        ' itself.
        AddHandler spe.Progress, Sub(sender, e) said.Add(e.Progress)
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        OnForm(Of FormSpe)(Sub(f)
                               f.Controls.Find("cboList_2", True).OfType(Of ComboBox).Single().SelectedIndex = 1   ' 硬土
                               ' The 3 typed into txt_3 leads to quantity 6 for 8101000001 in the
                               ' breakdown.
                               f.Controls.Find("txt_3", True).Single().Text = "3"
                               Click(f, "ButtonOK")
                           End Sub)
        Dim sCode As String
        Using parent As New Form
            sCode = spe.ShowForm(SPE_CODE, VAL_CODE, parent, "", "", 0, "", "")
        End Using
        Assert.Equal(120, sCode.Length)
        Assert.StartsWith(VAL_CODE & SPE_CODE & "01", sCode)
        Assert.Equal({"硬土"}, Query(sVal, "SELECT vStand FROM Val150 WHERE Code='" & sCode & "'"))
        Assert.Equal({"8101000001 6"}, Query(sVal, "SELECT Code & ' ' & Quantity FROM Val150s WHERE ValCode='" & sCode & "' AND Code='8101000001'"))
        Assert.Equal({SPE_CODE}, Query(sVal, "SELECT Special FROM SpeHistory WHERE Code='" & sCode & "'"))
        Assert.Equal({SPE_CODE}, Query(IO.Path.Combine(sDir, "LpWork.mdb"), "SELECT Special FROM _SpeHistory WHERE Code='" & sCode & "'"))
        Assert.Contains("履歴を作成中...", said)
        ' Saving also adds the used price 9700000001 to the host's DataTableUsedCri.
        Assert.Contains(spe.DataTableUsedCri.Rows.Cast(Of DataRow), Function(r) r("Code").ToString.StartsWith("9700000001"))
    End Sub

    <Fact>
    Public Sub Generic_Cancel_ReturnsEmptyAndWritesNothing()
        Dim sDir As String = MakeDatabases()
        OnForm(Of FormSpe)(Sub(f) Click(f, "ButtonCancel"))
        Using parent As New Form
            Assert.Equal("", NewSpe(sDir).ShowForm(SPE_CODE, VAL_CODE, parent, "", "", 0, "", ""))
        End Using
        Assert.Empty(Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT Code FROM SpeHistory"))
    End Sub

    <Fact>
    Public Sub AutoCalc_WithoutDialog_WritesSheet()
        Dim sDir As String = MakeDatabases()
        Dim sCode As String
        Using parent As New Form
            ' With "AUTO" as the fourth argument no dialog opens, so no watcher is armed; a dialog
            ' would block the test.
            sCode = NewSpe(sDir).ShowForm(SPE_CODE, VAL_CODE, parent, "AUTO", "", 0, "", "")
        End Using
        Assert.Equal(120, sCode.Length)
        ' LIKE '81%' restricts the check to breakdown codes starting with 81, and the automatic
        ' result holds 8100000001 among them.
        Assert.Equal({"8100000001"}, Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT Code FROM Val150s WHERE ValCode='" & sCode & "' AND Code LIKE '81%'"))
    End Sub

    <Fact>
    Public Sub BookAutoCalc_SheetWithTextBox_WritesSheetOfTheBookText()
        Dim sDir As String = MakeDatabases()
        Dim sCode As String
        Using parent As New Form
            ' Both parts of the book text are given here. With 土質硬土 alone, ErrorPathTests gets ""
            ' back for the same codes.
            sCode = NewSpe(sDir).ShowForm(SPE_CODE, VAL_CODE, parent, "", "", 0, "", "土質硬土 運搬2t")
        End Using
        Assert.Equal({"硬土"}, Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT vStand FROM Val150 WHERE Code='" & sCode & "'"))
    End Sub

    <Fact>
    Public Sub ChildButton_ChildOkFillsParentRow_FormsEnabledAgain()
        Dim sDir As String = MakeDatabases()
        Dim bParentEnabled As Boolean
        OnForm(Of FormSpe)(Sub(p)
                               ' The child watcher is armed with notThis = p before btn_2 is
                               ' clicked, so it catches the second FormSpe and not the parent.
                               OnForm(Of FormSpe)(Sub(c)   ' the child opens over the parent
                                                      Ctl(Of TextBox)(c, "txt_2").Text = "4"
                                                      Click(c, "ButtonOK")
                                                  End Sub, p)
                               Click(p, "btn_2")
                               ' Enabled is read after the child has closed, which shows that the
                               ' parent is usable again once the child has finished.
                               bParentEnabled = p.Enabled
                               ' The parent's OK handler is called directly because the test stays
                               ' on the UI thread inside the timer.
                               p.ButtonOK_Click(p, EventArgs.Empty)
                           End Sub)
        Dim sCode As String, sChild As String
        Using host As New Form
            ' The host is shown so that its Enabled state while ShowForm runs is real, and the
            ' assertion afterwards sees it restored.
            host.Show()
            sCode = NewSpe(sDir).ShowForm("150100000003", "15010000002000303", host, "", "", 0, "", "")
            Assert.True(host.Enabled)
        End Using
        Assert.True(bParentEnabled)
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        ' The parent's breakdown holds a single row, whose code is the child sheet's saved code.
        sChild = Query(sVal, "SELECT Code FROM Val150s WHERE ValCode='" & sCode & "'").Single()
        Assert.StartsWith("15010000002000302150100000002", sChild)
        Assert.Equal({"8100000001 4"}, Query(sVal, "SELECT Code & ' ' & Quantity FROM Val150s WHERE ValCode='" & sChild & "'"))
    End Sub

    <Fact>
    Public Sub Generic_ReopenSavedCodeInStaffMode_ShowsSavedInputs()
        Dim sDir As String = MakeDatabases()
        Dim spe As ClassSpecialB = NewSpe(sDir)
        spe.StaffMode = True   ' the history also goes to LpWork's _SpeHistory, which a saved code reopens from (year 2023)
        OnForm(Of FormSpe)(Sub(f)
                               Ctl(Of ComboBox)(f, "cboList_2").SelectedIndex = 1   ' 硬土
                               Ctl(Of TextBox)(f, "txt_3").Text = "3"
                               Click(f, "ButtonOK")
                           End Sub)
        Dim sCode As String, sShown As String = ""
        Using parent As New Form
            sCode = spe.ShowForm(SPE_CODE, VAL_CODE, parent, "", "", 0, "", "")
            ' The second watcher is armed only after the first ShowForm has returned, so it
            ' catches the reopened sheet and not the first one.
            OnForm(Of FormSpe)(Sub(f)
                                   Dim c As ComboBox = Ctl(Of ComboBox)(f, "cboList_2"), t As TextBox = Ctl(Of TextBox)(f, "txt_3")
                                   sShown = c.Visible & " " & c.Text & " " & t.Visible & " " & t.Text
                                   Click(f, "ButtonOK")
                               End Sub)
            ' Passing the saved code as the value code reopens it, and the sheet restores its
            ' inputs from the staff history.
            spe.ShowForm(SPE_CODE, sCode, parent, "", "", 0, "", "")
        End Using
        Assert.Equal({SPE_CODE}, Query(IO.Path.Combine(sDir, "LpWork.mdb"), "SELECT Special FROM _SpeHistory WHERE Code='" & sCode & "'"))
        Assert.Equal("True 硬土 True 3", sShown)
    End Sub

End Class
