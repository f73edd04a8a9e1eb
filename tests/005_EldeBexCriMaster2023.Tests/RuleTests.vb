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

    <Fact>
    Public Sub PriceNameDialogStaysOpenAfterItsLengthCheck()
        Dim said As List(Of String) = Nothing
        WhenShown(Of dlgPriceName)(Sub(d)
                                       Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "gridCriName")
                                       Type(g, 4, 1, "福岡")
                                       Type(g, 6, 1, New String("長"c, 70))
                                       said = Answer(DialogResult.OK)
                                       Click(d, "cmdOK")
                                       WhenShown(Of dlgPriceName)(Sub(d2)
                                                                      Type(g, 6, 1, "仙台")
                                                                      Click(d2, "cmdOK")
                                                                  End Sub)
                                   End Sub)
        main.mnuEditPriceName.PerformClick()
        Assert.Equal("単価6の名称が長すぎます。", said.Single())
        Assert.Equal({"福岡", "仙台"}, {gsPriceName(3), gsPriceName(5)})
    End Sub

    <Fact>
    Public Sub AddDialogStaysOpenAfterItsNameCheck()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim said As List(Of String) = Nothing
        WhenShown(Of dlgEditCri)(Sub(d)
                                     Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "grid")
                                     Type(g, 0, 1, "")
                                     Type(g, 3, 1, "4800")
                                     said = Answer(DialogResult.OK)
                                     Click(d, "cmdOK")
                                     WhenShown(Of dlgEditCri)(Sub(d2)
                                                                  Type(g, 0, 1, "割栗石")
                                                                  Click(d2, "cmdOK")
                                                              End Sub)
                                 End Sub)
        main.mnuEditLineAdd.PerformClick()
        Assert.Equal("名称を入力してください。", said.Single())
        Assert.Equal("4800", Live("SELECT Price1 FROM Cri WHERE cName='割栗石'"))
    End Sub
End Class
