<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Install folders built from the shipped scripts in a temporary folder (File\, Cover\ and the settings
''' files), and helpers that answer the program's dialogs the way a user would.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(New Uri(GetType(FormMenu).Assembly.CodeBase).LocalPath)
    Private ReadOnly Root As String = FindRoot()
    Private ReadOnly Swept As Boolean = Sweep()

    ''' <summary>Removes the folders an earlier run left behind.</summary>
    Private Function Sweep() As Boolean
        For Each d As String In Directory.GetDirectories(Path.GetTempPath(), "003test-*")
            Directory.Delete(d, True)
        Next
        Return True
    End Function

    Private Function FindRoot() As String
        Dim d As String = AppDir
        Do Until File.Exists(Path.Combine(d, "EldeBex.sln")) : d = Path.GetDirectoryName(d) : Loop
        Return d
    End Function

    ''' <summary>An install whose year data folder is File\yearFolder\ (the scripts' 2023年度 renamed); ends with /.</summary>
    Friend Function MakeInstall(yearFolder As String) As String
        Dim dst As String = TempDir()
        For Each sub_ As String In {"File", "Cover"}
            Dim src As String = Path.Combine(Root, sub_)
            For Each sql As String In Directory.GetFiles(src, "*.sql", SearchOption.AllDirectories)
                Dim rel As String = Path.ChangeExtension(sql.Substring(Root.Length + 1), ".mdb").Replace("2023年度", yearFolder)
                Directory.CreateDirectory(Path.GetDirectoryName(dst & rel))
                Exec(dst & rel, File.ReadAllText(sql))
            Next
        Next
        File.Copy(Path.Combine(Root, "LandSetting.xml"), dst & "LandSetting.xml")
        File.Copy(Path.Combine(Root, "CSVConv.xml"), dst & "CSVConv.xml")
        File.WriteAllText(dst & "ProgLand.exe", "")
        Return dst
    End Function

    ''' <summary>An empty temporary folder (the next run removes it); ends with /.</summary>
    Friend Function TempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "003test-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>A source install of the 2022 version, one data folder File\2022年度\.</summary>
    Friend Function MakeSource() As String
        Dim s As String = MakeInstall("2022年度")
        Exec(s & "File/LpSet.mdb", "UPDATE [Version] SET [Ver]='2022,1,0';")
        Return s
    End Function

    ''' <summary>Points the program's globals at tgt as its own install (what Main sets from the exe's folder).</summary>
    Friend Sub UseTarget(tgt As String)
        gsTargetAppPath = tgt
        gsTargetDataPath = tgt & "File\2023年度\"
        gsTargetDataPathLastYear = tgt & "File\2022年度\"
        gsCommonAppDataDir = tgt
        gsWinDir = tgt
        geAppType = genmAppType.appZouen
        gsAppName = "見積ランド"
        gsCommand = ""
        gsCommandCdPath = ""
        gbShowedCancelMessage = False
    End Sub

    ''' <summary>Runs the engine on a 2022 source as the wizard's last page does (no end dialog unless asked).</summary>
    Friend Sub Carry(src As String, tgt As String, Optional endDialog As Boolean = False)
        UseTarget(tgt)
        geHikitugiType = genmHikitugiType.insHikitugi
        gsCaption = "データの引き継ぎ"
        gnSourceYear = 2022
        gsSourceAppPath = src
        gsSourceDataPath = src & "File\2022年度\"
        gbCommandNoMessage = Not endDialog
        gbSaveAllLastYear = False
        HikitugiFukugen()
    End Sub

    Friend Sub SaveAll(b As Boolean)
        gbSaveCover = b : gbSaveSetting = b : gbSaveKousyu = b : gbSaveExp = b : gbSaveCri = b
        gbSaveVal = b : gbSavePlantManure = b : gbSavePlantBugakari = b : gbSaveFindDic = b
    End Sub

    Friend Sub Exec(mdb As String, sql As String)
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Function Scalar(mdb As String, sql As String) As Object
        Using con As New SqliteConnection("Data Source=" & mdb), cmd As SqliteCommand = con.CreateCommand()
            con.Open()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Friend Function Ctl(Of T As Control)(f As Control, name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs act on the form of type T (a modal dialog) as soon as it shows.</summary>
    Friend Sub WhenShown(Of T As Form)(act As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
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
End Module
