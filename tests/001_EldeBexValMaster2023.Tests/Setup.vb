<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh install beside the program (mdlMain.Main looks for File\ next to it), built from the
''' shipped SQL scripts, and the program started the way My.Application starts it.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Friend ReadOnly SetDir As String = Path.Combine(AppDir, "File", "2023年度")

    Friend Sub MakeData(Optional staff As Boolean = False)
        Dim src As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(src, "EldeBex.sln")) : src = Path.GetDirectoryName(src) : Loop
        src = Path.Combine(src, "File")
        Dim dst As String = Path.Combine(AppDir, "File")
        If Directory.Exists(dst) Then Directory.Delete(dst, True)
        For Each sql As String In Directory.GetFiles(src, "*.sql", SearchOption.AllDirectories)
            Dim mdb As String = Path.Combine(dst, Path.ChangeExtension(sql.Substring(src.Length + 1), ".mdb"))
            Directory.CreateDirectory(Path.GetDirectoryName(mdb))
            Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
                con.Open()
                cmd.CommandText = File.ReadAllText(sql)
                cmd.ExecuteNonQuery()
            End Using
        Next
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

    Friend Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Friend Function Grid(parent As Control, name As String) As C1FlexGrid
        Return Ctl(Of C1FlexGrid)(parent, name)
    End Function

    ''' <summary>The pointer over a cell: raises the grid's own mouse event there.</summary>
    Friend Sub Mouse(g As C1FlexGrid, handler As String, button As MouseButtons, row As Integer, col As Integer)
        Dim cell As Drawing.Rectangle = g.GetCellRect(row, col)
        Raise(g, handler, New MouseEventArgs(button, 1, cell.X + 2, cell.Y + 2, 0))
    End Sub

    Friend Sub Raise(c As Control, handler As String, e As EventArgs)
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>Types into a cell the way a user does: select, edit, Enter.</summary>
    Friend Function EditCell(g As C1FlexGrid, row As Integer, col As Integer, text As String) As Boolean
        g.Select(row, col)
        If Not g.StartEditing(row, col) Then Return False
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

''' <summary>
''' Answers message boxes (in order, OK when none is queued) and runs an action on a dialog of a
''' given type once it shows. Both happen from the message loop the dialog itself runs.
''' </summary>
Friend NotInheritable Class Ui
    Implements IDisposable
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly mActs As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Private WithEvents mTimer As New Timer With {.Interval = 50, .Enabled = True}

    Friend Sub OnDialog(Of T As Form)(act As Action(Of T))
        mActs.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) act(DirectCast(f, T))))
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not f.Visible OrElse mSeen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                mSeen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            Else
                Dim i As Integer = mActs.FindIndex(Function(a) a.Key Is f.GetType())
                If i < 0 Then Continue For
                mSeen.Add(f)
                Dim act As Action(Of Form) = mActs(i).Value
                mActs.RemoveAt(i)
                f.BeginInvoke(Sub() act(f))
            End If
        Next
    End Sub

    ''' <summary>Closes what the test left open, without the save question.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        gbNeedSave = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToArray()
            f.Close()
        Next
        Global.EldeBex.ValMaster2023.My.MyProject.Forms.frmMain = Nothing
        mTimer.Dispose()
    End Sub
End Class
