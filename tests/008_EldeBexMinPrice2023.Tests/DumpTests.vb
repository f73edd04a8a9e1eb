''' <summary>The CSV dumps the data classes write to the desktop.</summary>
Public Class DumpTests
    <Fact>
    Public Sub BreakdownDumpKeepsTextWithCommasInItsColumn()
        Dim h As New classDataHead
        h.Add()
        h.hName = "土工,掘削"
        h.Outline1 = "幅""2m"""
        ' The dump is written to the desktop folder, which is created first in case it does not
        ' exist.
        Dim field As Func(Of String, String) = Dumped("clsHead.csv", AddressOf h.SaveFile)
        Assert.Equal("土工,掘削", field("hName"))
        Assert.Equal("幅""2m""", field("Outline1"))
    End Sub

    <Fact>
    Public Sub UsedPriceDumpKeepsTextWithCommasInItsColumn()
        Dim u As New classDataUsedCris
        u.Add("A0001")
        u.Name = "鉄筋,加工"
        u.Outline1 = "幅""2m"""
        Dim field As Func(Of String, String) = Dumped("clsUsedCri.csv", AddressOf u.SaveFile)
        Assert.Equal("鉄筋,加工", field("Name"))
        Assert.Equal("幅""2m""", field("Outline1"))
    End Sub

    ''' <summary>Runs the dump and reads its first row back: as many fields as headings, each found by its heading.</summary>
    Private Shared Function Dumped(sFile As String, save As Action) As Func(Of String, String)
        Dim csv As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), sFile)
        Directory.CreateDirectory(Path.GetDirectoryName(csv))
        Try
            save()
            ' TextFieldParser honours quoted fields, so a comma or doubled quote inside a value
            ' reads back whole. Equal field counts show that no comma split a column.
            Using p As New FileIO.TextFieldParser(csv)
                p.SetDelimiters(",")
                Dim head As String() = p.ReadFields(), row As String() = p.ReadFields()
                Assert.Equal(head.Length, row.Length)
                ' A heading missing from the file gives IndexOf -1, and indexing with it then
                ' throws.
                Return Function(sName) row(Array.IndexOf(head, sName))
            End Using
        Finally
            ' The CSV is deleted in Finally, so a failed assertion does not leave it for the next
            ' test.
            File.Delete(csv)
        End Try
    End Function
End Class
