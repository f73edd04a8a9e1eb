''' <summary>The program started as My.Application starts it: FormMenu, whose Load runs mdlMain.Main.</summary>
Public Class MenuTests

    ''' <summary>The program's folder: My.Application.Info is made to describe the program, not the test host.</summary>
    Private Shared ReadOnly ExeDir As String = UseProgramInfo()

    Private Shared Function UseProgramInfo() As String
        Dim asm As Reflection.Assembly = GetType(FormMenu).Assembly
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            SetValue(Global.EldeBex.LpHikitugi2023.My.MyProject.Application, New ApplicationServices.AssemblyInfo(asm))
        Return Path.GetDirectoryName(asm.Location)
    End Function

    ''' <summary>A fresh install whose File\ the program finds beside it.</summary>
    Private Shared Function StartMenu(Optional setup As Action(Of String) = Nothing) As FormMenu
        Dim tgt As String = MakeInstall("2023年度")
        If setup IsNot Nothing Then setup(tgt)
        Process.Start("ln", "-sfn """ & tgt & "File"" """ & Path.Combine(ExeDir, "File") & """").WaitForExit()
        Assert.True(File.Exists(Global.EldeBex.LpHikitugi2023.My.MyProject.Application.Info.DirectoryPath & "/File/LpSet.mdb"))
        gbShowedCancelMessage = False
        gbCommandNoMessage = False
        Dim f As FormMenu = Global.EldeBex.LpHikitugi2023.My.MyProject.Forms.FormMenu
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub Quit()
        gbShowedCancelMessage = True
        DisposeFormInstance()
        Global.EldeBex.LpHikitugi2023.My.MyProject.Forms.FormMenu = Nothing
    End Sub

    <Fact>
    Public Sub Menu_PassesTheStartChecks()
        Dim f As FormMenu = StartMenu()
        Try
            Assert.Equal("見積ランド", gsAppName)
            Assert.EndsWith("File\2023年度\", gsTargetDataPath)
            Assert.Equal("見積ランド2000～2022のデータを引き継ぐ...", Ctl(Of Button)(f, "cmdMove0").Text)
            Assert.False(Ctl(Of Button)(f, "cmdMove1").Enabled)
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub Restore_PutsBackTheStampedBackup()
        Dim f As FormMenu = StartMenu(Sub(t)
                                          Exec(t & "File/LpSet.mdb", "INSERT INTO Setting ([Type], [Name], StrValue) VALUES (1, '設定', '前');")
                                          File.Copy(t & "File/LpSet.mdb", t & "File/LpSet202301021530.old")
                                          Exec(t & "File/LpSet.mdb", "UPDATE Setting SET StrValue='後' WHERE [Name]='設定';")
                                      End Sub)
        Try
            Dim menuRestore As Button = Ctl(Of Button)(f, "cmdMove1")
            Assert.True(menuRestore.Enabled)
            menuRestore.PerformClick()
            Assert.Equal("2023/01/02 15:30", Ctl(Of ListBox)(frmTargetDir, "ListFukugen").Text)
            Dim ended As Boolean
            WhenShown(Of FormEndMsg)(Sub(m)
                                         ended = Ctl(Of Label)(m, "lblMsg").Text = "復元処理が終了しました。"
                                         Ctl(Of RadioButton)(m, "opt2").Checked = True
                                         Ctl(Of Button)(m, "cmdOk").PerformClick()
                                     End Sub)
            Ctl(Of Button)(frmTargetDir, "ButtonMove1").PerformClick()
            Assert.True(ended)
            Assert.Equal("前", Scalar(Path.Combine(ExeDir, "File/LpSet.mdb"), "SELECT StrValue FROM Setting WHERE [Name]='設定'"))
        Finally
            Quit()
        End Try
    End Sub
End Class
