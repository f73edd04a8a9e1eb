''' <summary>
''' Info2(入力項目の説明)を表示する参考ウィンドウ。閉じるボタンでは隠すだけで、次の表示で使い直す。
''' </summary>
Public Class FormInfo2
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelCaption As New Label
    Friend WithEvents TextInfo As New TextBox

    Public Sub New()
        Text = "説明"
        ClientSize = New Size(400, 300)
        MinimizeBox = False
        ShowInTaskbar = False
        LabelCaption.Name = "LabelCaption"
        TextInfo.Name = "TextInfo"
        LabelCaption.Dock = DockStyle.Top
        LabelCaption.Height = 20
        TextInfo.Multiline = True
        TextInfo.ReadOnly = True
        TextInfo.ScrollBars = ScrollBars.Vertical
        TextInfo.Dock = DockStyle.Fill
        Controls.Add(TextInfo)
        Controls.Add(LabelCaption)
    End Sub

    Friend Sub ShowInfo(ByVal sCaption As String, ByVal sText As String, ByVal frmParent As Form)
        LabelCaption.Text = sCaption
        TextInfo.Text = sText.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        TextInfo.Select(0, 0)
        If Not Visible Then Show(frmParent)
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Activate()
    End Sub

    Private Sub FormInfo2_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

End Class
