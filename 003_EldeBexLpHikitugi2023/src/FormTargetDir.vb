''' <summary>
''' Lets the user pick the source for the data transfer, which is either an old-version installation
''' folder (insHikitugi) or a backup file inside the current installation (insFukugen), and then
''' hands off to the next step. Load sets the default folder, the detected year and the server path,
''' and RefreshHikitugi fills the list of data folders. Disp switches the panels for the mode held
''' in geHikitugiType. On "NEXT", the mode's inputs are checked and written into the shared globals
''' (gnSourceYear, gsSourceAppPath, gsSourceDataPath, gsToday). Control then passes to
''' frmTargetFile1, or to HikitugiFukugen followed by closing the form. Server mode comes from
''' GetNetCnt on the target path and enables a second source root that is read from the old
''' installation's network settings.
''' </summary>
Friend Class FormTargetDir
    ''' <summary>
    ''' Year that GetYearOld reports for LabelDir.Text. It must be updated before RefreshHikitugi
    ''' runs, because it picks the folder layout there, and it is copied to gnSourceYear on NEXT.
    ''' </summary>
    Private mnYearHikitugi As Integer
    ''' <summary>
    ''' Last gsSourceDataPath handed forward. NEXT compares against it so that frmTargetFile1.Disp
    ''' runs again only when the source path has actually changed.
    ''' </summary>
    Private msSourcePath As String
    ''' <summary>
    ''' Set only in Load, when the target's LpNecil.ini yields a count above 1. It stays False if
    ''' that file is missing.
    ''' </summary>
    Private mbServerMode As Boolean
    Friend Sub Disp()
        ' These Static flags survive across calls, so each panel's list is built only on the first
        ' Disp for that mode. Later calls keep the user's earlier selection.
        Static mbInitHikitugi As Boolean
        Static mbInitFukugen As Boolean
        On Error Resume Next
        Me.Text = gsCaption & gnCurrentYear.ToString
        LabelMsg.Text = "旧バージョン(" & gsAppName & "2000～" & 2022.ToString & ")から" & vbCrLf & "表紙・設定・経費・単価・代価の各データを引き継ぐことができます。"
        Select Case geHikitugiType
            Case genmHikitugiType.insHikitugi
                PanelHikitugi.Visible = True
                PanelFukugen.Visible = False
                ButtonMove1.Text = "次へ(&N)"
                If mbInitHikitugi = False Then
                    RefreshHikitugi()
                    mbInitHikitugi = True
                End If
                SetVisibleButtonSelectTarget()
            Case genmHikitugiType.insFukugen
                PanelHikitugi.Visible = False
                PanelFukugen.Visible = True
                ButtonMove1.Text = "実行(&N)"
                If mbInitFukugen = False Then
                    RefreshFukugen()
                    mbInitFukugen = True
                End If
                ButtonSelectTarget.Visible = False
        End Select

        ' When gsCommand is non-empty, ButtonMove0 is disabled, so that button can't be used for
        ' the whole run.
        If Len(gsCommand) > 0 Then
            ButtonMove0.Enabled = False
        Else
            ButtonMove0.Enabled = True
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Returns True at the first failed check and shows only that check's message, because each
    ''' later check is guarded by Not bErr. Paths are built by appending straight onto
    ''' LabelDir.Text, so that text must already end in a backslash. In insFukugen mode nothing is
    ''' checked and the result is False. Any runtime error jumps to ErrorHandler, which also returns
    ''' True.
    ''' </summary>
    Private Function InputErr() As Boolean
        Dim bErr As Boolean
        On Error GoTo ErrorHandler

        Select Case geHikitugiType
            Case genmHikitugiType.insHikitugi
                If Not System.IO.Directory.Exists(LabelDir.Text) Then
                    MsgBox(gsAppName & "のフォルダを選択しなおしてください。： " & LabelDir.Text & " が見つかりません。", MsgBoxStyle.Critical, "データの引継・復元")
                    bErr = True
                End If
                If Not bErr Then
                    If Not System.IO.File.Exists(LabelDir.Text & "File\LpSet.mdb") Then
                        MsgBox("選択されたフォルダには「" & gsAppName & "2000～" & 2022.ToString & "」が見つかりませんでした。" & vbCrLf & "フォルダを選択しなおしてください。", MsgBoxStyle.Critical, "データの引継・復元")
                        bErr = True
                    End If
                End If
                If Not bErr Then
                    If Not System.IO.File.Exists(LabelDir.Text & "ProgLand.exe") AndAlso
                        Not System.IO.File.Exists(LabelDir.Text & "ProgLandD.exe") Then
                        MsgBox("選択されたフォルダには「" & gsAppName & "2000～" & 2022.ToString & "」が見つかりませんでした。" & vbCrLf & "フォルダを選択しなおしてください。", MsgBoxStyle.Critical, "データの引継・復元")
                        bErr = True
                    End If
                End If
                If Not bErr Then
                    ' Both sides go through AddYenMark and UCase$ before comparing, so the same
                    ' folder still matches when one side lacks a trailing backslash or differs
                    ' only in letter case.
                    If UCase$(AddYenMark(gsTargetAppPath)) = UCase$(AddYenMark(LabelDir.Text)) Then
                        MsgBox("引継元と引継先が同じです。" & vbCrLf & "フォルダを選択しなおしてください。", MsgBoxStyle.Critical, "データの引継・復元")
                        bErr = True
                    End If
                End If
                If Not bErr Then
                    ' A non-zero result from CheckFileLockTest on LpSet.mdb counts as the file
                    ' being in use.
                    If CheckFileLockTest(LabelDir.Text & "File\LpSet.mdb") <> 0 Then
                        MsgBox("関連ソフトが起動中です。" & vbCrLf & "関連ソフトを終了してください。", MsgBoxStyle.Critical, "データの引継・復元")
                        bErr = True
                    End If
                End If
            Case genmHikitugiType.insFukugen
        End Select

        InputErr = bErr

        Exit Function
