''' <summary>
''' Drives the package dialog FormPackageSpe through ClassSpecialB.ShowForm for special codes
''' starting with P. Each test arms an OnForm watcher before the modal call, answers the dialog from
''' inside it, and afterwards reads the databases back with Query. A matching answer writes a
''' 120-character code to Val150, its component rows to Val150s and a PACKAGE history. A base code
''' without a Val150 row, or a pair of answers that no row holds, ends with "-2" and creates no code
''' longer than 17 characters. The remaining tests cover the example program's earlier-sheet grid,
''' favourite counting and starring, and a price grid that starts disabled.
''' </summary>
Public Class PackageTests

    <Fact>
    Public Sub Package_ChosenAnswer_WritesSheetWithComponentsAndHistory()
        Dim sDir As String = MakeDatabases()
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        OnForm(Of FormPackageSpe)(Sub(f)
                                      ' The dialog for P00001 holds exactly one combo, and Single
                                      ' throws if that changes. Choosing 岩塊 selects the answer row
                                      ' whose values the save then writes.
                                      Dim cbo As ComboBox = FindAll(Of ComboBox)(f).Single()
                                      cbo.SelectedIndex = cbo.Items.IndexOf("岩塊")
                                      Click(f, "ButtonOK")
                                  End Sub)
        Dim sCode As String
        Using parent As New Form
            sCode = NewSpe(sDir).ShowForm("P00001", "15010000004000001", parent, "", "", 0, "", "")
        End Using
        Assert.Equal(120, sCode.Length)
        ' The saved code begins with the base value code and then carries further characters that
        ' the package choice adds.
        Assert.StartsWith("1501000000400000100102", sCode)
        Assert.Equal({"1800 岩塊"}, Query(sVal, "SELECT PackageStandardPrice & ' ' & vStand FROM Val150 WHERE Code='" & sCode & "'"))
        ' ORDER BY ID returns the components in the order they were written, each with its stored
        ' quantity.
        Assert.Equal({"0000000101 0.4", "8101000001 1", "0000000104 0"}, Query(sVal, "SELECT Code & ' ' & Quantity FROM Val150s WHERE ValCode='" & sCode & "' ORDER BY ID"))
        Assert.Equal({"PACKAGE"}, Query(sVal, "SELECT History FROM SpeHistory WHERE Code='" & sCode & "'"))
    End Sub

    <Fact>
    Public Sub Package_BaseItemMissing_SavesNothingAndEndsAsCancel()
        Dim sDir As String = MakeDatabases()
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        Dim sMessage As String = ""
        OnForm(Of FormPackageSpe)(Sub(f)
                                      Dim cbo As ComboBox = FindAll(Of ComboBox)(f).Single()
                                      cbo.SelectedIndex = cbo.Items.IndexOf("岩塊")
                                      ' The nested watcher passes f as notThis, so it catches the
                                      ' next visible form other than the package dialog, which is
                                      ' the message box. It records the box's title and closes it
                                      ' so that the dialog can finish.
                                      OnForm(Of Form)(Sub(m)
                                                          sMessage = m.Text
                                                          m.DialogResult = DialogResult.OK
                                                      End Sub, f)   ' 保存できませんでした
                                      Click(f, "ButtonOK")
                                  End Sub)
        Using parent As New Form
            Assert.Equal("-2", NewSpe(sDir).ShowForm("P00001", "15010000004000009", parent, "", "", 0, "", ""))   ' no Val150 row of this code
        End Using
        Assert.Equal("確認メッセージ", sMessage)
        ' Every length filter is > 17 because a save produces codes longer than the 17-character
        ' value codes. An empty result therefore means the save left nothing in any of the three
        ' tables.
        Assert.Empty(Query(sVal, "SELECT Code FROM Val150 WHERE LEN(Code) > 17"))
        Assert.Empty(Query(sVal, "SELECT ValCode FROM Val150s WHERE LEN(ValCode) > 17"))
        Assert.Empty(Query(sVal, "SELECT Code FROM SpeHistory WHERE LEN(Code) > 17"))
    End Sub

    <Fact>
    Public Sub Package_AnswersThatNoRowHas_SaveNothing()
        Dim sDir As String = MakeDatabases()
        Dim sVal As String = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")
        Dim db As New ClassHandleDatabase With {.ConnectionPath = sVal}
        ' Special 3 gets a header row at DataOrder 0, rows 1 to 3 describing the two combos, and
        ' two answer rows. The answer rows pair 土砂 with 2t and 岩塊 with 4t.
        db.Execute("INSERT INTO Special_Package (SpecialCode, DataOrder, J1, J2, J5) VALUES (3, 0, '', '', '土工 掘削" & vbTab & "土砂" & vbTab & vbTab & "m3'), (3, 1, '土質', '運搬', ''), (3, 2, 'COMBO', 'COMBO', ''), (3, 3, 'J0', 'J0', '')")
        db.Execute("INSERT INTO Special_Package (SpecialCode, DataOrder, J1, J2, K1CODE, KPer, K1Per, SPer, StandardPrice) VALUES (3, 101, '土砂', '2t', '10001', 0.3, 1, 0, 520), (3, 102, '岩塊', '4t', '10002', 0.4, 1, 0, 1800)")
        db.ConnectionDispose()
        OnForm(Of FormPackageSpe)(Sub(f)
                                      Dim cbos = FindAll(Of ComboBox)(f).ToList()
                                      ' Choosing 土砂 together with 4t matches neither answer row,
                                      ' so the dialog reports no match and nothing is saved.
                                      cbos.Single(Function(c) c.Items.Contains("土砂")).SelectedItem = "土砂"
                                      cbos.Single(Function(c) c.Items.Contains("4t")).SelectedItem = "4t"
                                      OnForm(Of Form)(Sub(m) m.DialogResult = DialogResult.OK, f)   ' 一致するデータがありません
                                      Click(f, "ButtonOK")
                                  End Sub)
        Using parent As New Form
            Assert.Equal("-2", NewSpe(sDir).ShowForm("P00003", "15010000004000001", parent, "", "", 0, "", ""))
        End Using
        Assert.Empty(Query(sVal, "SELECT Code FROM Val150 WHERE LEN(Code) > 17"))
    End Sub

    <Fact>
    Public Sub Example_BeforeVal_ShowsRowsNamedFromItsTables()
        ' The example program reads its databases from File beside the test binaries. That folder
        ' is removed and rebuilt so that each run starts from the shipped SQL.
        Dim sFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "File")   ' the example's databases
        If IO.Directory.Exists(sFile) Then IO.Directory.Delete(sFile, True)
        MakeDatabases(sFile)
        Dim sShown As String = ""
        OnForm(Of FormPackageSpe)(Sub(f)
                                      Click(f, "ButtonShowBeforeVal")
                                      Dim g = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Application.OpenForms.OfType(Of FormBeforeVal)().Single(), "GridMakeVal")
                                      ' Rows 1 and 2 of the grid are read: the four columns of
                                      ' each row are joined with "|", and the two rows with "/".
                                      sShown = String.Join("/", {1, 2}.Select(Function(r) String.Join("|", {0, 1, 2, 3}.Select(Function(c) g(r, c)))))
                                      Click(f, "ButtonCancel")
                                  End Sub)
        ' ExecuteAssembly runs the example inside this AppDomain and on this thread. The watcher
        ' armed above therefore ticks inside the example's modal loop.
        AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LpSpeExample.exe"), {"P00001", "15010000004000001", "", "1501000000300010"})
        Assert.Equal("特殊作業員||人|0.2/機械掘削|バックホウ 0.8m3" & vbCrLf & "普通土|100m3|0.5", sShown)
    End Sub

    <Fact>
    Public Sub Favourites_OkCountsPickedPrice_StarPutsItFirst()
        Dim sDir As String = MakeDatabases()
        Dim sFirst As String = ""
        ' The first pass picks 0303000002 and presses OK, which counts one use. The second pass
        ' ticks the star, reads which code now comes first, and cancels.
        For Each bStar As Boolean In {False, True}
            OnForm(Of FormPackageSpe)(Sub(f)
                                          Dim g = FindAll(Of C1.Win.C1FlexGrid.C1FlexGrid)(f).First()
                                          If bStar Then
                                              FindAll(Of CheckBox)(f).Single(Function(c) c.Text = "☆").CheckState = CheckState.Checked   ' as a click sets it
                                              sFirst = g(g.Rows.Fixed, "CODE")
                                              Click(f, "ButtonCancel")
                                          Else
                                              ' FindRow searches the CODE column from the first
                                              ' data row without wrapping. Setting Row makes that
                                              ' code the picked price.
                                              g.Row = g.FindRow("0303000002", g.Rows.Fixed, g.Cols("CODE").Index, False)
                                              Click(f, "ButtonOK")
                                          End If
                                      End Sub)
            Using parent As New Form
                NewSpe(sDir).ShowForm("P00002", "15010000005000001", parent, "", "", 0, "", "")
            End Using
        Next
        ' Exactly one favourite row with a count of 1 shows that the cancelled second pass added
        ' no use.
        Assert.Equal({"2 0303000002 1"}, Query(IO.Path.Combine(sDir, "LpSet.mdb"), "SELECT SpecialCode & ' ' & CriCode & ' ' & UsedCount FROM FavoriteSpecial"))
        Assert.Equal("0303000002", sFirst)
    End Sub

    <Fact>
    Public Sub PriceGridUncountedAtStart_IsDisabled()
        Dim sDir As String = MakeDatabases()
        Dim db As New ClassHandleDatabase With {.ConnectionPath = IO.Path.Combine(sDir, "2023年度", "LpVal.mdb")}
        ' A DataOrder 13 row carrying CRISHOWCHECKADD:FALSE is added to special 2. With it, the
        ' price grid opens disabled.
        db.Execute("INSERT INTO Special_Package (SpecialCode, DataOrder, J1) VALUES (2, 13, 'CRISHOWCHECKADD:FALSE')")
        db.ConnectionDispose()
        Dim bEnabled As Boolean = True
        OnForm(Of FormPackageSpe)(Sub(f)
                                      bEnabled = FindAll(Of C1.Win.C1FlexGrid.C1FlexGrid)(f).First().Enabled
                                      Click(f, "ButtonCancel")
                                  End Sub)
        Using parent As New Form
            NewSpe(sDir).ShowForm("P00002", "15010000005000001", parent, "", "", 0, "", "")
        End Using
        Assert.False(bEnabled)   ' 計上する starts unchecked
    End Sub

End Class
