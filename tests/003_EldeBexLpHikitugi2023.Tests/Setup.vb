<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Install folders built from the shipped scripts in a temporary folder (File\, Cover\ and the settings
''' files), and helpers that answer the program's dialogs the way a user would.
''' </summary>
Friend Module Setup
    Friend ReadOnly AppDir As String = Path.GetDirectoryName(New Uri(GetType(FormMenu).Assembly.CodeBase).LocalPath)

    ''' <summary>An install whose year data folder is File\yearFolder\ (the scripts' 2023年度 renamed); ends with /.</summary>
    Friend Function MakeInstall(yearFolder As String) As String
        Dim dst As String = TempDir()
        For Each sub_ As String In {"File", "Cover"}
            Install(Path.Combine(RepoRoot, sub_), dst & sub_, Function(rel) rel.Replace("2023年度", yearFolder))
        Next
        File.Copy(Path.Combine(RepoRoot, "LandSetting.xml"), dst & "LandSetting.xml")
        File.Copy(Path.Combine(RepoRoot, "CSVConv.xml"), dst & "CSVConv.xml")
        File.WriteAllText(dst & "ProgLand.exe", "")
        Return dst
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
    Friend Sub Carry(src As String, tgt As String, Optional endDialog As Boolean = False, Optional allLastYear As Boolean = False)
        UseTarget(tgt)
        geHikitugiType = genmHikitugiType.insHikitugi
        gsCaption = "データの引き継ぎ"
        gnSourceYear = 2022
        gsSourceAppPath = src
        gsSourceDataPath = src & "File\2022年度\"
        gbCommandNoMessage = Not endDialog
        gbSaveAllLastYear = allLastYear
        Try
            HikitugiFukugen()
        Finally
            gbSaveAllLastYear = False
        End Try
    End Sub

    Friend Sub SaveAll(b As Boolean)
        gbSaveCover = b : gbSaveSetting = b : gbSaveKousyu = b : gbSaveExp = b : gbSaveCri = b
        gbSaveVal = b : gbSavePlantManure = b : gbSavePlantBugakari = b : gbSaveFindDic = b
    End Sub
End Module
