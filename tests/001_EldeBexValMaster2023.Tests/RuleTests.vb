''' <summary>Rules and error paths the jobs rest on.</summary>
Public Class RuleTests
    <Fact>
    Public Sub LockedCellsRefuseEditing()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Dim list = Grid(f, "gridValList")
            Grid(f, "gridSmlValIndex").Row = 2
            ' 人力掘削, then the special item 特殊掘削 whose prices are greyed.
            Assert.Equal({"人力掘削", "特"}, {list(2, 2), list(3, 0)})
            Assert.False(EditCell(list, 3, 5, "1"))
            ' Columns left of the prices are the staff's only.
            Assert.False(EditCell(list, 2, 2, "x"))
            Assert.Equal("人力掘削", Live("SELECT vName FROM Val150 WHERE Code='1501000000200010'"))
        End Using
    End Sub

    <Fact>
    Public Sub UserSortOrderIsClampedAndShifted()
        Using ui As New Ui
            Dim f As frmMain = Start()
            Ctl(Of ComboBox)(f, "cboSuperTopValIndex").SelectedIndex = 1
            ' 9 is more than any other row holds, so B takes 1 and A moves down to 2.
            Assert.True(EditCell(Grid(f, "gridValList"), 3, 12, "9"))
            Assert.Equal(2L, CLng(Live("SELECT SortOrder FROM Val160 WHERE vName='ユーザー代価A'")))
            Assert.Equal(1L, CLng(Live("SELECT SortOrder FROM Val160 WHERE vName='ユーザー代価B'")))
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutTheSettingsDatabaseSaysSo()
        Using ui As New Ui
            MakeData()
            File.Delete(Path.Combine(AppDir, "File", "LpSet.mdb"))
            Fresh()
            Global.EldeBex.ValMaster2023.My.MyProject.Forms.frmMain.Show()
            Assert.Contains(ui.Messages, Function(m) m.StartsWith("File\LpSet.mdb(設定)ファイルが見つかりません。"))
        End Using
    End Sub
End Class
