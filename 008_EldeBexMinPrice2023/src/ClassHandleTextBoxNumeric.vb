''' <summary>
''' Wraps one TextBox so that its whole text is selected when it gains focus or is double-clicked,
''' and filters each typed key through TenKeyOnly with the configured decimal places. InitTextBox
''' must be called before any of this takes effect, since the handlers are bound only once txt is
''' set.
''' </summary>
Friend Class ClassHandleTextBoxNumeric

    Private WithEvents txt As TextBox
    Private mlDecimalPlace As Integer
    Private bEnter As Boolean

    Public Sub InitTextBox(ByRef txtTarget As TextBox, Optional lDecimalPlace As Integer = 0)

        On Error Resume Next

        ' Assigning a WithEvents field detaches the handlers from any earlier box and attaches
        ' them to this one.
        txt = txtTarget

        mlDecimalPlace = lDecimalPlace

        If Err.Number Then Err.Clear()

    End Sub
    Public Sub New()
        '初期化
        txt = Nothing
    End Sub

    Private Sub Text_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txt.DoubleClick

        On Error Resume Next

        txt.SelectAll()

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub Text_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txt.Enter

        On Error Resume Next

        txt.SelectAll()
        ' A button still held means focus came from a click, so the next MouseDown selects all
        ' again.
        bEnter = (Control.MouseButtons <> MouseButtons.None)

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub Text_MouseDown(ByVal sender As Object, ByVal e As EventArgs) Handles txt.MouseDown

        On Error Resume Next

        If bEnter = True Then
            bEnter = False
            txt.SelectAll()
        End If

        If Err.Number Then Err.Clear()

    End Sub

    Private Sub Text_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt.KeyPress

        Dim KeyAscii As Integer

        KeyAscii = Asc(e.KeyChar)

        On Error Resume Next

        KeyAscii = TenKeyOnly(KeyAscii, txt, CShort(mlDecimalPlace), False, 0)

        If Err.Number Then Err.Clear()

        e.KeyChar = Chr(KeyAscii)
        ' A zero result marks the key handled, so the TextBox never receives it.
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub


End Class
