''' <summary>
''' Acts as a draggable vertical splitter in the main window: dragging it with the left button
''' resizes the tool and property panels to its right. During a drag, MouseMove resizes only on
''' every eighth move event to limit work, and MouseUp always resizes at the release point. Both go
''' through ResizeForm, which clamps the position, sets the visible panels' widths and asks frmMain
''' to lay itself out again.
''' </summary>
Friend Class FormBar

    ' ----------------------------------
    ' メイン画面の幅をリサイズするバー
    ' Windows Applicationのフォームの
    ' スプリッター
    ' ----------------------------------
    Dim nStep As Integer
    Private Sub FormBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub

    Private Sub frmBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' -------------------------------------------------------------
        '   マウス移動
        '   bar を移動するだけでは、場合によってはリサイズタイミングが合わないことあり。
        '   移動中にある程度、リサイズを行う。
        '   リサイズに時間がかかると、
        '   bar を見失う可能性があるので注意.
        ' -------------------------------------------------------------
        On Error Resume Next

        If (e.Button And System.Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
            ' nStep is not reset between drags, so the counter carries over and every eighth
            ' left-button move event triggers a resize.
            nStep = (nStep + 1) Mod 8
            If nStep = 0 Then
                ' e.X is relative to the bar, so Me.Left + e.X gives the pointer position in the
                ' parent's client coordinates.
                ResizeForm(Me.Left + e.X)
            End If
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub frmBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' -------------------------------------------------------------
        '   マウスアップ
        '   指定位置で幅リサイズを行う
        '   左ボタン属性だけ抽出して処理する
        '
        ' -------------------------------------------------------------
        On Error Resume Next

        If (e.Button And System.Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
            ResizeForm(Me.Left + e.X)
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Callers pass an expression, so clamping lLeft here does not change any caller variable.
    ''' </summary>
    Private Sub ResizeForm(ByRef lLeft As Integer)
        ' --------------------------------
        ' ResizeForm
        ' 条件を超える場合の幅調整と、
        ' 他の View 画面の幅リサイズを行う
        ' 制限幅の処理をサブルーチン化
        '  lLeft には、メインフォーム内の
        ' MDIのサイズ内の幅を指定する。
        ' --------------------------------

        Dim nWidth As Integer

        On Error Resume Next

        If frmMain Is Nothing Then Exit Sub

        ' 幅 53 が最小サイズとする.
        If lLeft < 53 Then
            ' The split position is kept 53 px from both edges of the MDI client. With a 1000 px
            ' client, 20 becomes 53 (panel width 947) and 980 becomes 947 (panel width 53).
            lLeft = 53
        ElseIf lLeft > (frmMain.GetMdiClientWidth - 53) Then
            lLeft = frmMain.GetMdiClientWidth - 53
        End If

        nWidth = frmMain.GetMdiClientWidth - lLeft
        ' In a client narrower than 53 px the width would be negative, so it is floored at 0.
        If nWidth < 0 Then nWidth = 0

        ' 両画面リサイズ
        If frmTool.Visible = True Then
            ' 高さは更新しない.
            frmTool.Width = nWidth
        End If

        If frmProp.Visible = True Then
            frmProp.Width = nWidth
        End If

        ' Calling the main form's resize handler directly makes it lay out its contents again
        ' around the new panel widths.
        frmMain.FormMain_Resize(Nothing, New System.EventArgs)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub
End Class
