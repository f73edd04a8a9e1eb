' Asks the user for a folder that must contain the file named by NeedFile, and returns that folder
' as passed through AddYenMark. GetDir first tests RootDir plus NeedFile and returns at once if
' the file is there; otherwise it shows this form modally. OK, a timer tick or Cancel then sets
' msGetPath and hides the form, which ends ShowDialog. With AutoReload on, the timer keeps polling
' the chosen folder, so the dialog closes by itself once the file appears. Callers set RootDir,
' NeedFile, Msg, ErrMsg and AutoReload before calling GetDir.
Option Strict On
Option Explicit On

Friend Class FormDir
    Inherits System.Windows.Forms.Form

    Dim msRootDir As String
    Dim msNeedFile As String
    Dim mbAutoReload As Boolean
    Dim msGetPath As String
    Dim msMsg As String
    Dim msErrMsg As String

    Friend Property AutoReload() As Boolean
        Get
            AutoReload = mbAutoReload
        End Get
        Set(ByVal Value As Boolean)
            mbAutoReload = Value
        End Set
    End Property

    Friend Property NeedFile() As String
        Get
            NeedFile = msNeedFile
        End Get
        Set(ByVal Value As String)
            msNeedFile = Value
        End Set
    End Property

    Friend Property RootDir() As String
        Get
            RootDir = msRootDir
        End Get
        Set(ByVal Value As String)
            ' An empty value leaves the previous root in place. The value is stored through
            ' AddYenMark before GetDir joins it with NeedFile.
            If ThatsNull((Value)).Length > 0 Then
                msRootDir = AddYenMark(((Value)))
            End If
        End Set
    End Property


    Friend Property Msg() As String
        Get
            Msg = msMsg
        End Get
        Set(ByVal Value As String)
            msMsg = Value
        End Set
    End Property


    Friend Property ErrMsg() As String
        Get
            Return msErrMsg
        End Get
        Set(ByVal Value As String)
            msErrMsg = Value
        End Set
    End Property

    Friend Function GetDir() As String
        On Error Resume Next
        ' If the file already exists under the root, the folder is returned without showing the
        ' form.
        If System.IO.Directory.Exists(msRootDir) Then
            If System.IO.File.Exists(msRootDir & msNeedFile) Then
                GetDir = msRootDir
                Exit Function
            End If
        End If
        ' With AutoReload on, the timer polls the folder and the OK button is relabelled as a
        ' retry. Otherwise the timer stays off.
        If mbAutoReload Then
            Me.tmr.Enabled = True
            Me.cmdOk.Text = "再試行"
        Else
            tmr.Enabled = False
            Me.cmdOk.Text = "OK"
        End If
        lblMsg.Text = Me.msMsg
        lblDir.Text = AddYenMark(Me.msRootDir)
        ' ShowDialog blocks until a handler hides the form. The result is whatever msGetPath holds
        ' at that point: the folder from OK or the tick, or an empty string after Cancel.
        Me.ShowDialog()
        GetDir = msGetPath
        ' Stops polling once the dialog has closed.
        tmr.Enabled = False
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        msGetPath = ""
        Me.Hide()
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDir.Click

        On Error Resume Next

        Using w As New FolderBrowserDialog
            Dim sPath As String

            sPath = Me.lblDir.Text

            ' The trailing separator is removed only from paths longer than three characters, so a
            ' drive root such as "D:\" keeps it, while "D:\data\" becomes "D:\data".
            If Len(sPath) > 3 Then
                If Microsoft.VisualBasic.Right(sPath, 1) = "\" Or Microsoft.VisualBasic.Right(sPath, 1) = "/" Then
                    sPath = Microsoft.VisualBasic.Left(sPath, Len(sPath) - 1)
                End If
            End If

            w.Description = "CDのドライブを指定してください。"
            w.RootFolder = Environment.SpecialFolder.MyComputer
            w.SelectedPath = AddYenMark(sPath)
            w.ShowNewFolderButton = False
            ' Pauses polling while the folder browser is open, so a tick cannot hide this form
            ' behind it. Polling resumes afterwards only when AutoReload is set.
            tmr.Enabled = False
            If w.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Me.lblDir.Text = w.SelectedPath
            End If
            w.Dispose()
        End Using

        If mbAutoReload Then
            tmr.Enabled = True
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub tmr_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmr.Tick

        On Error Resume Next

        If System.IO.File.Exists(AddYenMark(Me.lblDir.Text) & msNeedFile) Then
            msGetPath = AddYenMark(Me.lblDir.Text)
            Me.Hide()
        Else
            ' When AutoReload is on, a missing file is retried on the next tick without any
            ' message.
            If Not mbAutoReload Then
                MsgBox("フォルダが見つかりません。", MsgBoxStyle.Critical, "エラーメッセージ")
            End If
            If Err.Number <> 0 Then
                Err.Clear()
            End If
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        On Error Resume Next

        If System.IO.File.Exists(AddYenMark(lblDir.Text) & msNeedFile) Then
            msGetPath = AddYenMark(Me.lblDir.Text)
            Me.Hide()
        Else
            ' If no ErrMsg was set, a default is filled in, and it remains in msErrMsg for later
            ' clicks.
            If Len(msErrMsg) = 0 Then msErrMsg = "フォルダが見つかりません。"
            MsgBox(msErrMsg, MsgBoxStyle.Critical, "エラーメッセージ")
            If Err.Number <> 0 Then Err.Clear()
        End If

    End Sub

End Class
