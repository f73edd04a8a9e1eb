<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' An install beside the program (File\ holds the shipped data set 2023年度 and the test's own older set 2023年度旧版, built from their
''' scripts in a temporary folder), the program's start wiring, and answers to its message boxes.
''' </summary>
Friend Module Setup

    ''' <summary>Makes the install's File\ folder, links it beside the program and starts it as My.Application does
    ''' (the Startup wiring, then the main form shown); returns the File folder, ending with /. sMade: the folder of a set made before.</summary>
    Friend Function Start(Optional sMade As String = Nothing) As String
        Dim dst As String = TempDir() & "File/"
        For Each sSet As String In {"2023年度", "2023年度旧版"}
            Dim src As String = If(sSet = "2023年度", Path.Combine(RepoRoot, "File", sSet), Path.Combine(RepoRoot, "tests", "009_EldeBexLpCombineData2023.Tests", "data", sSet))
            Install(src, dst & sSet)
        Next
        If sMade IsNot Nothing Then Directory.CreateDirectory(dst & sMade)
        ' My.Application (one per thread) describes the program, not the test host
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            SetValue(Global.EldeBex.LpCombineData2023.My.MyProject.Application, New ApplicationServices.AssemblyInfo(GetType(FormCombine1).Assembly))
        Process.Start("ln", "-sfn """ & dst.TrimEnd("/"c) & """ """ & Path.Combine(Global.EldeBex.LpCombineData2023.My.MyProject.Application.Info.DirectoryPath, "File") & """").WaitForExit()
        GetType(Global.EldeBex.LpCombineData2023.My.MyApplication).GetMethod("MyApplication_Startup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Global.EldeBex.LpCombineData2023.My.MyProject.Application, New Object() {Nothing, Nothing})
        frmCombine1.Show()
        Application.DoEvents()
        Return dst
    End Function

    ''' <summary>Names the new set on step 1 and goes on to step 2.</summary>
    Friend Function ToStep2(sName As String) As FormCombine2
        frmCombine1.txtName.Text = sName
        frmCombine1.cmdNext.PerformClick()
        Application.DoEvents()
        Return frmCombine2
    End Function

    Friend Sub Quit()
        For Each f As Form In {frmCombine1, frmCombine2, frmCombine3}
            If f IsNot Nothing AndAlso Not f.IsDisposed Then f.Dispose()
        Next
    End Sub

    Friend Function Rows(mdb As String, sql As String) As String
        Dim l As New List(Of String)
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            Using r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    l.Add(String.Join(",", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i)))))
                End While
            End Using
        End Using
        Return String.Join(";", l)
    End Function
End Module
