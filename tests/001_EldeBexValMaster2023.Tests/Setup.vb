<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh install beside the program (mdlMain.Main looks for File\ next to it), built from the
''' shipped SQL scripts, and the program started the way My.Application starts it.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Friend ReadOnly SetDir As String = Path.Combine(AppDir, "File", "2023年度")

    Friend Sub MakeData(Optional staff As Boolean = False)
        Dim dst As String = Path.Combine(AppDir, "File")
        If Directory.Exists(dst) Then Directory.Delete(dst, True)
        Install(Path.Combine(RepoRoot, "File"), dst)
        If staff Then File.WriteAllText(Path.Combine(AppDir, "LpStaff"), "") Else File.Delete(Path.Combine(AppDir, "LpStaff"))
    End Sub

    ''' <summary>The module state of a newly started process.</summary>
    Friend Sub Fresh()
        gbStaffMode = False
        gbNeedSave = False
        gclsDbVal = New classHandleDatabase
        gclsDbSet = New classHandleDatabase
        gclsDbBox = New classHandleDatabase
    End Sub

    ''' <summary>Builds the data, then shows the main form (its Load runs mdlMain.Main).</summary>
    Friend Function Start(Optional staff As Boolean = False) As Form
        MakeData(staff)
        Fresh()
        Dim f As frmMain = Global.EldeBex.ValMaster2023.My.MyProject.Forms.frmMain
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Friend Function Grid(parent As Control, name As String) As C1FlexGrid
        Return Ctl(Of C1FlexGrid)(parent, name)
    End Function

    ''' <summary>The pointer over a cell: raises the grid's own mouse event there.</summary>
    Friend Sub Mouse(g As C1FlexGrid, name As String, button As MouseButtons, row As Integer, col As Integer)
        Dim cell As Drawing.Rectangle = g.GetCellRect(row, col)
        Raise(g, name, New MouseEventArgs(button, 1, cell.X + 2, cell.Y + 2, 0))
    End Sub

    ''' <summary>Types into a cell the way a user does: select, edit, Enter.</summary>
    Friend Function EditCell(g As C1FlexGrid, row As Integer, col As Integer, text As String) As Boolean
        g.Select(row, col)
        If g.Row <> row OrElse g.Col <> col OrElse Not g.StartEditing() Then Return False
        g.Editor.Text = text
        If g.FinishEditing() Then Return True
        g.FinishEditing(True)
        Return False
    End Function

    ''' <summary>Reads one value with a connection of its own (what another program would see).</summary>
    Friend Function Saved(mdb As String, sql As String) As Object
        Dim db As New classHandleDatabase
        db.ConnectionPath = mdb
        Return db.DataTable(sql).Rows(0)(0)
    End Function

    ''' <summary>Reads one value inside the running session's LpVal transaction.</summary>
    Friend Function Live(sql As String) As Object
        Return gclsDbVal.DataTable(sql).Rows(0)(0)
    End Function
End Module

''' <summary>The harness's answers; at the end it closes what the test left open, without the save question.</summary>
Friend NotInheritable Class Ui
    Inherits EldeBex.Harness.Ui

    Public Overrides Sub Dispose()
        gbNeedSave = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToArray()
            f.Close()
        Next
        Global.EldeBex.ValMaster2023.My.MyProject.Forms.frmMain = Nothing
        MyBase.Dispose()
    End Sub
End Class
