Public Class CatalogueTests

    Private Shared Sub Invoke(ByVal c As Control, ByVal sMethod As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    <Fact>
    Public Sub PriceGrid_SearchTwoKeywords_UnitCheck_PutsPickedPriceInSheet()
        Dim sDir As String = MakeDatabases()
        Dim spe As ClassSpecialB = NewSpe(sDir)
        Dim names As New List(Of String), bChecked As Boolean
        OnForm(Of FormSpe)(
            Sub(f)
                Dim g As Control = f.Controls.Find("gridCri_1", True).Single()
                OnForm(Of FormIntoCri)(
                    Sub(c)
                        Ctl(Of TabControl)(c, "tabPage").SelectedIndex = 1
                        Ctl(Of ComboBox)(c, "cboFind0").Text = "作業員"
                        Ctl(Of ComboBox)(c, "cboFind1").Text = "特殊"
                        Ctl(Of ComboBox)(c, "cboCase").SelectedIndex = 1            ' OR, AND
                        Click(c, "cmdFind0")
                        Dim gf = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(c, "gridFind")
                        For r As Integer = gf.Rows.Fixed To gf.Rows.Count - 1
                            names.Add(gf(r, "NAME") & "/" & gf(r, "CODE"))
                        Next
                        gf.Row = gf.Rows.Count - 1
                        OnForm(Of FormIntoCriCheck)(Sub(k)
                                                                     bChecked = True
                                                                     Click(k, "ButtonOK")
                                                                 End Sub)   ' 人 ≠ 回
                        Click(c, "ButtonOK")
                    End Sub)
                Invoke(g, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 30, 25, 0))
                Invoke(g, "OnDoubleClick", EventArgs.Empty)
                Click(f, "ButtonOK")
            End Sub)
        Dim sCode As String
        Using parent As New Form
            sCode = spe.ShowForm("150100000001", "15010000002000301", parent, "", "", 0, "", "")
        End Using
        Assert.Equal({"労務単価 / 労務 / 土木一般 / 特殊作業員/", "特殊作業員/8101000001"}, names)   ' index heading, then the price
        Assert.True(bChecked)
        Assert.Contains("8101000001", Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT substr(Code,1,10) FROM Val150s WHERE ValCode='" & sCode & "'"))
        Assert.Equal({"作業員", "特殊"}, Query(IO.Path.Combine(sDir, "LpWork.mdb"), "SELECT LclStr1 FROM _Public WHERE ID IN (851,901) ORDER BY ID"))
    End Sub

End Class
