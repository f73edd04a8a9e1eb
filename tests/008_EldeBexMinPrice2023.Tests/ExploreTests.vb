Imports C1.Win.C1FlexGrid
Public Class ExploreTests
    <Fact>
    Public Sub Explore()
        Dim f As FormHead = Start()
        Try
            ConstInfo(f, "10000000")
            Console.WriteLine("info=" & f.LabelConstInfo.Text)
            WhenShown(Of DialogExpRateSelect)(Sub(d)
                                                  Dim g As C1FlexGrid = Ctl(Of C1FlexGrid)(d, "gridExpSelect")
                                                  Console.WriteLine("rows=" & g.Rows.Count)
                                                  g.Row = g.Rows.Fixed
                                                  WhenShown(Of FormExpCalc)(Sub(x) Click(x, "ButtonOK"))
                                                  Click(d, "cmdOK")
                                              End Sub)
            Click(f, "ButtonExpMain")
            Console.WriteLine("exp=" & f.LabelExpMain.Text)
            For r As Integer = 0 To f.GridHead0.Rows.Count - 1
                Console.WriteLine(r & ": " & CStr(f.GridHead0(r, 2)) & " | " & CStr(f.GridHead0(r, 8)) & " | " & CStr(f.GridHead1(r * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, 0))))
            Next
            Console.WriteLine("min=" & f.LabelMinPrice.Text)
        Finally
            Finish(f)
        End Try
    End Sub
End Class
