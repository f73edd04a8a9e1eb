' Shows the program's version dialog: it sets the window title and version label, picks a subtitle
' from geOyaType and gnYear, and opens a link label's text through the shell when it is clicked.
' Errors in Load are carried over by On Error Resume Next and shown only in staff mode.
Option Strict Off
Option Explicit On
Partial Friend Class dlgVersion
	Inherits System.Windows.Forms.Form


    Private Sub dlgVersion_Load(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing statement is skipped, and the check below reports only the most recent
        ' error.
        On Error Resume Next

        Me.Text = "代価管理2023のバージョン情報"
        _lbl_0.Text = "代価管理2023 Version " & GetMyFileVersion(-1)

        ' For any other geOyaType value, _lbl_1 keeps its designer text.
        Select Case geOyaType
            Case genmOyaType.geMit
                _lbl_1.Text = "for 見積ランド" & gnYear

            Case genmOyaType.geDob
                _lbl_1.Text = "for ランド" & gnYear

        End Select

        If Err.Number <> 0 Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
            End If

            Err.Clear()
        End If

        Exit Sub

Form_Load_ERR:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Exit Sub

cmdOK_Click_ERR:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub lblUrl_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles _lblUrl_1.Click, _lblUrl_0.Click
        Dim lsUrl As String
        Dim lbl As Label = CType(eventSender, Label)

        ' The clicked label's own text is the target to open.
        lsUrl = lbl.Text

        Dim proc As New System.Diagnostics.Process

        ' プロセスを開く
        Try
            With proc
                .StartInfo.FileName = lsUrl 'ショートカットのフルパス
                ' The "Open" verb lets the shell choose the handler for that target.
                .StartInfo.Verb = "Open" '動詞(今回は決め打ちで開く)
                .Start()
            End With
        Catch
            ' A failure to start the target is discarded silently.
            Err.Clear()
        Finally
            ' プロセスを破棄する
            proc.Dispose()
        End Try

    End Sub

End Class
