' Shows the opening menu of the data carry-over and restore tool. On load it runs Main, builds the
' button captions, and enables the restore button only when saved settings files are found. Either
' button records its mode in the shared geHikitugiType and gsCaption, hides this menu and opens
' frmTargetDir. Runtime errors in the handlers are swallowed by On Error Resume Next and cleared
' at the end.
Imports System.IO

Friend Class FormMenu
    Inherits System.Windows.Forms.Form

    '=== 20060621 ===
    Private Sub FormMenu_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call DisposeFormInstance(Me)
    End Sub

    Private Sub FormMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Call Main()

        Me.Text = "データの引継・復元" & gnCurrentYear.ToString()

        lblMove0.Text = gsAppName & 2023.ToString() & "のデータに旧バージョンで作成した" & vbCrLf & _
                        "データ(表紙・設定・経費・単価・代価)を引き継ぎます。"

        cmdMove0.Text = gsAppName & "2000～" & 2022.ToString() & "のデータを引き継ぐ..."

        cmdMove1.Text = gsAppName & 2023.ToString() & "のデータを復元する..."

        Dim sFiles() As String
        ' The ? in the pattern matches any single character before "ld". If GetFiles raises an
        ' error, Resume Next skips the assignment, so sFiles stays Nothing and the restore button
        ' is disabled.
        sFiles = Directory.GetFiles(gsTargetAppPath & "File\", "LpSet20*.?ld")
        If sFiles IsNot Nothing AndAlso sFiles.Length > 0 Then
            cmdMove1.Enabled = True
            lblMove1.ForeColor = System.Drawing.SystemColors.ControlText
        Else
            cmdMove1.Enabled = False
            lblMove1.ForeColor = System.Drawing.SystemColors.ControlDark
        End If
        sFiles = Nothing

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub cmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMove0.Click, cmdMove1.Click
        On Error Resume Next

        Dim btnSender As Button = TryCast(sender, Button)

        Call SetLocationAllForm(Me)

        Me.Hide()

        ' The button's Tag picks the mode. A Tag other than HIKITUGI or FUKUGEN leaves
        ' geHikitugiType and gsCaption as they were, yet the target form is still shown.
        Select Case ThatsNull(btnSender.Tag)

            Case "HIKITUGI"
                geHikitugiType = genmHikitugiType.insHikitugi
                gsCaption = "データの引き継ぎ"

            Case "FUKUGEN"
                geHikitugiType = genmHikitugiType.insFukugen
                gsCaption = "データの復元"

        End Select

        frmTargetDir.Disp()
        frmTargetDir.Show()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        'v2.7.0.15 追加
        Call DisposeFormInstance(Me)

        Me.Close()
    End Sub

    Private Sub frmMenu_VisibleChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.VisibleChanged
        ' When gsCommand is hikitugi, the menu is hidden each time it becomes visible, so it never
        ' stays on screen.
        If gsCommand = "hikitugi" Then
            Me.Hide()
        End If
    End Sub

End Class
