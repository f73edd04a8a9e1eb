Public Class PackageTests

    <Fact>
    Public Sub Package_ChosenAnswer_WritesSheetWithComponentsAndHistory()
        Dim sDir As String = MakeDatabases()
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        OnForm(Of FormPackageSpe)(Sub(f)
                                      Dim cbo As ComboBox = FindAll(Of ComboBox)(f).Single()
                                      cbo.SelectedIndex = cbo.Items.IndexOf("岩塊")
                                      Click(f, "ButtonOK")
                                  End Sub)
        Dim sCode As String
        Using parent As New Form
            sCode = NewSpe(sDir).ShowForm("P00001", "15010000004000001", parent, "", "", 0, "", "")
        End Using
        Assert.Equal(120, sCode.Length)
        Assert.StartsWith("1501000000400000100102", sCode)
        Assert.Equal({"1800 岩塊"}, Query(sVal, "SELECT PackageStandardPrice & ' ' & vStand FROM Val150 WHERE Code='" & sCode & "'"))
        Assert.Equal({"0000000101 0.4", "8101000001 1", "0000000104 0"}, Query(sVal, "SELECT Code & ' ' & Quantity FROM Val150s WHERE ValCode='" & sCode & "' ORDER BY ID"))
        Assert.Equal({"PACKAGE"}, Query(sVal, "SELECT History FROM SpeHistory WHERE Code='" & sCode & "'"))
    End Sub

End Class
