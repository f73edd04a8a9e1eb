''' <summary>
''' Builds a dialog from caption strings, with one label and a vertical stack of buttons, and
''' reports which button was pressed. ShowForm creates one button per caption item and sizes the
''' form to the widest caption. It then places the label and buttons and shows the form modally with
''' frmMain as owner, returning mnButtonIndex once the form closes. cmd_Click copies the clicked
''' button's Tag into mnButtonIndex and closes the dialog, and FormClosing releases the button
''' array.
''' </summary>
Friend Class DialogButtons

    ' ------------------------
    ' 汎用DialogForm
    ' モードレスで、好きなボタン
    ' とラベルをコントロール可能とする 
    ' ------------------------
    Private mnButtonIndex As Integer

    ''' <summary>
    ''' Buttons in caption order; each element's index equals its Tag and is the value ShowForm
    ''' returns when that button is clicked.
    ''' </summary>
    Private cmd() As Button

    Friend Function ShowForm(ByVal sFormCapiton As String, ByVal sLabelCapiton As String, ByVal sButtonCapiton As String) As Integer
        ' ---------------------------------
        ' 初期化および起動
        ' 　　sFormCaption          Form Caption
        ' 　　sLabelCapiton         Label Caption
        ' 　　sButtonCapiton        Button Caption Split "{;}"
        ' 戻り値
        '          -1   エラー
        '   0 〜      押されたボタンのインデックス
        ' ---------------------------------
        On Error Resume Next

        Me.Text = sFormCapiton
        lbl.Text = sLabelCapiton

        ' まずボタンを追加する.
        Dim i As Integer
        Dim nWidth As Integer
        Dim nWidthMax As Integer

        Dim strButtonCaption As String

        ' The first button is created even when the first item is empty, so cmd always has at
        ' least one element for the sizing and layout code below.
        strButtonCaption = ChooseItem(sButtonCapiton, 1)

        ReDim cmd(0)
        cmd(0) = New Button()
        cmd(0).Text = strButtonCaption

        cmd(0).Tag = 0
        cmd(0).Parent = Me
        cmd(0).SetBounds(16, 23, 300, 36)

        AddHandler cmd(0).Click, AddressOf cmd_Click

        ' Each button width is the caption's measured text width plus 20 px padding.
        nWidthMax = CInt(GetTextWidth(strButtonCaption, Me.Font)) + 20

        '全ボタンの幅取得
        For i = 2 To 100
            ' Items 2 to 100 are read in order and the loop stops at the first empty one, so at
            ' most 100 buttons are made and items after a gap are ignored.
            strButtonCaption = ChooseItem(sButtonCapiton, i)
            If Len(strButtonCaption) > 0 Then
                ReDim Preserve cmd(i - 1)
                cmd(i - 1) = New Button()
                cmd(i - 1).Text = strButtonCaption
                cmd(i - 1).Tag = i - 1

                cmd(i - 1).Parent = Me
                ' Only X, width and height are copied from the first button; Top is set later when
                ' the buttons are stacked.
                cmd(i - 1).SetBounds(cmd(0).Left, 0, cmd(0).Width, cmd(0).Height,
                        Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Width Or Windows.Forms.BoundsSpecified.Height)

                AddHandler cmd(i - 1).Click, AddressOf cmd_Click

                nWidth = CInt(GetTextWidth(strButtonCaption, Me.Font))
                If nWidthMax < nWidth + 20 Then nWidthMax = nWidth + 20
            Else
                Exit For
            End If
        Next i

        '余裕幅を見る
        nWidth = nWidthMax + 32 + (Me.Width - Me.ClientSize.Width)
        ' The client width never drops below 332, which is the 300 px default button width plus a
        ' 32 px margin. A widest caption of 250 px gives nWidthMax 270 and a client width of 332,
        ' while 350 px gives 370 and 402; the frame width is added to both.
        If nWidthMax > 300 Then
            nWidth = nWidthMax + 32 + (Me.Width - Me.ClientSize.Width)
        Else
            nWidth = 332 + (Me.Width - Me.ClientSize.Width)
        End If

        ' Moving Left by half the width change keeps the form centred where it was.
        Me.SetBounds(CInt(Me.Left - (nWidth - Me.Width) / 2), 0, nWidth, 0, BoundsSpecified.X Or BoundsSpecified.Width)

        '全ボタンの幅
        If nWidthMax > cmd(0).Width Then
            ' Buttons are widened only when a caption needs more than the initial 300 px, and then
            ' all of them get the same width.
            For i = 0 To cmd.Length - 1
                cmd(i).Width = nWidthMax
            Next
        End If

        'LabelとButtonの並び配置
        lbl.SetBounds(cmd(0).Left, 10, 0, 0, BoundsSpecified.Location)

        ' Buttons are stacked under the label with 10 px gaps.
        cmd(0).Top = lbl.Top + lbl.Height + 10

        For i = 1 To cmd.Length - 1
            cmd(i).Top = cmd(i - 1).Top + cmd(i - 1).Height + 10
            cmd(i).Visible = True
        Next i

        '高さ
        Me.Height = cmd(cmd.Length - 1).Top + cmd(cmd.Length - 1).Height + 10 + (Me.Height - Me.ClientSize.Height)
        '表示
        Me.ShowDialog(frmMain)

        ' If the form was closed without a button click, the field keeps its previous value, which
        ' is 0 on the first call.
        ShowForm = mnButtonIndex

        '終了
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function


    Private Sub cmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Dim nIndex As Integer
        ' Tag holds the zero-based position assigned in ShowForm.
        nIndex = ThatsNullInt(TryCast(sender, Button).Tag)

        mnButtonIndex = nIndex

        ' 本画面を閉じる
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub DialogButtons_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next

        '終了
        cmd = Nothing

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
