''' <summary>The rules the jobs rest on.</summary>
Public Class RuleTests

    <Fact>
    Public Sub Name_EmptyOrExistingIsRefused()
        Start()
        Try
            ' Each pass installs nothing new; the empty name and the name of the set that Start
            ' installs must both be refused. The list from Answer must then hold exactly one
            ' message, answered with OK, and step 2 must stay hidden.
            For Each s As String In {"", "2023年度"}
                Dim said As List(Of String) = Answer(DialogResult.OK)
                ToStep2(s)
                Assert.Single(said)
                Assert.False(frmCombine2.Visible)
            Next
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Name_WhoseFullWidthFormExistsIsRefused()
        ' The folder is made with the full-width colon. Typing the half-width form 新:1 is turned
        ' into full width before the check, so it collides with this folder.
        Start("新：1")   ' a set named 新:1 made earlier
        Try
            Dim said As List(Of String) = Answer(DialogResult.OK)
            ToStep2("新:1")
            Assert.Single(said)
            Assert.False(frmCombine2.Visible)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Choose_Rows1And6AreLocked()
        Start()
        Try
            Dim g As C1.Win.C1FlexGrid.C1FlexGrid = ToStep2("固定").gridData
            ' Editing must switch off on rows 1 and 6 and back on for row 5. The last check shows
            ' the flag is set anew on each selection rather than left off.
            g.Select(6, 2)
            Assert.False(g.AllowEditing)
            g.Select(1, 2)
            Assert.False(g.AllowEditing)
            g.Select(5, 2)
            Assert.True(g.AllowEditing)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Choose_CountyRowHidesOnlyWhenTheBaseHasNoPrices()
        Dim sFile As String = Start()
        ' Cri_KB is emptied in 2023年度 only, so the set that is the base at load has no such prices
        ' and row 9 must be hidden.
        Exec(sFile & "2023年度/LpCri.mdb", "DELETE FROM Cri_KB;")
        Try
            Assert.False(ToStep2("県1").gridData.Rows(9).Visible)
        Finally
            Quit()
        End Try
        ' both sets with prices: the row shows whichever set is the base at load
        sFile = Start()
        ' Start installs fresh copies, so 2023年度 has its Cri_KB rows again. One row added to the
        ' older set gives both sets prices.
        Exec(sFile & "2023年度旧版/LpCri.mdb", "INSERT INTO Cri_KB (Code) VALUES ('0101000001');")
        Try
            Assert.True(ToStep2("県2").gridData.Rows(9).Visible)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Combine_RenumbersCriIndByIndexHeadings()
        Dim sFile As String = Start()
        Try
            ' base 2023年度旧版 (its market block lies before the materials), labour from 2023年度
            Dim f2 As FormCombine2 = ToStep2("番号")
            f2.cboStandard.SelectedItem = "2023年度旧版"
            f2.gridData(4, 2) = "2023年度"
            ' Yes answers the confirmation and OK the closing message. These are the two messages
            ' the combine test counts.
            Answer(DialogResult.Yes, DialogResult.OK)
            f2.cmdNext.PerformClick()
            ' The first two headings take IDs 1 and 101. Each later heading starts a block at a
            ' multiple of 10000 plus 1: 10001, 20001, 30001, 40001.
            Assert.Equal("1,0101000000;101,0102000000;10001,8200000000;20001,8100000000;30001,8101000000;40001,9600000000",
                         Rows(sFile & "番号/LpCri.mdb", "SELECT ID, StrtCode FROM Cri_Ind ORDER BY ID"))
        Finally
            Quit()
        End Try
    End Sub
End Class
