''' <summary>Rules and error paths the jobs rest on.</summary>
Public Class RuleTests
    Private ReadOnly main As frmMain = Program()

    <Fact>
    Public Sub VersionGateRefusesOtherVersion()
        Dim dir As String = Path.Combine(DataDir, "2019年度")
        Directory.CreateDirectory(dir)
        For Each f As String In {"LpCri", "LpVal", "LpBox"}
            File.Copy(Path.Combine(DataDir, "2023年度", f & ".mdb"), Path.Combine(dir, f & ".mdb"), True)
        Next
        Exec(Path.Combine(dir, "LpCri.mdb"), "UPDATE Version SET Ver='2019,1,0'")
        Dim said As List(Of String) = Answer(DialogResult.OK)
        Assert.Equal(1, CheckMdbVersion(dir & "\"))
        Assert.Contains("LpCri.mdb (単価)", said.Single())
        Assert.Contains("バージョンが違う", said.Single())
        Assert.Equal(0, CheckMdbVersion(Path.Combine(DataDir, "2023年度") & "\"))
    End Sub

    <Fact>
    Public Sub InCellCodeMustBeUnique()
        gbStaffMode = True
        Pick(frmTop.gridGroup0, "労務単価")
        Dim said As List(Of String) = Answer(DialogResult.OK)
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = frmTop.gridList
        Dim refused As Boolean = Not Type(g, 1, g.Cols("Code").Index, "8101000001")
        g.FinishEditing(True)
        gbStaffMode = False
        Assert.True(refused)
        Assert.Equal("コード番号が重複禁止です。", said.Single())
    End Sub
End Class