ErrorHandler:
        MsgBox("選択したフォルダが不正です。" & vbCrLf & "フォルダを選択しなおしてください。", MsgBoxStyle.Critical, "データの引継・復元")
        InputErr = True
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Sub ButtonDir_Click(sender As Object, e As EventArgs) Handles ButtonDir.Click
        On Error Resume Next
        Using oFolderBrowserDialog As New FolderBrowserDialog
            Dim sDir As String = LabelDir.Text
            oFolderBrowserDialog.Description =
            "旧バージョン(" & gsAppName & "2000～" & 2022.ToString & ")のフォルダを指定してください"
            oFolderBrowserDialog.RootFolder = System.Environment.SpecialFolder.Desktop
            oFolderBrowserDialog.SelectedPath = sDir
            oFolderBrowserDialog.ShowNewFolderButton = False
            'ダイアログを表示する
            oFolderBrowserDialog.SelectedPath = sDir
            ' Leaving the dialog or choosing an empty path leaves LabelDir.Text, the year and the
            ' list unchanged.
            If oFolderBrowserDialog.ShowDialog(Me) =
                Windows.Forms.DialogResult.OK Then
                '選択されたフォルダを表示する
                sDir = oFolderBrowserDialog.SelectedPath
                If Len(sDir) > 0 Then
                    LabelDir.Text = AddYenMark(sDir)
                    ' The order matters here. RefreshHikitugi reads both mnYearHikitugi and, when
                    ' the checkbox is ticked, LabelServerDir.Text, so both must be refreshed
                    ' before it runs.
                    mnYearHikitugi = GetYearOld(LabelDir.Text)
                    SetServerPath()
                    RefreshHikitugi()
                End If
            End If
            oFolderBrowserDialog.Dispose()
        End Using
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub FormTargetDir_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Whether the close goes ahead depends entirely on ShowCancelMessage. The code paths that
        ' close the form deliberately set gbShowedCancelMessage first.
        e.Cancel = ShowCancelMessage(Me, e)
    End Sub

    Private Sub FormTargetDir_Load(sender As Object, e As EventArgs) Handles Me.Load
        On Error Resume Next
        If System.IO.File.Exists(gsTargetAppPath & "LpNecil.ini") Then
            ' If LpNecil.ini is absent, mbServerMode keeps its default of False and the server
            ' panel is hidden.
            mbServerMode = GetNetCnt(gsTargetAppPath) > 1
        End If
        If mbServerMode = False Then
            PanelServer.Visible = False
            ' Moves the list label and the list up by the gap between their old top and the hidden
            ' panel's top, so no empty band is left where PanelServer was.
            Dim nHeight As Integer = LabelHikitugi.Top - PanelServer.Top
            LabelHikitugi.Top -= nHeight
            ListHikitugi.Top -= nHeight
        End If
        ' Only the two known app types get a default folder. Any other value leaves LabelDir.Text
        ' as it was at design time.
        Select Case geAppType
            Case genmAppType.appZouen
                LabelDir.Text = GetOldDirML()
            Case genmAppType.appDoboku
                LabelDir.Text = GetOldDirCL()
        End Select
        mnYearHikitugi = GetYearOld(LabelDir.Text)
        SetServerPath()
        RefreshHikitugi()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Fills LabelServerDir and enables CheckServer only when the source is on a fixed local drive
    ''' and its recorded server path differs from it. In every other case the server option stays
    ''' disabled.
    ''' </summary>
    Private Sub SetServerPath()
        On Error Resume Next
        If mbServerMode = True Then
            If IsLocalDrive(LabelDir.Text) Then
                Dim nPath = GetSourceServerPath(LabelDir.Text)
                If nPath.Length > 0 Then
                    ' GetSourceServerPath returns the folder that holds LpSet.mdb. This step trims
                    ' the trailing "File\" so the value becomes an install root like
                    ' LabelDir.Text; for example, "X:\Data\File\" becomes "X:\Data\".
                    If nPath.EndsWith("\File\") Then
                        nPath = nPath.Substring(0, nPath.Length - 5)
                    End If
                    LabelServerDir.Text = nPath
                Else
                    LabelServerDir.Text = LabelDir.Text
                End If
                ' When no server path is found, the server label equals the local one, so the
                ' checkbox is disabled because it would point at the same place.
                Dim bEnabled As Boolean = LabelServerDir.Text <> LabelDir.Text
                CheckServer.Enabled = bEnabled
                LabelServerDir.Enabled = (CheckServer.Enabled And CheckServer.Checked)
            Else
                LabelServerDir.Text = LabelDir.Text
                CheckServer.Enabled = False
                LabelServerDir.Enabled = False
            End If
        Else
            CheckServer.Enabled = False
            LabelServerDir.Enabled = False
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Returns False for relative paths. It also returns False for roots matching no drive, such as
    ''' UNC roots, which never equal a DriveInfo name like "C:\". It returns True only for fixed
    ''' drives, so removable and network drives give False.
    ''' </summary>
    Private Function IsLocalDrive(sPath As String) As Boolean
        On Error Resume Next
        If System.IO.Path.IsPathRooted(sPath) = False Then Return False
        Dim sEach As String = System.IO.Path.GetPathRoot(sPath)
        For Each oDriveInfo As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
            If oDriveInfo.Name = sEach Then
                Return oDriveInfo.DriveType = System.IO.DriveType.Fixed
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
        Return False
    End Function
    Private Sub RefreshFukugen()
        On Error Resume Next
        ListFukugen.Items.Clear()
        ' Lists the backups in the target File folder whose names start with "LpSet20" and whose
        ' extension has three letters ending in "ld".
        Dim asFilesPath() As String = System.IO.Directory.GetFiles(gsTargetAppPath & "File\", "LpSet20*.?ld")
        For I = 0 To asFilesPath.Length - 1
            If asFilesPath(I).Length > 0 Then
                asFilesPath(I) = System.IO.Path.GetFileName(asFilesPath(I))
                ' The five-character prefix "LpSet" is skipped, and the next twelve characters are
                ' shown as a timestamp. For example, "LpSetYYYYMMDDhhmm.old" is displayed as
                ' "YYYY/MM/DD hh:mm". ButtonMove_Click later strips the separators again to
                ' rebuild those twelve characters.
                Dim typTemp As String = asFilesPath(I).Substring(5, 4) & "/" & asFilesPath(I).Substring(9, 2) & "/" & asFilesPath(I).Substring(11, 2) & " " _
                & asFilesPath(I).Substring(13, 2) & ":" & asFilesPath(I).Substring(15, 2)
                ' Inserting at index 0 reverses the enumeration order, so the file returned last
                ' by GetFiles ends up on top and is the one preselected below.
                ListFukugen.Items.Insert(0, typTemp)
            End If
        Next
        ' With no backups, the next button is disabled so that a restore can't start. With several
        ' backups, the label asks the user to choose, and the top entry is selected in advance.
        If ListFukugen.Items.Count <= 0 Then
            LabelFukugen.Visible = True
            LabelFukugen.Text = "復元元のデータが見つかりません。"
            ButtonMove1.Enabled = False
        Else
            If ListFukugen.Items.Count = 1 Then
                ListFukugen.SelectedIndex = 0
                LabelFukugen.Visible = False
                ButtonMove1.Enabled = True
            Else
                ListFukugen.SelectedIndex = 0
                LabelFukugen.Visible = True
                LabelFukugen.Text = "復元元のデータが複数存在します。どちらを復元するか選択してください。"
                ButtonMove1.Enabled = True
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Each list entry is a folder name relative to the source File folder, ending in a backslash.
    ''' NEXT appends the selected entry directly to "File\", so the empty entry for year 2000 means
    ''' the File folder itself. Any year value not covered by these cases leaves the list empty.
    ''' </summary>
    Private Sub RefreshHikitugi()
        On Error Resume Next
        Dim sSourcePath = LabelDir.Text
        ' In server mode with the box ticked, subfolders are searched under the server root
        ' instead of the local folder.
        If mbServerMode Then
            If CheckServer.Checked Then
                sSourcePath = LabelServerDir.Text
            End If
        End If

        ListHikitugi.Items.Clear()
        Select Case mnYearHikitugi
            Case 2000
                ListHikitugi.Items.Add("")
            Case 2002 To 2003
                ListHikitugi.Items.Add(SeirekiToWareki(mnYearHikitugi) & "年度\")
            Case Is >= 2004
                ' The current-year folder name is written with the four-digit year from 2019
                ' onward, and through SeirekiToWareki for earlier years. It is always listed
                ' first, whether or not it contains data.
                Dim sFolderName As String
                Select Case mnYearHikitugi
                    Case Is >= 2019
                        sFolderName = mnYearHikitugi.ToString & "年度"
                    Case Else
                        sFolderName = SeirekiToWareki(mnYearHikitugi) & "年度"
                End Select
                ListHikitugi.Items.Add(sFolderName & "\")

                Dim nCount = 0
                Dim sEachFoldersName(0) As String
                Dim sFoldersPath() As String = System.IO.Directory.GetDirectories(sSourcePath & "File\")
                For I = 0 To sFoldersPath.Length - 1
                    If sFoldersPath(I).Length > 0 Then
                        Dim sEachFoldersName1 As String = System.IO.Path.GetFileName(sFoldersPath(I))
                        ' All other subfolders are gathered, excluding the one already added, so
                        ' that none appears twice.
                        If sEachFoldersName1 <> sFolderName Then
                            nCount = nCount + 1
                            ReDim Preserve sEachFoldersName(nCount - 1)
                            sEachFoldersName(nCount - 1) = sEachFoldersName1 & "\"
                        End If
                    End If

                Next

                For I = 0 To nCount - 1
                    Dim nCntDb As Integer = 0
                    If System.IO.File.Exists(sSourcePath & "File\" & sEachFoldersName(I) & "LpCri.mdb") Then
                        nCntDb = nCntDb + 1
                    End If
                    If System.IO.File.Exists(sSourcePath & "File\" & sEachFoldersName(I) & "LpExp.mdb") Then
                        nCntDb = nCntDb + 1
                    End If
                    If System.IO.File.Exists(sSourcePath & "File\" & sEachFoldersName(I) & "LpVal.mdb") Then
                        nCntDb = nCntDb + 1
                    End If
                    ' A subfolder is listed only when it holds at least one of LpCri.mdb,
                    ' LpExp.mdb or LpVal.mdb.
                    If nCntDb > 0 Then
                        ListHikitugi.Items.Add(sEachFoldersName(I))
                    End If
                Next
        End Select
        If ListHikitugi.Items.Count >= 1 Then
            ' The last entry is preselected, which is the last qualifying subfolder, or the year
            ' folder when no other subfolder qualifies.
            ListHikitugi.SelectedIndex = ListHikitugi.Items.Count - 1
        End If
        ' With a single entry the list is hidden, but it still stays selected. ListHikitugi.Text
        ' therefore still supplies the folder used on NEXT.
        If ListHikitugi.Items.Count >= 2 Then
            LabelHikitugi.Visible = True
            ListHikitugi.Visible = True
        Else
            LabelHikitugi.Visible = False
            ListHikitugi.Visible = False
        End If
        ' This enables the next button, which RefreshFukugen may have disabled.
        ButtonMove1.Enabled = True
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonMove_Click(sender As Object, e As EventArgs) Handles ButtonMove0.Click, ButtonMove1.Click
        Dim oButton As Button = TryCast(sender, Button)

        On Error Resume Next
        SetLocationAllForm(Me)

        'ボタンにより処理分ける
        Select Case ThatsNull(oButton.Tag)
            Case "BACK"
                Me.Hide()
                FormMenu.Show()

            Case "NEXT"
                Select Case geHikitugiType
                    Case genmHikitugiType.insHikitugi
                        If InputErr() = True Then Exit Sub
                        SetLocationAllForm(Me)
                        Me.Hide()
                        gnSourceYear = mnYearHikitugi
                        gsSourceAppPath = LabelDir.Text
                        Dim sSourceAppPath = gsSourceAppPath
                        ' The server root is used only when the checkbox is both enabled and
                        ' ticked. gsSourceAppPath stays the local folder either way.
                        If mbServerMode = True AndAlso
                            CheckServer.Enabled AndAlso
                            CheckServer.Checked Then
                            sSourceAppPath = LabelServerDir.Text
                        End If
                        gsSourceDataPath = sSourceAppPath & "File\" & ListHikitugi.Text
                        ' Re-initialising frmTargetFile1 only on a change keeps its state when the
                        ' user goes back and forward again without picking a different source.
                        If msSourcePath <> gsSourceDataPath Then
                            frmTargetFile1.Disp()
                            msSourcePath = gsSourceDataPath
                        End If
                        frmTargetFile1.Show()

                    Case genmHikitugiType.insFukugen
                        ' In restore mode, source and target are the same installation and the
                        ' same year.
                        gsSourceAppPath = gsTargetAppPath
                        gsSourceDataPath = gsTargetDataPath
                        msSourcePath = gsSourceDataPath
                        gnSourceYear = gnCurrentYear
                        If ListFukugen.Items.Count > 0 Then
                            gsToday = ListFukugen.Text
                            ' Removing "/", " " and ":" turns the displayed "YYYY/MM/DD hh:mm"
                            ' back into the twelve characters taken from the backup file name.
                            gsToday = Replace(gsToday, "/", "")
                            gsToday = Replace(gsToday, " ", "")
                            gsToday = Replace(gsToday, ":", "")
                        End If
                        Me.Hide()
                        Call HikitugiFukugen()
                        ' The flag is set before DisposeFormInstance and Close, so it is already
                        ' True when FormClosing calls ShowCancelMessage. The same order is used in
                        ' ButtonCancel_Click.
                        gbShowedCancelMessage = True
                        DisposeFormInstance(Me)
                        Me.Close()
                End Select

        End Select
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        On Error Resume Next
        Select Case MsgBox(gsCaption & "を中止しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gsCaption & gnCurrentYear.ToString)
            Case MsgBoxResult.Yes
                gbShowedCancelMessage = True
                DisposeFormInstance(Me)
                Me.Close()
            Case MsgBoxResult.No
        End Select
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Finds the old installation folder by checking three settings sources in turn: an XML file in
    ''' the common app-data folder, an ini file there, and then an ini file in the Windows folder.
    ''' Within each source, the year sections are tried from newest to oldest, then the ML2000
    ''' section, and the first non-empty InstPath wins.
    ''' </summary>
    Private Function GetOldDirML() As String
        Dim typOpp As String, sPath As String

        On Error Resume Next

        '見積ランド2000を探す
        sPath = ""
        Dim sXmlFilePath = gsCommonAppDataDir & "LpML2000.xml"
        If System.IO.File.Exists(sXmlFilePath) Then
            ' The XML search covers year sections back to 2012, while the ini searches go back to
            ' 2003.
            For I = 2022 To 2012 Step -1
                sPath = GetXmlSettingStr(sXmlFilePath, "ML" & I, "InstPath")
                If Len(sPath) > 0 Then
                    Exit For
                End If
            Next
            If sPath.Length = 0 Then
                sPath = GetXmlSettingStr(sXmlFilePath, "ML2000", "InstPath")
            End If
        End If

        If sPath.Length = 0 Then
            sXmlFilePath = gsCommonAppDataDir & "LpML2000.ini"
            If System.IO.File.Exists(sXmlFilePath) Then
                With New ClassHandleIniFile
                    .FileName = sXmlFilePath
                    For I = 2022 To 2003 Step -1
                        .Section = "ML" & I.ToString
                        sPath = .GetString("InstPath")
                        If Len(sPath) > 0 Then
                            Exit For
                        End If
                    Next
                    If Len(sPath) = 0 Then
                        .Section = "ML2000"
                        sPath = .GetString("InstPath")
                    End If

                End With
            End If
        End If

        If sPath.Length = 0 Then
            sXmlFilePath = gsWinDir & "LpML2000.ini"
            If System.IO.File.Exists(sXmlFilePath) Then
                With New ClassHandleIniFile
                    .FileName = sXmlFilePath
                    For I = 2022 To 2003 Step -1
                        .Section = "ML" & I.ToString
                        sPath = .GetString("InstPath")
                        If Len(sPath) > 0 Then
                            Exit For
                        End If
                    Next
                    If Len(sPath) = 0 Then
                        .Section = "ML2000"
                        sPath = .GetString("InstPath")
                    End If

                End With
            End If
        End If

        If sPath.Length > 0 Then
            typOpp = AddYenMark(sPath)
        Else
            ' With nothing found, the default is on the Windows drive. For example, gsWinDir
            ' "C:\Windows\" gives "C:\VelmeMex\Land2022\".
            typOpp = "" & Strings.Left(gsWinDir, 1) & ":\VelmeMex\Land" & 2022.ToString & "\"
        End If

        If Err.Number <> 0 Then Err.Clear()
        GetOldDirML = typOpp
    End Function
    ''' <summary>
    ''' Mirrors GetOldDirML, using files and sections named CL instead of ML.
    ''' </summary>
    Private Function GetOldDirCL() As String
        Dim typOpp As String, sPath As String

        On Error Resume Next
        sPath = ""
        Dim sXmlFilePath = gsCommonAppDataDir & "LpCL2000.xml"
        If System.IO.File.Exists(sXmlFilePath) Then
            For I = 2022 To 2012 Step -1
                sPath = GetXmlSettingStr(sXmlFilePath, "CL" & I, "InstPath")
                If Len(sPath) > 0 Then
                    Exit For
                End If
            Next
            If sPath.Length = 0 Then
                sPath = GetXmlSettingStr(sXmlFilePath, "CL2000", "InstPath")
            End If
        End If

        If sPath.Length = 0 Then
            sXmlFilePath = gsCommonAppDataDir & "LpCL2000.ini"
            If System.IO.File.Exists(sXmlFilePath) Then
                With New ClassHandleIniFile
                    .FileName = sXmlFilePath
                    For I = 2022 To 2003 Step -1
                        .Section = "CL" & I.ToString
                        sPath = .GetString("InstPath")
                        If Len(sPath) > 0 Then
                            Exit For
                        End If
                    Next
                    If Len(sPath) = 0 Then
                        .Section = "CL2000"
                        sPath = .GetString("InstPath")
                    End If

                End With
            End If
        End If

        If sPath.Length = 0 Then
            sXmlFilePath = gsWinDir & "LpCL2000.ini"
            If System.IO.File.Exists(sXmlFilePath) Then
                With New ClassHandleIniFile
                    .FileName = sXmlFilePath
                    For I = 2022 To 2003 Step -1
                        .Section = "CL" & I.ToString
                        sPath = .GetString("InstPath")
                        If Len(sPath) > 0 Then
                            Exit For
                        End If
                    Next
                    If Len(sPath) = 0 Then
                        .Section = "CL2000"
                        sPath = .GetString("InstPath")
                    End If

                End With
            End If
        End If

        If sPath.Length > 0 Then
            typOpp = AddYenMark(sPath)
        Else
            ' The default is the same folder name as in GetOldDirML but with a "D" added before
            ' the final backslash.
            typOpp = "" & Strings.Left(gsWinDir, 1) & ":\VelmeMex\Land" & 2022.ToString & "D\"
        End If

        If Err.Number <> 0 Then Err.Clear()
        GetOldDirCL = typOpp
    End Function


    Private Sub ButtonSelectTarget_Click(sender As Object, e As EventArgs) Handles ButtonSelectTarget.Click
        On Error Resume Next
        ' The dialog's result is ignored; any effect happens inside FormSelectTarget.
        Using oFormSelectTarget As New FormSelectTarget
            oFormSelectTarget.ShowDialog()
        End Using
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Shows ButtonSelectTarget only when at least two subfolders of the target File folder hold
    ''' any of LpCri.mdb, LpExp.mdb or LpVal.mdb. The scan stops as soon as the second such folder
    ''' is found.
    ''' </summary>
    Private Sub SetVisibleButtonSelectTarget()
        On Error Resume Next
        ButtonSelectTarget.Visible = False
        Dim nCountAll = 0
        Dim sEachFoldersName(0) As String
        Dim sFoldersPath() As String = System.IO.Directory.GetDirectories(gsTargetAppPath & "File\")
        For I = 0 To sFoldersPath.Length - 1
            If sFoldersPath(I).Length > 0 Then
                Dim sEachFoldersName1 As String = System.IO.Path.GetFileName(sFoldersPath(I))
                nCountAll = nCountAll + 1
                ReDim Preserve sEachFoldersName(nCountAll - 1)
                sEachFoldersName(nCountAll - 1) = sEachFoldersName1 & "\"
            End If

        Next
        Dim nCount = 0
        For I = 0 To nCountAll - 1
            Dim nCntDb As Integer = 0
            If System.IO.File.Exists(gsTargetAppPath & "File\" & sEachFoldersName(I) & "LpCri.mdb") Then
                nCntDb = nCntDb + 1
            End If
            If System.IO.File.Exists(gsTargetAppPath & "File\" & sEachFoldersName(I) & "LpExp.mdb") Then
                nCntDb = nCntDb + 1
            End If
            If System.IO.File.Exists(gsTargetAppPath & "File\" & sEachFoldersName(I) & "LpVal.mdb") Then
                nCntDb = nCntDb + 1
            End If
            If nCntDb > 0 Then
                nCount = nCount + 1
                If nCount >= 2 Then
                    ButtonSelectTarget.Visible = True
                    Exit For
                End If
            End If
        Next
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns "" unless all of the following hold: server mode is on, the source installation
    ''' itself reports a count above 1, its Checker\LpNet.ini exists, and the first field read from
    ''' that file names a folder containing LpSet.mdb.
    ''' </summary>
    Private Function GetSourceServerPath(sSourceAppPath As String) As String
        Dim sServerPath As String = ""
        On Error Resume Next
        If mbServerMode Then
            Dim sNecilPath = sSourceAppPath & "LpNecil.ini"
            If System.IO.File.Exists(sNecilPath) Then
                If GetNetCnt(sSourceAppPath) > 1 Then
                    Dim sNetPath = sSourceAppPath & "Checker\LpNet.ini"
                    If System.IO.File.Exists(sNetPath) Then
                        Dim nFileNneber = FreeFile()
                        Dim sText As String = ""
                        ' Input reads only the first delimited field of the file.
                        FileOpen(nFileNneber, sNetPath, OpenMode.Input)
                        Input(nFileNneber, sText)
                        FileClose(nFileNneber)
                        If ThatsNull(sText).Length > 0 Then
                            ' The field is joined to "LpSet.mdb" without a separator, so it must
                            ' already end in a backslash for this check to pass.
                            Dim sKeikakuPath = sText & "LpSet.mdb"
                            If System.IO.File.Exists(sKeikakuPath) Then
                                sServerPath = (sText)
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
        Return sServerPath
    End Function

    ''' <summary>
    ''' Returns 1 unless GetNecilCount decodes a larger value. A missing or unreadable LpNecil.ini
    ''' leaves sBuff empty, and GetNecilCount then returns 1 because of the length check.
    ''' </summary>
    Friend Function GetNetCnt(sPath As String) As Integer
        On Error Resume Next
        Dim nCnt As Integer = 1
        Dim sBuff As String = ""
        Dim nFileNo As Integer = FreeFile()
        FileOpen(nFileNo, sPath & "LpNecil.ini", OpenMode.Input)
        Input(nFileNo, sBuff)

        FileClose(nFileNo)
        If sBuff = "658919336873230154669311053578" Then
            nCnt = 1
        Else
            nCnt = GetNecilCount(sBuff)
        End If
        If Err.Number <> 0 Then Err.Clear()
        GetNetCnt = nCnt

    End Function

    ''' <summary>
    ''' Treats s as six groups of five digit characters read through ThatsNullInt. The fifth digit
    ''' of each group is a check digit, and the provisional result is e0 + e1 + e2 - e3 - e4 + e5
    ''' from those six check digits.
    ''' </summary>
    Private Function GetNecilCount(s As String) As Integer
        Dim nResult As Integer = 1
        Dim nEnc(5) As Integer

        On Error Resume Next

        If Len(s) <> 30 Then
            Return 1
        End If

        For I = 0 To 5
            nEnc(I) = ThatsNullInt(s.Substring(5 * I + 4, 1))
        Next
        nResult = nEnc(0) + nEnc(1) + nEnc(2) - nEnc(3) - nEnc(4) + nEnc(5)

        For I = 0 To 5
            Dim nArray(3) As Integer
            For J = 0 To 3
                nArray(J) = ThatsNullInt(s.Substring(5 * I + J, 1))
            Next
            Dim bEnc As Boolean
            Select Case I
                Case 0, 2, 3
                    ' Each group's first four digits, weighted as in the formulas below, must
                    ' equal that group's check digit. Any single mismatch resets the result to 1.
                    bEnc = (nArray(0) * 7 + nArray(1) * 3 - nArray(2) * 5 - nArray(3) = nEnc(I))
                Case 1
                    bEnc = (nArray(0) * 3 + nArray(1) * 3 - nArray(2) * 7 - nArray(3) = nEnc(I))
                Case Else
                    bEnc = (nArray(0) * 2 + nArray(1) * 1 - nArray(2) * 3 - nArray(3) = nEnc(I))
            End Select
            If Not bEnc Then
                nResult = 1
            End If
        Next
        ' When the result is 1, the second form is tried. This applies whether the checksum failed
        ' or genuinely summed to 1.
        If nResult = 1 Then
            If s.Length = 30 Then
                Dim skey = "658919336873230154669311053578"
                ' This comparison covers every position except the zero-based indexes 4, 14, 24
                ' and 29. The count is then digit 4 plus digit 14 minus digit 24, using Mid$'s
                ' one-based positions 5, 15 and 25. For example, digits 3, 2 and 1 give 3 + 2 - 1
                ' = 4.
                If s.Substring(0, 4) = skey.Substring(0, 4) AndAlso
                    s.Substring(5, 9) = skey.Substring(5, 9) AndAlso
                    s.Substring(15, 9) = skey.Substring(15, 9) AndAlso
                    s.Substring(25, 4) = skey.Substring(25, 4) Then
                    nResult = ThatsNullInt(Mid$(s, 5, 1)) _
                    + ThatsNullInt(Mid$(s, 15, 1)) _
                    - ThatsNullInt(Mid$(s, 25, 1))
                End If
                ' A negative count falls back to 1, as does any runtime error below, so callers
                ' never receive less than 1.
                If nResult < 0 Then
                    nResult = 1
                End If
            End If
        End If
        If Err.Number <> 0 Then
            nResult = 1
            Err.Clear()
        End If
        GetNecilCount = nResult
    End Function

    Private Sub CheckServer_CheckedChanged(sender As Object, e As EventArgs) Handles CheckServer.CheckedChanged
        On Error Resume Next
        LabelServerDir.Enabled = (CheckServer.Enabled And CheckServer.Checked)
        ' Toggling the checkbox switches the root that subfolders are searched under, so the list
        ' must be rebuilt.
        RefreshHikitugi()
        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class
