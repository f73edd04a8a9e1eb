<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh install beside the program (mdlMain.Main takes its folder for Cover\ and File\), built
''' from the shipped SQL scripts, and the program started the way My.Application starts it.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(GetType(DialogSplash).Assembly.Location)
    Friend ReadOnly CoverMdb As String = Path.Combine(AppDir, "Cover", "LpCover.mdb")

    Friend Sub MakeData()
        For Each d In {"Cover", "File", "Backup"}
            If Directory.Exists(Path.Combine(AppDir, d)) Then Directory.Delete(Path.Combine(AppDir, d), True)
        Next
        For Each script In {"Cover/LpCover.sql", "Cover/LpCoverUser.sql", "File/LpSet.sql", "File/LpWork.sql"}
            Dim mdb As String = Path.Combine(AppDir, Path.ChangeExtension(script, ".mdb"))
            Directory.CreateDirectory(Path.GetDirectoryName(mdb))
            Exec(mdb, File.ReadAllText(Path.Combine(RepoRoot, script)))
        Next
        File.Copy(Path.Combine(RepoRoot, "LandSetting.xml"), Path.Combine(AppDir, "LandSetting.xml"), True)
    End Sub

    ''' <summary>Builds the data and shows the splash; its Load runs Main and the style dialog (OK on row).</summary>
    Friend Sub Start(ui As Ui, Optional row As Integer = 1, Optional tate As Boolean = False, Optional before As Action(Of DialogStyle) = Nothing)
        MakeData()
        frmBar = Nothing : frmProp = Nothing : frmTool = Nothing : frmTop = Nothing
        frmPrint = Nothing : frmMain = Nothing : dlgOption = Nothing : dlgStyle = Nothing
        ui.OnDialog(Of DialogStyle)(Sub(d)
                                        If before IsNot Nothing Then before(d)
                                        PickStyle(d, row, tate)
                                    End Sub)
        Dim s As New DialogSplash
        s.Show()
        Application.DoEvents()
    End Sub

    Friend Sub PickStyle(d As DialogStyle, row As Integer, tate As Boolean)
        Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "grid").Select(row, 1)
        Ctl(Of RadioButton)(d, If(tate, "optMukiTate", "optMukiYoko")).Checked = True
        Ctl(Of Button)(d, "cmdOK").PerformClick()
    End Sub

    Friend Sub Quit()
        glNeedSave0 = 0 : glNeedSave1 = 0
        frmMain.Close()
        Application.DoEvents()
    End Sub

    ''' <summary>The items on the page (uCovers(0) is a placeholder).</summary>
    Friend Function Items() As UserCover()
        Return frmTop.uCovers.Skip(1).ToArray()
    End Function

    Friend Function Item(kind As Integer, Optional flg As Integer = -1) As UserCover
        Return Items().First(Function(u) u.Kind = kind AndAlso (flg < 0 OrElse u.Flg = flg))
    End Function

    Friend Sub Mouse(c As Control, name As String, x As Integer, y As Integer)
        Raise(c, "Mouse" & name, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Selects an item by clicking it with the pointer tool.</summary>
    Friend Sub Click(u As UserCover)
        Mouse(u, "Down", 2, 2)
        Mouse(u, "Up", 2, 2)
    End Sub

    ''' <summary>Types into a cell the way a user does: select, edit, Enter.</summary>
    Friend Function EditCell(g As C1.Win.C1FlexGrid.C1FlexGrid, row As Integer, col As Integer, text As String) As Boolean
        g.Select(row, col)
        If g.Row <> row OrElse g.Col <> col OrElse Not g.StartEditing() Then Return False
        g.Editor.Text = text
        Return g.FinishEditing(False)
    End Function

    ''' <summary>Drags the pointer over a control from one point to another.</summary>
    Friend Sub Drag(c As Control, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Mouse(c, "Down", x1, y1)
        Mouse(c, "Move", x2, y2)
        Mouse(c, "Up", x2, y2)
    End Sub

    Friend Sub ClickButton(d As Form, caption As String)
        AllControls(d).OfType(Of Button)().First(Function(b) b.Text.StartsWith(caption)).PerformClick()
    End Sub
End Module
