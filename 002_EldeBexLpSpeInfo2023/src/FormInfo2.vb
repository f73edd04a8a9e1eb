Option Strict Off
Option Explicit On
''' <summary>
''' Info2(入力項目の説明)を表示する参考ウィンドウ。閉じるボタンでは隠すだけで、次の表示で使い直す。
''' </summary>
Public Class FormInfo2
    Inherits System.Windows.Forms.Form

    Friend Sub ShowInfo(ByVal sCaption As String, ByVal sText As String, ByVal frmParent As Form)
        LabelCaption.Text = sCaption
        ' Line breaks are normalised: CRLF first becomes LF, then every LF becomes CRLF. For
        ' example, "a" LF "b" CRLF "c" shows as three lines with no doubled CR.
        TextInfo.Text = sText.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        TextInfo.Select(0, 0)
        ' Show(owner) runs only while the window is hidden; later calls only update the text and
        ' bring the window forward.
        If Not Visible Then Show(frmParent)
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Activate()
    End Sub

    Private Sub FormInfo2_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close is turned into Hide; any other close reason lets the form close for
        ' real.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

End Class
