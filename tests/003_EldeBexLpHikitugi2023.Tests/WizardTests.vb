''' <summary>The carry-over wizard's pages, driven as a user drives them.</summary>
Public Class WizardTests

    ''' <summary>The wizard's first page, with the old install found at oldDir (through LpML2000.xml).</summary>
    Private Shared Function Open(oldDir As String) As String
        Dim tgt As String = MakeInstall("2023年度")
        UseTarget(tgt)
        ' LpML2000.xml in the target install names the old install's folder under its ML2022
        ' entry, and the first page takes the folder from there.
        File.WriteAllText(tgt & "LpML2000.xml", "<Root><ML2022><InstPath>" & oldDir & "</InstPath></ML2022></Root>")
        geHikitugiType = genmHikitugiType.insHikitugi
        gsCaption = "データの引き継ぎ"
        ' MakeFormInstance creates the wizard's pages, and Disp fills the first page before it is
        ' shown.
        MakeFormInstance()
        frmTargetDir.Disp()
        frmTargetDir.Show()
        ' DoEvents lets the page finish loading before the test reads or clicks it.
        Application.DoEvents()
        Return tgt
    End Function

    Private Shared Sub Close()
        ' The flag is set before the pages are disposed, as MenuTests' Quit does.
        gbShowedCancelMessage = True
        DisposeFormInstance()
    End Sub

    <Fact>
    Public Sub Wizard_TakesTheOldInstallAndItsDataKinds()
        Dim src As String = MakeSource()
        Open(src)
        Try
            ' LabelDir shows the folder read from LpML2000.xml.
            Assert.Equal(src, Ctl(Of Label)(frmTargetDir, "LabelDir").Text)
            Ctl(Of Button)(frmTargetDir, "ButtonMove1").PerformClick()
            Assert.True(frmTargetFile1.Visible)
            ' Moving to the second page sets the source data path to the old install's 2022年度
            ' folder.
            Assert.Equal(src & "File\2022年度\", gsSourceDataPath)
            ' The price box starts checked. Clearing it and moving on clears gbSaveCri, while the
            ' other boxes, such as values, stay set.
            Assert.True(Ctl(Of CheckBox)(frmTargetFile1, "chkCri").Checked)
            Ctl(Of CheckBox)(frmTargetFile1, "chkCri").Checked = False
            Ctl(Of Button)(frmTargetFile1, "cmdMove1").PerformClick()
            Assert.True(frmTargetFile2.Visible)
            Assert.False(gbSaveCri)
            Assert.True(gbSaveVal)
        Finally
            Close()
        End Try
    End Sub

    <Fact>
    Public Sub TargetYear_IsPickedAmongTheInstallsYearFolders()
        Dim tgt As String = MakeInstall("2023年度")
        ' A second year folder with a price database gives the install two targets to choose from,
        ' and the pick button is expected to show.
        Directory.CreateDirectory(tgt & "File/2022年度")
        File.Copy(tgt & "File/2023年度/LpCri.mdb", tgt & "File/2022年度/LpCri.mdb")
        Dim src As String = MakeSource()
        UseTarget(tgt)
        File.WriteAllText(tgt & "LpML2000.xml", "<Root><ML2022><InstPath>" & src & "</InstPath></ML2022></Root>")
        geHikitugiType = genmHikitugiType.insHikitugi
        MakeFormInstance()
        Try
            frmTargetDir.Disp()
            frmTargetDir.Show()
            Dim pick As Button = Ctl(Of Button)(frmTargetDir, "ButtonSelectTarget")
            Assert.True(pick.Visible)
            Dim okShown As Boolean
            WhenShown(Of FormSelectTarget)(Sub(d)
                                               ' okShown checks that the OK button lies inside the
                                               ' dialog's client area rather than being cut off.
                                               okShown = d.ClientRectangle.Contains(Ctl(Of Button)(d, "ButtonOK").Bounds)
                                               Ctl(Of ListBox)(d, "ListSource").SelectedItem = "2022年度\"
                                               Ctl(Of Button)(d, "ButtonOK").PerformClick()
                                           End Sub)
            pick.PerformClick()
            Assert.True(okShown)
            ' Choosing 2022年度\ moves the target data path to that folder.
            Assert.Equal(tgt & "File\2022年度\", gsTargetDataPath)
        Finally
            Close()
        End Try
    End Sub

    <Fact>
    Public Sub Wizard_RefusesAFolderWithoutAnInstall()
        Dim empty As String = TempDir()
        Open(empty)
        Try
            ' The answer is set up before the click, so the not-found message box is answered and
            ' its text recorded.
            Dim said As List(Of String) = Answer(DialogResult.OK)
            Ctl(Of Button)(frmTargetDir, "ButtonMove1").PerformClick()
            Assert.Contains("見つかりませんでした", said.Single())
            ' After the message the wizard stays on its first page.
            Assert.True(frmTargetDir.Visible)
            Assert.False(frmTargetFile1.Visible)
        Finally
            Close()
        End Try
    End Sub

    <Fact>
    Public Sub AllLastYearData_SaysTheMediaIsMissing()
        Dim src As String = MakeSource()
        Open(src)
        Try
            Ctl(Of Button)(frmTargetDir, "ButtonMove1").PerformClick()
            Ctl(Of Button)(frmTargetFile1, "cmdMove1").PerformClick()
            ' Asking for all of last year's data needs the install media, so moving on opens
            ' FormDir to ask for its folder.
            Ctl(Of CheckBox)(frmTargetFile2, "chkAll").Checked = True
            Dim said As List(Of String) = Nothing
            Dim okShown As Boolean
            WhenShown(Of FormDir)(Sub(d)
                                      okShown = d.ClientRectangle.Contains(Ctl(Of Button)(d, "cmdOk").Bounds)
                                      ' OK on a folder without the media is refused with a message
                                      ' box, answered here. Cancel then gives up the search.
                                      said = Answer(DialogResult.OK)
                                      Ctl(Of Button)(d, "cmdOk").PerformClick()
                                      Ctl(Of Button)(d, "cmdCancel").PerformClick()
                                  End Sub)
            Ctl(Of Button)(frmTargetFile2, "cmdMove1").PerformClick()
            Assert.True(okShown)
            Assert.Equal("見積ランド2023が見つかりません。", said.Single())
            ' Giving up leaves gbSaveAllLastYear off and keeps the wizard on frmTargetFile2.
            Assert.False(gbSaveAllLastYear)
            Assert.True(frmTargetFile2.Visible)
        Finally
            Close()
        End Try
    End Sub

    <Fact>
    Public Sub Cancel_AsksThenClosesEveryPage()
        Open(MakeSource())
        Dim said As List(Of String) = Answer(DialogResult.Yes)
        Ctl(Of Button)(frmTargetDir, "ButtonCancel").PerformClick()
        Assert.Equal("データの引き継ぎを中止しますか？", said.Single())
        ' Yes to the question disposes every wizard page, not only the one shown.
        Assert.True(frmTargetDir.IsDisposed)
        Assert.True(frmTargetFile1.IsDisposed)
    End Sub

    <Fact>
    Public Sub EndDialog_StartsTheProgramChosen()
        Dim tgt As String = MakeInstall("2023年度")
        ' The install's main program file becomes a shell script that creates a marker file, so
        ' its start can be observed.
        File.WriteAllText(tgt & "ProgLand.exe", "#!/bin/sh" & vbLf & "touch """ & tgt & "started""" & vbLf)
        Process.Start("chmod", "+x """ & tgt & "ProgLand.exe""").WaitForExit()
        SaveAll(False)
        Dim offered() As Boolean = Nothing
        Dim okShown As Boolean
        WhenShown(Of FormEndMsg)(Sub(m)
                                     okShown = m.ClientRectangle.Contains(Ctl(Of Button)(m, "cmdOk").Bounds)
                                     ' offered records that opt0 is checked and opt1 disabled.
                                     ' With every box off no price data was carried, and the next
                                     ' test shows gbSaveCri enables opt1.
                                     offered = {Ctl(Of RadioButton)(m, "opt0").Checked, Ctl(Of RadioButton)(m, "opt1").Enabled}
                                     Ctl(Of Button)(m, "cmdOk").PerformClick()
                                 End Sub)
        ' Source and target are the same install, since only the end dialog and the program start
        ' matter here.
        Carry(tgt, tgt, endDialog:=True)
        Assert.True(okShown)
        Assert.Equal({True, False}, offered)
        ' The program starts on its own, so the marker is polled for up to 40 × 50 ms, two
        ' seconds.
        For i As Integer = 1 To 40
            If File.Exists(tgt & "started") Then Exit For
            Threading.Thread.Sleep(50)
        Next
        Assert.True(File.Exists(tgt & "started"))
    End Sub

    <Fact>
    Public Sub EndDialog_StartsThePriceMasterOfTheInstall()
        Dim tgt As String = MakeInstall("2023年度")
        ' The built 005 beside the install's data, with the libraries it loads from its own folder.
        For Each f As String In Directory.GetFiles(Path.Combine(RepoRoot, "bin"), "*.dll").Append(Path.Combine(RepoRoot, "bin", "単価管理.exe"))
            File.Copy(f, tgt & Path.GetFileName(f))
        Next
        SaveAll(False)
        ' gbSaveCri is what makes the end dialog offer the price-master program (opt1).
        gbSaveCri = True
        Dim offered As Boolean
        WhenShown(Of FormEndMsg)(Sub(m)
                                     offered = Ctl(Of RadioButton)(m, "opt1").Enabled
                                     Ctl(Of RadioButton)(m, "opt1").Checked = True
                                     Ctl(Of Button)(m, "cmdOk").PerformClick()
                                 End Sub)
        Carry(MakeSource(), tgt.TrimEnd("/"c) & "\", endDialog:=True) ' the install folder as Main names it
        Assert.True(offered)
        ' The started program's command line, as the program itself sees its own path.
        Dim args() As String = Nothing
        ' /proc is scanned for up to 100 × 100 ms. The loop looks for a process whose command line
        ' holds the install's path and an argument ending in the price-master executable, and
        ' kills that process so it does not outlive the test.
        For i As Integer = 1 To 100
            For Each d As String In Directory.GetDirectories("/proc")
                Try
                    ' A process's cmdline separates its arguments with NUL characters, hence the
                    ' split on ChrW(0). Processes that end or cannot be read are skipped by the
                    ' empty Catch.
                    Dim a() As String = File.ReadAllText(d & "/cmdline").Split(ChrW(0))
                    If a.Any(Function(s) s.StartsWith(tgt.TrimEnd("/"c)) AndAlso s.EndsWith("単価管理.exe")) Then args = a : Process.GetProcessById(CInt(Path.GetFileName(d))).Kill()
                Catch
                End Try
            Next
            If args IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The arguments must include the executable's path exactly as Path.Combine builds it from
        ' tgt.
        Assert.Contains(Path.Combine(tgt, "単価管理.exe"), args)
    End Sub
End Class
