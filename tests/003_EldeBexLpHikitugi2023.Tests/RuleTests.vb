''' <summary>Rules the jobs rest on.</summary>
Public Class RuleTests

    <Fact>
    Public Sub PlantBoxes_SoilBoxCarriesOnlyThe9Rows_PlantingBoxOnlyThe1100To1599Rows()
        Dim src As String = MakeSource()
        ' One row of kind 901 (Code S) and one of kind 1200 (Code P), both offered in each of the
        ' two runs.
        Exec(src & "File/2022年度/LpVal.mdb", "INSERT INTO PlantTable ([ID], Kind, Col, HC, Code) VALUES (50, '901', 1, 0.1, 'S'), (51, '1200', 1, 0.1, 'P');")
        For Each manure As Boolean In {True, False}
            Dim tgt As String = MakeInstall("2023年度")
            SaveAll(False)
            ' The two plant boxes are set opposite each other. Each run therefore shows the one
            ' kind a box carries alone: 901 under gbSavePlantManure, 1200 under
            ' gbSavePlantBugakari.
            gbSavePlantManure = manure
            gbSavePlantBugakari = Not manure
            Carry(src, tgt)
            Dim kinds As Object = Scalar(tgt & "File/2023年度/LpVal.mdb", "SELECT group_concat(Kind) FROM PlantTable WHERE Kind IN ('901', '1200')")
            Assert.Equal(If(manure, "901", "1200"), kinds)
        Next
    End Sub

    <Fact>
    Public Sub SeatCount_IsReadFromTheCode_AnyCodeThatFailsItsChecksIsOneSeat()
        Dim dir As String = TempDir()
        Using f As New FormTargetDir
            ' With no LpNecil.ini in the folder, the count is 1.
            Assert.Equal(1, f.GetNetCnt(dir))
            File.WriteAllText(dir & "LpNecil.ini", "658959336873230154669311053578")
            Assert.Equal(5, f.GetNetCnt(dir))
            ' This code differs from the one above in a single digit. It fails the checks, so the
            ' count falls back to one seat.
            File.WriteAllText(dir & "LpNecil.ini", "658958336873230154669311053578")
            Assert.Equal(1, f.GetNetCnt(dir))
        End Using
    End Sub
End Class
