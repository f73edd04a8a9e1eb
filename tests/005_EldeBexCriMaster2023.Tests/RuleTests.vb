''' <summary>Rules and error paths the jobs rest on.</summary>
Public Class RuleTests
    ''' <summary>
    ''' Program() installs a fresh data folder and starts or restarts the program, so each test
    ''' instance's main form works on untouched databases.
    ''' </summary>
    Private ReadOnly main As frmMain = Program()

    <Fact>
    Public Sub VersionGateRefusesOtherVersion()
        ' The three 2023 databases are copied into another year folder, and only LpCri's Version
        ' row is restamped, so exactly one file should fail the check.
        Dim dir As String = Path.Combine(DataDir, "2019年度")
        Directory.CreateDirectory(dir)
        For Each f As String In {"LpCri", "LpVal", "LpBox"}
            File.Copy(Path.Combine(DataDir, "2023年度", f & ".mdb"), Path.Combine(dir, f & ".mdb"), True)
        Next
        Exec(Path.Combine(dir, "LpCri.mdb"), "UPDATE Version SET Ver='2019,1,0'")
        ' Message boxes raised from here are answered OK and their texts gathered in said, which
        ' is how the test reads what the version check reported.
        Dim said As List(Of String) = Answer(DialogResult.OK)
        ' CheckMdbVersion takes the folder with a trailing backslash; the altered folder gives 1
        ' with one message naming LpCri, while the untouched 2023 folder still gives 0.
        Assert.Equal(1, CheckMdbVersion(dir & "\"))
        Assert.Contains("LpCri.mdb (単価)", said.Single())
        Assert.Contains("バージョンが違う", said.Single())
        Assert.Equal(0, CheckMdbVersion(Path.Combine(DataDir, "2023年度") & "\"))
    End Sub

    <Fact>
    Public Sub InCellCodeMustBeUnique()
        ' Staff mode lets the list's codes be edited; it is cleared again before the asserts run.
        gbStaffMode = True
        Pick(frmTop.gridGroup0, "労務単価")
        Dim said As List(Of String) = Answer(DialogResult.OK)
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = frmTop.gridList
        ' Type returns False when the grid refuses the edit, so refused is True when typing this
        ' code into row 1 is rejected.
        Dim refused As Boolean = Not Type(g, 1, g.Cols("Code").Index, "8101000001")
        ' Passing True to FinishEditing ends whatever edit the refusal left open, so the grid is
        ' not left in edit mode.
        g.FinishEditing(True)
        gbStaffMode = False
        Assert.True(refused)
        Assert.Equal("コード番号が重複禁止です。", said.Single())
    End Sub

    ''' <summary>Shows dialog T as open does; break makes its OK check fail (the message is answered and
    ''' returned), then, while the dialog stays open, mend corrects the input and OK is pressed again.</summary>
    Private Function CheckedTwice(Of T As Form)(open As Action, break As Action(Of T), mend As Action(Of T)) As String
        Dim said As List(Of String) = Nothing
        ' The handlers are registered before open() runs, so they are in place when the dialog is
        ' shown.
        WhenShown(Of T)(Sub(d)
                            break(d)
                            said = Answer(DialogResult.OK)
                            Click(d, "cmdOK")
                            ' The second handler is set up only after the failing OK, and then
                            ' receives the same dialog to correct and confirm.
                            WhenShown(Of T)(Sub(d2)
                                                mend(d2)
                                                Click(d2, "cmdOK")
                                            End Sub)
                        End Sub)
        open()
        ' said is filled inside the first handler; Single throws unless the failing OK produced
        ' exactly one message.
        Return said.Single()
    End Function

    <Fact>
    Public Sub PriceNameDialogStaysOpenAfterItsLengthCheck()
        Dim g As Func(Of Form, C1FlexGrid) = Function(d) Ctl(Of C1FlexGrid)(d, "gridCriName")
        Assert.Equal("単価6の名称が長すぎます。", CheckedTwice(Of dlgPriceName)(AddressOf main.mnuEditPriceName.PerformClick,
                                                                          Sub(d)
                                                                              Type(g(d), 4, 1, "福岡")
                                                                              ' Seventy characters in row 6 make the name check
                                                                              ' fail, naming price 6.
                                                                              Type(g(d), 6, 1, New String("長"c, 70))
                                                                          End Sub,
                                                                          Sub(d) Type(g(d), 6, 1, "仙台")))
        ' Grid rows 4 and 6 end up in gsPriceName(3) and gsPriceName(5), so row 6 is price 6,
        ' index 5.
        Assert.Equal({"福岡", "仙台"}, {gsPriceName(3), gsPriceName(5)})
    End Sub

    <Fact>
    Public Sub AddDialogStaysOpenAfterItsNameCheck()
        Pick(frmTop.gridGroup0, "ユーザー設定")
        Dim g As Func(Of Form, C1FlexGrid) = Function(d) Ctl(Of C1FlexGrid)(d, "grid")
        Assert.Equal("名称を入力してください。", CheckedTwice(Of dlgEditCri)(AddressOf main.mnuEditLineAdd.PerformClick,
                                                                      Sub(d)
                                                                          ' The name is emptied to trip the check, while the
                                                                          ' price typed in row 3 should survive into the saved
                                                                          ' line.
                                                                          Type(g(d), 0, 1, "")
                                                                          Type(g(d), 3, 1, "4800")
                                                                      End Sub,
                                                                      Sub(d) Type(g(d), 0, 1, "割栗石")))
        ' Live reads inside the session's open LpCri transaction, where the added line already is.
        Assert.Equal("4800", Live("SELECT Price1 FROM Cri WHERE cName='割栗石'"))
    End Sub

    <Fact>
    Public Sub WoodDialogsStayOpenAfterTheirNameCheck()
        Dim g As Func(Of Form, C1FlexGrid) = Function(d) Ctl(Of C1FlexGrid)(d, "grid")
        Pick(frmTop.gridGroup0, "樹木単価 - 積算資料")
        ' Column starts at the first non-fixed row, so +1 turns its index into a grid row when
        ' there is one fixed row.
        frmTop.gridList.Row = Column("Code").IndexOf("12010000002") + 1
        Assert.Equal("名称を入力してください。", CheckedTwice(Of dlgEditWood)(AddressOf main.mnuEditLineEdit.PerformClick,
                                                                       Sub(d)
                                                                           Type(g(d), 4, 1, "25000")
                                                                           Type(g(d), 1, 1, "")
                                                                       End Sub,
                                                                       Sub(d) Type(g(d), 1, 1, "クスノキ")))
        ' The price typed before the failing OK is still stored, showing the dialog kept its
        ' input.
        Assert.Equal("25000", Live("SELECT Price1 FROM Woody WHERE Code='12010000002'"))
        Pick(frmTop.gridGroup0, "規格樹木")
        frmTop.gridList.Row = Column("Code").IndexOf("30000010002") + 1
        Assert.Equal("名称を入力してください。", CheckedTwice(Of dlgEditWoodSub)(AddressOf main.mnuEditLineEdit.PerformClick,
                                                                          Sub(d)
                                                                              Type(g(d), 2, 1, "H3.5 単")
                                                                              Type(g(d), 1, 1, "")
                                                                          End Sub,
                                                                          Sub(d) Type(g(d), 1, 1, "規格高木")))
        ' The same check on the second wood dialog, confirmed through its stored standard text.
        Assert.Equal("H3.5 単", Live("SELECT cStand FROM WoodySub WHERE Code='30000010002'"))
    End Sub

    <Fact>
    Public Sub OpenDialogOpensADoubleClickedYear()
        ' A 2024 folder with copies of the 2023 files gives the open dialog a second year to list.
        Directory.CreateDirectory(Path.Combine(DataDir, "2024年度"))
        For Each f As String In {"LpCri", "LpVal", "LpBox"}
            File.Copy(Path.Combine(DataDir, "2023年度", f & ".mdb"), Path.Combine(DataDir, "2024年度", f & ".mdb"), True)
        Next
        WhenShown(Of dlgFileOpen)(Sub(d)
                                      Dim l As ListBox = Ctl(Of ListBox)(d, "lst")
                                      l.SelectedItem = "2024年度"
                                      Raise(l, "DoubleClick", EventArgs.Empty)
                                  End Sub)
        main.mnuFileOpen.PerformClick()
        ' Double-clicking the list item opens that year without an OK press, making it the current
        ' data folder.
        Assert.Equal("2024年度", gsMdbDir)
    End Sub
End Class
