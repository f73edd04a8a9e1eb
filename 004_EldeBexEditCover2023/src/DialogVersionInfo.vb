' Fills the version dialog from gsTitle, the assembly version and the parent product type and
' year, closes it on OK, and passes clicked link labels to ExecuteLink. Every handler runs under
' On Error Resume Next and clears any error before returning, so failures here never reach the
' caller.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class DialogVersionInfo

    Private Sub frmVersion_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        On Error Resume Next

        Me.Text = gsTitle & "のバージョン情報"
        lblInfo0.Text = gsTitle & " Version " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

        Select Case geOyaType
            Case genmOyaType.eMit
                lblInfo1.Text = "for 見積ランド" & gnOyaYear
            Case genmOyaType.eDob
                lblInfo1.Text = "for ランド" & gnOyaYear
            ' Any other parent type leaves lblInfo1 unchanged.
            Case Else
        End Select

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        On Error Resume Next

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub lblUrl_Click(sender As Object, e As EventArgs) Handles lblUrl0.Click, lblUrl1.Click

        On Error Resume Next

        ' lblUrl0 is passed as is; any other sender is taken as lblUrl1, whose text gets mailto:
        ' prefixed only when it lacks it.
        If sender.Equals(lblUrl0) Then
            ExecuteLink(lblUrl0.Text, False, System.Diagnostics.ProcessWindowStyle.Normal)
        ElseIf lblUrl1.Text.StartsWith("mailto:") Then
            ExecuteLink(lblUrl1.Text, False, System.Diagnostics.ProcessWindowStyle.Normal)
        Else
            ExecuteLink("mailto:" & lblUrl1.Text, False, System.Diagnostics.ProcessWindowStyle.Normal)
        End If

        If Err.Number Then Err.Clear()

    End Sub

End Class
