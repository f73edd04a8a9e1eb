''' <summary>
''' Modal dialog that asks for a page range. cmdOK_Click accepts two numbers of at least 1, orders
''' them so the beginning is not after the end, stores them and closes the dialog with OK. The
''' caller then reads BeginPage and EndPage, which stay 0 if OK was never accepted.
''' </summary>
Friend Class FormAskAnalyzePage

    Private mlBegin As Integer
    Private mlEnd As Integer

    <System.Diagnostics.DebuggerNonUserCode()>
    Friend Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Friend ReadOnly Property BeginPage() As Integer
        Get
            On Error Resume Next

            BeginPage = mlBegin

            If (Err.Number <> 0) Then
                Err.Clear()
            End If

        End Get
    End Property

    Friend ReadOnly Property EndPage() As Integer
        Get
            On Error Resume Next

            EndPage = mlEnd

            If (Err.Number <> 0) Then
                Err.Clear()
            End If

        End Get
    End Property

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles cmdOK.Click

        On Error Resume Next

        If Not IsNumeric(txtBegin.Text) Then
            MsgBox("開始ページに数値を入力してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtBegin.Focus()
            Exit Sub
        ElseIf Not IsNumeric(txtEnd.Text) Then
            MsgBox("終了ページに数値を入力してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtEnd.Focus()
            Exit Sub
        ElseIf ThatsNullNum(txtBegin.Text, 0) < 1 Then
            MsgBox("開始ページにマイナスの値は設定できません", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtBegin.Focus()
            Exit Sub
        ElseIf ThatsNullNum(txtEnd.Text, 0) < 1 Then
            MsgBox("終了ページにマイナスの値は設定できません。確認してください。", MsgBoxStyle.OkOnly, "確認メッセージ")
            txtEnd.Focus()
            Exit Sub
        End If


        mlBegin = ThatsNullNum(txtBegin.Text, 0)
        mlEnd = ThatsNullNum(txtEnd.Text, 0)

        ' A reversed entry such as 9 and 3 is stored as pages 3 to 9 rather than rejected.
        If mlBegin > mlEnd Then
            Dim lPage As Integer
            lPage = mlBegin
            mlBegin = mlEnd
            mlEnd = lPage
        End If

        ' Hiding keeps the instance alive, so the caller can still read BeginPage and EndPage
        ' after the dialog returns.
        Me.Hide()
        ' Mono re-enables the forms its ShowDialog disabled only when DialogResult is set.
        DialogResult = DialogResult.OK

        If (Err.Number <> 0) Then
            Err.Clear()
        End If

    End Sub

    Private Sub txtBegin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles txtBegin.Enter

        On Error Resume Next

        ' Selecting all the text on entry lets typing replace the old number instead of adding to
        ' it.
        txtBegin.SelectionStart = 0
        txtBegin.SelectionLength = Len(txtBegin.Text)

        If (Err.Number <> 0) Then
            Err.Clear()
        End If
    End Sub

    Private Sub txtEnd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles txtEnd.Enter

        On Error Resume Next

        txtEnd.SelectionStart = 0
        txtEnd.SelectionLength = Len(txtEnd.Text)

        If (Err.Number <> 0) Then
            Err.Clear()
        End If

    End Sub
End Class
