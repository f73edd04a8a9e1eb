''' <summary>The CSV dumps the data classes write to the desktop.</summary>
Public Class DumpTests
    <Fact>
    Public Sub BreakdownDumpKeepsTextWithCommasInItsColumn()
        Dim h As New classDataHead
        h.Add()
        h.hName = "土工,掘削"
        h.Outline1 = "幅""2m"""
        Dim csv As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "clsHead.csv")
        Directory.CreateDirectory(Path.GetDirectoryName(csv))
        Try
            h.SaveFile()
            Using p As New FileIO.TextFieldParser(csv)
                p.SetDelimiters(",")
                Dim head As String() = p.ReadFields(), row As String() = p.ReadFields()
                Assert.Equal(head.Length, row.Length)
                Assert.Equal("土工,掘削", row(Array.IndexOf(head, "hName")))
                Assert.Equal("幅""2m""", row(Array.IndexOf(head, "Outline1")))
            End Using
        Finally
            File.Delete(csv)
        End Try
    End Sub

    <Fact>
    Public Sub UsedPriceDumpKeepsTextWithCommasInItsColumn()
        Dim u As New classDataUsedCris
        u.Add("A0001")
        u.Name = "鉄筋,加工"
        u.Outline1 = "幅""2m"""
        Dim csv As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "clsUsedCri.csv")
        Directory.CreateDirectory(Path.GetDirectoryName(csv))
        Try
            u.SaveFile()
            Using p As New FileIO.TextFieldParser(csv)
                p.SetDelimiters(",")
                Dim head As String() = p.ReadFields(), row As String() = p.ReadFields()
                Assert.Equal(head.Length, row.Length)
                Assert.Equal("鉄筋,加工", row(Array.IndexOf(head, "Name")))
                Assert.Equal("幅""2m""", row(Array.IndexOf(head, "Outline1")))
            End Using
        Finally
            File.Delete(csv)
        End Try
    End Sub
End Class
