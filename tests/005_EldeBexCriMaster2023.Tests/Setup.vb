<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One install for the test run: the shipped SQL scripts built into a temporary folder that the
''' program finds as File\ beside it (mdlMain.Main looks there), then the main form shown the way
''' My.Application shows it (its Load runs mdlMain.Main).
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
    Friend DataDir As String

    Friend Function MakeData() As String
        Dim dst As String = TempDir()
        Install(Path.Combine(RepoRoot, "File"), dst)
        Return dst
    End Function

    Private mMain As frmMain

    ''' <summary>
    ''' The program, started once for all tests. Its module mdlMain shows the windows when first
    ''' touched, so this names nothing of it before the main form is shown.
    ''' </summary>
    Friend Function Program() As frmMain
        If mMain Is Nothing Then
            DataDir = MakeData()
            Process.Start("ln", "-sfn """ & DataDir & """ """ & Path.Combine(AppDir, "File") & """").WaitForExit()
            File.Delete(Path.Combine(AppDir, "LpStaff"))
            ' My.Application describes the program, not the test host that loaded it.
            Dim app As Object = Global.EldeBex.CriMaster2023.My.MyProject.Application
            GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(app, New ApplicationServices.AssemblyInfo(GetType(frmMain).Assembly))
            mMain = Global.EldeBex.CriMaster2023.My.MyProject.Forms.frmMain
            mMain.Show()
        End If
        ' Answers a test set up for windows that never came end with it.
        StopWaiting()
        Application.DoEvents()
        Return mMain
    End Function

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
End Module

Friend Module Ui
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
End Module
