''' <summary>The program started as My.Application starts it: FormMenu, whose Load runs mdlMain.Main.</summary>
Public Class MenuTests

    ''' <summary>The program's folder: My.Application.Info is made to describe the program, not the test host.</summary>
    Private Shared ReadOnly ExeDir As String = UseProgramInfo()

    Private Shared Function UseProgramInfo() As String
        Dim asm As Reflection.Assembly = GetType(FormMenu).Assembly
        ' Replaces My.Application's private cached AssemblyInfo, so Info.DirectoryPath and the
        ' other Info values describe the program's assembly instead of the test host. It runs
        ' once, from the shared field initializer.
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            SetValue(Global.EldeBex.LpHikitugi2023.My.MyProject.Application, New ApplicationServices.AssemblyInfo(asm))
        ' StartMenu links File and Cover into this folder, and the restore test reads the data
        ' back through it.
        Return Path.GetDirectoryName(asm.Location)
    End Function

    ''' <summary>A fresh install whose File\ and Cover\ the program finds beside it.</summary>
    Private Shared Function StartMenu(Optional setup As Action(Of String) = Nothing) As FormMenu
        Dim tgt As String = MakeInstall("2023年度")
        ' setup runs on the fresh install before the links are made, so it can seed rows and
        ' backups that the program then finds.
        If setup IsNot Nothing Then setup(tgt)
        For Each d As String In {"File", "Cover"}
            ' ln -sfn replaces any link an earlier test left, pointing the program's File and
            ' Cover at this install.
            Process.Start("ln", "-sfn """ & tgt & d & """ """ & Path.Combine(ExeDir, d) & """").WaitForExit()
        Next
        ' Reading through My.Application.Info confirms both the link and that UseProgramInfo took
        ' effect.
        Assert.True(File.Exists(Global.EldeBex.LpHikitugi2023.My.MyProject.Application.Info.DirectoryPath & "/File/LpSet.mdb"))
        gbShowedCancelMessage = False
        gbCommandNoMessage = False
        ' The My.Forms default instance is used, so Quit can clear it and the next start gets a
        ' new FormMenu.
        Dim f As FormMenu = Global.EldeBex.LpHikitugi2023.My.MyProject.Forms.FormMenu
        f.Show()
        ' DoEvents lets Load, which runs Main, finish before the test reads the globals and
        ' buttons.
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub Quit()
        gbShowedCancelMessage = True
        DisposeFormInstance()
        ' Clearing the My.Forms instance makes the next StartMenu build a fresh FormMenu.
        Global.EldeBex.LpHikitugi2023.My.MyProject.Forms.FormMenu = Nothing
    End Sub

    <Fact>
    Public Sub Menu_PassesTheStartChecks()
        Dim f As FormMenu = StartMenu()
        Try
            Assert.Equal("見積ランド", gsAppName)
            Assert.EndsWith("File\2023年度\", gsTargetDataPath)
            Assert.Equal("見積ランド2000～2022のデータを引き継ぐ...", Ctl(Of Button)(f, "cmdMove0").Text)
            ' The restore button (cmdMove1) is off on a fresh install, which has no .old backups.
            ' The restore test enables it by adding them.
            Assert.False(Ctl(Of Button)(f, "cmdMove1").Enabled)
        Finally
            Quit()
        End Try
    End Sub

    ''' <summary>Each data kind the restore puts back: database, table, column, the row's other columns and their values.</summary>
    Private Shared ReadOnly Kinds()() As String = {
        New String() {"Cover/LpCover", "CoverItem", "Name", "CoverID, ", "102, "},
        New String() {"File/LpSet", "Setting", "StrValue", "[Type], [Name], ", "1, '設定', "},
        New String() {"File/LpEstIndex", "EstIndex", "EstFileName", "EstCode, ", "7, "},
        New String() {"File/2023年度/LpBox", "Val", "Code", "", ""},
        New String() {"File/2023年度/LpExp", "Expenses", "Name1", "[ID], Big, Mdl, Sml, ", "900, 11, 1, 1, "},
        New String() {"File/2023年度/LpCri", "Cri", "cName", "Code, ", "'U00000000001', "},
        New String() {"File/2023年度/LpVal", "Val160", "vName", "Code, ", "'160000000000000000001', "},
        New String() {"File/2023年度/LpFind", "FindDictionary", "Word", "[ID], DefaultValue, ", "5, 0, "}}

    <Fact>
    Public Sub Restore_PutsBackTheStampedBackupOfEachDataKind()
        Dim f As FormMenu = StartMenu(Sub(t)
                                          For Each k As String() In Kinds
                                              ' Each kind gets a row whose column reads 前 and is
                                              ' backed up under stamp 202301021530. The row is
                                              ' then changed to 後, so only a real restore brings 前
                                              ' back.
                                              Exec(t & k(0) & ".mdb", "INSERT INTO " & k(1) & " (" & k(3) & k(2) & ") VALUES (" & k(4) & "'前');")
                                              File.Copy(t & k(0) & ".mdb", t & k(0) & "202301021530.old")
                                              Exec(t & k(0) & ".mdb", "UPDATE " & k(1) & " SET " & k(2) & "='後' WHERE " & k(2) & "='前';")
                                          Next
                                      End Sub)
        Try
            Dim menuRestore As Button = Ctl(Of Button)(f, "cmdMove1")
            Assert.True(menuRestore.Enabled)
            menuRestore.PerformClick()
            ' The backup stamp 202301021530 is listed as 2023/01/02 15:30.
            Assert.Equal("2023/01/02 15:30", Ctl(Of ListBox)(frmTargetDir, "ListFukugen").Text)
            Dim ended As Boolean
            WhenShown(Of FormEndMsg)(Sub(m)
                                         ' ended is True only if the dialog shows the
                                         ' restore-finished text. opt2 is then chosen before OK.
                                         ended = Ctl(Of Label)(m, "lblMsg").Text = "復元処理が終了しました。"
                                         Ctl(Of RadioButton)(m, "opt2").Checked = True
                                         Ctl(Of Button)(m, "cmdOk").PerformClick()
                                     End Sub)
            Ctl(Of Button)(frmTargetDir, "ButtonMove1").PerformClick()
            Assert.True(ended)
            ' Read through ExeDir's links, each kind's column must hold 前 alone. No 後 remains and
            ' no second row was added.
            Assert.All(Kinds, Sub(k) Assert.Equal("前", Scalar(Path.Combine(ExeDir, k(0) & ".mdb"), "SELECT group_concat(" & k(2) & ") FROM " & k(1) & " WHERE " & k(2) & " IN ('前', '後')")))
        Finally
            Quit()
        End Try
    End Sub
End Class
