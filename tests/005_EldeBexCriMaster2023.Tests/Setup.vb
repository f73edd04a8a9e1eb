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
        Dim src As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(src, "EldeBex.sln")) : src = Path.GetDirectoryName(src) : Loop
        src = Path.Combine(src, "File")
        Dim dst As String = Path.Combine(Path.GetTempPath(), "005test-" & Guid.NewGuid().ToString("N"))
        For Each sql As String In Directory.GetFiles(src, "*.sql", SearchOption.AllDirectories)
            Dim mdb As String = Path.Combine(dst, Path.ChangeExtension(sql.Substring(src.Length + 1), ".mdb"))
            Directory.CreateDirectory(Path.GetDirectoryName(mdb))
            Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
                con.Open()
                cmd.CommandText = File.ReadAllText(sql)
                cmd.ExecuteNonQuery()
            End Using
        Next
        For Each f As String In Directory.GetFiles(src, "*.html", SearchOption.AllDirectories)
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(dst, f.Substring(src.Length + 1))))
            File.Copy(f, Path.Combine(dst, f.Substring(src.Length + 1)))
        Next
        Return dst
    End Function

    Private mMain As frmMain
    Private ReadOnly mTimers As New List(Of Timer)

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
        For Each tm As Timer In mTimers : tm.Stop() : Next
        mTimers.Clear()
        Application.DoEvents()
        Return mMain
    End Function

    ''' <summary>Runs act on the form of type T (a modal dialog) as soon as it shows.</summary>
    Friend Sub WhenShown(Of T As Form)(act As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        mTimers.Add(tm)
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If TypeOf f Is T AndAlso f.Visible Then
                                        tm.Stop()
                                        act(DirectCast(f, T))
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>Answers the next message box with r and keeps its text.</summary>
    Friend Function Answer(r As DialogResult) As List(Of String)
        Dim said As New List(Of String)
        Dim tm As New Timer With {.Interval = 50}
        mTimers.Add(tm)
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms
                                    If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                        tm.Stop()
                                        said.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                        f.DialogResult = r
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
        Return said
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
        Using con As New SqliteConnection("Data Source=" & Path.Combine(DataDir, mdb)), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>One value inside the running session's LpCri transaction.</summary>
    Friend Function Live(sql As String) As Object
        Return gclsDbCri.ExecuteScalarStr(sql)
    End Function
End Module

Friend Module Ui
    Friend Function Ctl(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Types into a cell the way a user does; False when the grid refused it.</summary>
    Friend Function Type(g As C1FlexGrid, row As Integer, col As Integer, text As String) As Boolean
        g.Select(row, col)
        If Not g.StartEditing(row, col) Then Return False
        g.Editor.Text = text
        Return g.FinishEditing()
    End Function

    Friend Sub Click(f As Form, name As String)
        Ctl(Of Button)(f, name).PerformClick()
    End Sub
End Module
