<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh install for each test: the shipped SQL scripts built into a temporary folder that the
''' program finds as File\ beside it (mdlMain.Main looks there), then the main form shown the way
''' My.Application shows it (its Load runs mdlMain.Main).
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Friend DataDir As String

    Private mMain As frmMain

    ''' <summary>
    ''' The program started afresh on a fresh install for each test. Its module mdlMain shows the
    ''' windows when first touched, so this names nothing of it before the main form is shown.
    ''' </summary>
    Friend Function Program() As frmMain
        ' Answers a test set up for windows that never came end with it.
        StopWaiting()
        If mMain IsNot Nothing Then Quit()
        DataDir = TempDir()
        Install(Path.Combine(RepoRoot, "File"), DataDir)
        Process.Start("ln", "-sfn """ & DataDir & """ """ & Path.Combine(AppDir, "File") & """").WaitForExit()
        If mMain Is Nothing Then
            File.Delete(Path.Combine(AppDir, "LpStaff"))
            ' My.Application describes the program, not the test host that loaded it.
            Dim app As Object = Global.EldeBex.CriMaster2023.My.MyProject.Application
            GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(app, New ApplicationServices.AssemblyInfo(GetType(frmMain).Assembly))
            mMain = Global.EldeBex.CriMaster2023.My.MyProject.Forms.frmMain
            mMain.Show()
        Else
            Restart()
        End If
        Application.DoEvents()
        Return mMain
    End Function

    ''' <summary>Closes the program unsaved.</summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub Quit()
        gbNeedSave = False
        mMain.Close()
        frmTop = Nothing
    End Sub

    ''' <summary>Makes mdlMain's forms anew as its first touch does. The new formTop shows a new main window,
    ''' whose Load runs Main before that formTop is in place, so it is shown after, as Main ends.</summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Sub Restart()
        frmPrint = New formPrint : dlgFindTemp = New dlgFind
        frmTop = New formTop
        frmTop.Show()
        mMain = Global.EldeBex.CriMaster2023.My.MyProject.Forms.frmMain
    End Sub

    ''' <summary>Selects the row of g whose column col shows text (a user's click).</summary>
    Friend Sub Pick(g As C1FlexGrid, text As String, Optional col As Integer = 1)
        For r As Integer = g.Rows.Fixed To g.Rows.Count - 1
            If CStr(g(r, col)) = text Then g.Row = r : Application.DoEvents() : Exit Sub
        Next
        Throw New Exception(text & " not found")
    End Sub

    ''' <summary>The list rows' values of one column.</summary>
    Friend Function Column(name As String) As List(Of String)
        Dim l As New List(Of String)
        For r As Integer = frmTop.gridList.Rows.Fixed To frmTop.gridList.Rows.Count - 1
            l.Add(CStr(frmTop.gridList(r, name)))
        Next
        Return l
    End Function

    ''' <summary>One value read with a connection of its own (what is really in the file).</summary>
    Friend Function Saved(mdb As String, sql As String) As Object
        Return Scalar(Path.Combine(DataDir, mdb), sql)
    End Function

    ''' <summary>One value inside the running session's LpCri transaction.</summary>
    Friend Function Live(sql As String) As Object
        Return gclsDbCri.ExecuteScalarStr(sql)
    End Function

    ''' <summary>Types into a cell the way a user does; False when the grid refused it.</summary>
    Friend Function Type(g As C1FlexGrid, row As Integer, col As Integer, text As String) As Boolean
        g.Select(row, col)
        If g.Row <> row OrElse g.Col <> col OrElse Not g.StartEditing() Then Return False
        g.Editor.Text = text
        Return g.FinishEditing()
    End Function

    Friend Sub Click(f As Form, name As String)
        Ctl(Of Button)(f, name).PerformClick()
    End Sub

    ''' <summary>The pointer's event name ("Down", "Up", "Move") on cell (row, col) of g.</summary>
    Friend Sub Mouse(g As C1FlexGrid, name As String, row As Integer, col As Integer, Optional b As MouseButtons = MouseButtons.Left)
        Dim p As Drawing.Rectangle = g.GetCellRect(row, col)
        Raise(g, "Mouse" & name, New MouseEventArgs(b, 1, p.X + 3, p.Y + 3, 0))
    End Sub

    ''' <summary>A right click on cell (row, col) of g; act runs while the menu it opens is shown.</summary>
    Friend Sub RightClick(g As C1FlexGrid, row As Integer, col As Integer, act As Action)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                tm.Dispose()
                                act()
                            End Sub
        tm.Start()
        Mouse(g, "Down", row, col, MouseButtons.Right)
        Mouse(g, "Up", row, col, MouseButtons.Right)
        tm.Dispose()
    End Sub
End Module
