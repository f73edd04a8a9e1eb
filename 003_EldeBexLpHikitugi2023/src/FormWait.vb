''' <summary>
''' Shows a wait form whose second line pairs a caller's message with a percent-complete text, and
''' whose bar label grows with that percent. On load it sets the wait cursor and the caption, clears
''' both message labels and draws 0%. Afterwards callers call SetText and SetPercent in any order,
''' since GetMessage rebuilds the line from the shared msMessage1 and msPer. Each method swallows
''' its errors.
''' </summary>
Friend Class FormWait
    Dim msMessage1 As String = ""
    Dim msPer As String = ""

	Private Sub FormWait_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		On Error Resume Next

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Text = (gsCaption + gnCurrentYear.ToString)
		LabelMessage0.Text = ""
		LabelMessage1.Text = ""

		SetPercent(0)

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
	
	Friend Sub SetText(ByVal s1 As String, ByVal s2 As String)

		On Error Resume Next

        LabelMessage0.Text = ThatsNull(s1)
        LabelMessage0.Refresh()

        msMessage1 = ThatsNull(s2)
        ' Keeps the last percent text on this line while its message changes.
        LabelMessage1.Text = GetMessage()
        LabelMessage1.Refresh()

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub
    Friend Sub SetTextB(ByVal s As String)
        On Error Resume Next

        LabelMessage0b.Text = s
        LabelMessage0b.Refresh()

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
    Dim mnShownPercent As Integer
    Friend Sub SetPercent(ByVal nPercent As Integer)

        On Error Resume Next

        ' Redraws only on a changed value, but zero or below always redraws, so the load-time
        ' reset shows although mnShownPercent starts at 0.
        If (nPercent <= 0) Or (mnShownPercent <> nPercent) Then

            msPer = nPercent.ToString & "％ 完了"
            mnShownPercent = nPercent

            LabelMessage1.Text = GetMessage()
            LabelMessage1.Refresh()

            ' Bar width is a share of LabelObi0's width: 40 with a 300-wide track gives 120.
            ' Values above 100 are not limited.
            LabelObi1.Width = CInt(nPercent * LabelObi0.Width / 100)
            LabelObi1.Refresh()

            ' Lets the form repaint while the caller's work loop keeps the thread busy.
            System.Windows.Forms.Application.DoEvents()

        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Function GetMessage() As String

        ' The two parts are joined with a full-width space.
        Return msMessage1 + "　" + msPer

    End Function

End Class
