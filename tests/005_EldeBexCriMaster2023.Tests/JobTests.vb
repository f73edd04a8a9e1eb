Imports System.IO
Imports C1.Win.C1FlexGrid

''' <summary>One short test per job, each through the running program's own menus and forms.</summary>
Public Class JobTests
    Private ReadOnly main As frmMain = Program()

    <Fact>
    Public Sub BrowseKindBigMiddleSmallList()
        Assert.Contains("2023年度", main.Text)
        Pick(frmTop.gridGroup0, "材料単価 - 積算資料")
        Pick(frmTop.gridGroup2, "生コンクリート")
        Assert.Equal("普通コンクリート", frmTop.gridGroup3(frmTop.gridGroup3.Row, 3))
        Assert.Contains("0102000001", Column("Code"))
    End Sub

    <Fact>
    Public Sub FilterHidesUserRows()
        Pick(frmTop.gridGroup0, "材料単価 - 積算資料")
        frmTop.chkFilter2User.CheckState = CheckState.Unchecked
        Dim r As Integer = Column("Code").IndexOf("010100000001") + 1
        Assert.False(frmTop.gridList.Rows(r).Visible)
        frmTop.chkFilter2User.CheckState = CheckState.Checked
        Assert.True(frmTop.gridList.Rows(r).Visible)
    End Sub

    <Fact>
    Public Sub AddPriceRowThroughDialog()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        WhenShown(Of dlgEditCri)(Sub(d)
                                     Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "grid")
                                     g(0, 1) = "玉砂利"
                                     g(3, 1) = "5500"
                                     Click(d, "cmdOK")
                                 End Sub)
        main.mnuEditLineAdd.PerformClick()
        Assert.Equal("5500", Live("SELECT Price1 FROM Cri WHERE cName='玉砂利'"))
    End Sub

    <Fact>
    Public Sub EditDialogRefusesBadPrice()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = 1
        Dim said As List(Of String) = Nothing
        WhenShown(Of dlgEditCri)(Sub(d)
                                     said = Answer(DialogResult.OK)
                                     Assert.False(Type(Ctl(Of C1FlexGrid)(d, "grid"), 3, 1, "-5"))
                                     Ctl(Of C1FlexGrid)(d, "grid").FinishEditing(True)
                                     Click(d, "cmdCancel")
                                 End Sub)
        main.mnuEditLineEdit.PerformClick()
        Assert.Equal("０以上の値を入力してください。", said.Single())
    End Sub

    <Fact>
    Public Sub DeleteMovesRowToTrash()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        frmTop.gridList.Row = Column("Code").IndexOf("989000000002") + 1
        Answer(DialogResult.OK)
        main.mnuEditLineDel.PerformClick()
        Assert.Equal("", Live("SELECT Code FROM Cri WHERE Code='989000000002'"))
        Assert.Equal("砂", gclsDbBox.ExecuteScalarStr("SELECT bName FROM Cri WHERE Code='989000000002'"))
    End Sub

    <Fact>
    Public Sub SaveCommitsAndCloseAsks()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Assert.True(Type(frmTop.gridList, Column("Code").IndexOf("989000000001") + 1, frmTop.gridList.Cols("cUnit").Index, "袋"))
        Assert.True(gbNeedSave)
        Dim said As List(Of String) = Answer(DialogResult.Cancel)
        main.Close()
        Assert.True(main.Visible)
        Assert.Contains("変更を保存しますか", said.Single())
        Answer(DialogResult.OK)
        main.mnuFileSave.PerformClick()
        Assert.Equal("袋", Saved("2023年度/LpCri.mdb", "SELECT cUnit FROM Cri WHERE Code='989000000001'"))
    End Sub

    <Fact>
    Public Sub InCellPriceEditReachesDatabase()
        Pick(frmTop.gridGroup0, "労務単価")
        Assert.True(Type(frmTop.gridList, 1, frmTop.gridList.Cols("Price2").Index, "20500"))
        Assert.Equal("20500", Live("SELECT Price2 FROM Cri WHERE Code='8100000001'"))
        Assert.Equal(gsPriceDay, Live("SELECT PriceDay FROM Cri WHERE Code='8100000001'"))
    End Sub

    <Fact>
    Public Sub FindTwoKeywords()
        main.mnuEditFind.PerformClick()
        Ctl(Of ComboBox)(dlgFindTemp, "cbo0").Text = "セメント"
        Ctl(Of ComboBox)(dlgFindTemp, "cbo1").Text = "早強"
        Click(dlgFindTemp, "cmdFind")
        Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(dlgFindTemp, "grid")
        Dim codes As New List(Of String)
        For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
            For c As Integer = 0 To g.Cols.Count - 1
                codes.Add(CStr(g(r, c)))
            Next
        Next
        Assert.Contains("0101000002", codes)
        Assert.DoesNotContain("0101000001", codes)
        dlgFindTemp.Hide()
    End Sub

    <Fact>
    Public Sub VersionDialogShowsTitle()
        Dim text As String = Nothing
        WhenShown(Of DialogVersion)(Sub(d)
                                        text = Ctl(Of Label)(d, "LabelName1").Text
                                        d.Close()
                                    End Sub)
        main.mnuHelpVersion.PerformClick()
        Assert.StartsWith("単価管理2023 Version", text)
    End Sub
End Class
