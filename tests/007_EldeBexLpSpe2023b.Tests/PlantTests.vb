''' <summary>
''' Runs the plant dialog FormPlantCalc through ShowForm for plant code 000000090100 and then checks
''' what LpVal holds. A checked condition gives the code a different tail and swaps one breakdown
''' row for another. Extra PlantTable rows add to the base rows without dropping any of them. A
''' scale typed into a condition combo ends up in AutoCalcCondition. When the breakdown table
''' refuses its inserts, ShowForm returns "-1" after a message and leaves no header row.
''' ErrorPathTests, also defined here, calls ShowForm with codes that have no definitions and checks
''' the result each one returns without a dialog.
''' </summary>
Public Class PlantTests

    <Fact>
    Public Sub Planting_CheckedCondition_ReplacesBreakdownRow()
        Dim sDir As String = MakeDatabases()
        OnForm(Of FormPlantCalc)(Sub(f)
                                     Ctl(Of CheckBox)(f, "CheckCondition0").Checked = True   ' 夜間作業
                                     Click(f, "ButtonOK")
                                 End Sub)
        Dim sCode As String
        Using parent As New Form
            sCode = NewSpe(sDir).ShowForm("000000090100", "15010000030000001", parent, "", "", 0, "", "")
        End Using
        Assert.Equal("15010000030000001000000000000000002", sCode)   ' 2 ^ option bit 1
        ' Code > '1' is a text comparison that drops codes sorting below "1", such as those
        ' starting with 0. Against the base rows 8100000001 0.5 and 9700000001 0.1, the condition
        ' replaces the first one with 8101000001 0.6.
        Assert.Equal({"8101000001 0.6", "9700000001 0.1"}, Query(IO.Path.Combine(sDir, "2023年度", "LpVal.mdb"), "SELECT Code & ' ' & Quantity FROM Val150s WHERE ValCode='" & sCode & "' AND Code > '1' ORDER BY ID"))
    End Sub

    <Fact>
    Public Sub Planting_DetailRowRefused_SavesNothingAndReturnsFailure()
        Dim sDir As String = MakeDatabases()
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        Dim db As New ClassHandleDatabase With {.ConnectionPath = sVal}
        ' The databases are SQLite files built by sqlite3, so a trigger can abort every insert
        ' into Val150s and make the save fail partway through.
        db.Execute("CREATE TRIGGER RefuseRow BEFORE INSERT ON Val150s BEGIN SELECT RAISE(ABORT, 'refused'); END")   ' the breakdown table refuses its rows
        db.ConnectionDispose()
        Dim sMessage As String = ""
        OnForm(Of FormPlantCalc)(Sub(f)
                                     OnForm(Of Form)(Sub(m)
                                                         sMessage = m.Text
                                                         m.DialogResult = DialogResult.OK
                                                     End Sub, f)   ' 保存できませんでした
                                     Ctl(Of CheckBox)(f, "CheckCondition0").Checked = True   ' 夜間作業
                                     Click(f, "ButtonOK")
                                 End Sub)
        Using parent As New Form
            ' A plant save that fails returns "-1", whereas the package failures return "-2".
            Assert.Equal("-1", NewSpe(sDir).ShowForm("000000090100", "15010000030000001", parent, "", "", 0, "", ""))
        End Using
        Assert.Equal("確認メッセージ", sMessage)
        ' The header row under the new code is absent too, so the failed breakdown did not leave a
        ' half-written sheet.
        Assert.Empty(Query(sVal, "SELECT Code FROM Val150 WHERE Code='15010000030000001000000000000000002'"))
    End Sub

    <Fact>
    Public Sub Planting_RateRowAmongBaseRows_KeepsEveryBaseRow()
        Dim sDir As String = MakeDatabases()
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        Dim db As New ClassHandleDatabase With {.ConnectionPath = sVal}
        ' Four more rows are added at HC 3.0 in columns 2 to 5. The row in column 4 carries '5'
        ' and '10;;2' rather than a ten-digit code. The expected list keeps both base rows and
        ' then the rows from columns 2, 3 and 5 in column order.
        db.Execute("INSERT INTO PlantTable (Kind, HC, Col, Code, [Number], Disp, Zappi) VALUES ('0100', 3.0, 2, '8100000002', '0.2', '', ''), ('0100', 3.0, 3, '8100000003', '0.3', '', ''), ('0100', 3.0, 4, '5', '10;;2', '', ''), ('0100', 3.0, 5, '9700000002', '0.4', '', '')")
        db.ConnectionDispose()
        OnForm(Of FormPlantCalc)(Sub(f) Click(f, "ButtonOK"))
        Dim sCode As String
        Using parent As New Form
            sCode = NewSpe(sDir).ShowForm("000000090100", "15010000030000001", parent, "", "", 0, "", "")
        End Using
        Assert.Equal({"8100000001 0.5", "9700000001 0.1", "8100000002 0.2", "8100000003 0.3", "9700000002 0.4"}, Query(sVal, "SELECT Code & ' ' & Quantity FROM Val150s WHERE ValCode='" & sCode & "' AND Code > '1' ORDER BY ID"))
    End Sub

    <Fact>
    Public Sub Planting_ScaleTypedInComboA_GoesIntoTheCondition()
        Dim sDir As String = MakeDatabases()
        Dim db As New ClassHandleDatabase With {.ConnectionPath = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")}
        ' Column 51 gets a condition row at HC 0, with choices in Number and a label in Disp, plus
        ' a detail row at HC 3.0.
        db.Execute("INSERT INTO PlantTable (Kind, HC, Col, Code, [Number], Disp, Zappi) VALUES ('0100', 0, 51, 'GC;本', '2;50;100;300', '施工規模;本;100;NUM', ''), ('0100', 3.0, 51, '8101000001', '0;0;0', '', '')")
        db.ConnectionDispose()
        Dim sCondition As String = "", ex As Exception = Nothing
        OnForm(Of FormPlantCalc)(Sub(f)
                                     Ctl(Of ComboBox)(f, "ComboConditionA0").Text = "300"
                                     ' Any exception thrown while pressing OK is caught inside the
                                     ' timer, and the form is cancelled so ShowForm still returns.
                                     ' The failure is then reported by Assert.Null after the modal
                                     ' call.
                                     Try
                                         Click(f, "ButtonOK")
                                         sCondition = f.AutoCalcCondition
                                     Catch e As Exception
                                         ex = e
                                         Click(f, "ButtonCancel")
                                     End Try
                                 End Sub)
        Using parent As New Form
            NewSpe(sDir).ShowForm("000000090100", "15010000030000001", parent, "", "", 0, "", "")
        End Using
        Assert.Null(ex)
        Assert.Equal(";S1;GC1030000;SM1030000;SM2000000;ME1030000;LA1000000;PO1030000;PO2030000;", sCondition)
    End Sub

End Class

Public Class ErrorPathTests

    <Fact>
    Public Sub CodesWithoutDefinitions_ReturnTheirErrorResults()
        Dim spe As ClassSpecialB = NewSpe(MakeDatabases())
        Using parent As New Form
            ' P99999 has no package definition, so ShowForm returns this error text without
            ' opening a dialog.
            Assert.Equal("PackageErrorDataNothing", spe.ShowForm("P99999", "15010000002000301", parent, "", "", 0, "", ""))
            Assert.Equal("-1", spe.ShowForm("000000090100", "15010000001000001", parent, "", "", 0, "", ""))   ' no size 0.10 and no Val row
            Assert.Equal("", spe.ShowForm("150100000001", "15010000002000301", parent, "", "", 0, "", "土質硬土"))   ' a text input cannot be set from a book condition
        End Using
    End Sub

End Class
