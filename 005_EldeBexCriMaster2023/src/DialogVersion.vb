''' <summary>
''' Shows the program's version dialog. On load it fills the window caption and three labels from
''' shared globals: the title, this file's version, the parent type with its year, and the current
''' year. OK closes the dialog with an OK result, and clicking either link label asks the shell to
''' open that label's text.
''' </summary>
Friend Class DialogVersion

    Private Sub dlgVersion_Load(sender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        Me.Text = gsTitle & "のバージョン情報"

        LabelName1.Text = gsTitle & " Version " & GetMyFileVersion(-1)

        ' Only the two known parent types get a second-line caption; any other value leaves
        ' LabelName2 as designed.
        Select Case geOyaType

            Case genumOyaType.eMit
                LabelName2.Text = "for 見積ランド" & gnOyaYear

            Case genumOyaType.eDob
                LabelName2.Text = "for ランド" & gnOyaYear

        End Select

        LabelName3.Text = "Copyright (C) 1994-" & gnYear & " ㈱サンプル企画"

        If Err.Number Then

            ' Load errors are shown in a message box only in staff mode; otherwise they are
            ' cleared silently.
            If gbStaffMode Then
                MsgBox(Err.Description, vbCritical, "Form_Load")
            End If

            Err.Clear()

        End If

        If Err.Number Then

            Err.Clear()

        End If

        On Error GoTo 0

    End Sub

    Private Sub cmdOK_Click(sender As System.Object, eventArgs As System.EventArgs) Handles ButtonOK.Click

        On Error Resume Next

        Me.DialogResult = DialogResult.OK

        If Err.Number Then

            Err.Clear()

        End If

        On Error GoTo 0

    End Sub

    Private Sub lblUrl_Click(sender As System.Object, eventArgs As System.EventArgs) Handles LabelUrl0.Click, LabelUrl1.Click

        Dim oLabel As System.Windows.Forms.Label = TryCast(sender, System.Windows.Forms.Label)

        Using oProcess As New System.Diagnostics.Process

            Try
                With oProcess.StartInfo
                    .FileName = oLabel.Text
                    ' The "Open" verb hands the label text to the shell, so a web address opens in
                    ' its default handler; any failure to start is caught and ignored.
                    .Verb = "Open"
                End With

                oProcess.Start()

            Catch ex As Exception
                Err.Clear()

            End Try

        End Using

        If Err.Number Then

            Err.Clear()

        End If

    End Sub
End Class
