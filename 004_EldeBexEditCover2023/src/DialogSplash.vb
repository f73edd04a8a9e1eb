''' <summary>
''' Splash form whose load runs Main with the startup flag set, brings frmMain forward, then either
''' closes all forms and exits when ShowMenu returns -2, or docks the tool forms inside frmMain and
''' ends startup.
''' </summary>
Friend NotInheritable Class DialogSplash

    Private Sub FialogSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gbDuringStartup = True
        Call Main()

        '画面の変更や再描画の遅延を防ぐため強引に明示的に呼ぶ
        '最前面にして表示
        frmMain.TopMost = True
        frmMain.Show()
        ' Turning TopMost back off brings frmMain to the front once without keeping it above other
        ' windows.
        frmMain.TopMost = False

        'メニュー
        If ShowMenu() = -2 Then
            Call CloseAllForm(Me)

            Call Me.Close()
            Call System.Windows.Forms.Application.Exit()
        Else
            '子画面を親に入れる
            frmBar.MdiParent = frmMain
            frmProp.MdiParent = frmMain
            frmTool.MdiParent = frmMain
            frmTop.MdiParent = frmMain
            frmPrint.MdiParent = frmMain

            '画面の変更や再描画の遅延を防ぐため強引に明示的に呼ぶ
            frmMain.FormMain_Resize(Nothing, New System.EventArgs())
            frmTop.picPaper.Visible = True
            gbDuringStartup = False
            Me.Close()
        End If
    End Sub
End Class
