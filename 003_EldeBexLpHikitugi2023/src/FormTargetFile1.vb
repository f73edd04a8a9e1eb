' Lets the user choose which kinds of data to carry over from a source year's databases into the
' current year's. Disp fills in the caption and message, then calls RefreshChkAll, which enables
' and pre-checks each box only when its database exists in both the source and target folders and
' the source year is recent enough. Any box change re-runs RefreshMoveNextEnabled to decide
' whether the move button works. When the user moves on, GetStatus copies the boxes into the
' global gbSave flags before frmTargetFile2 is shown or HikitugiFukugen is called.
Option Strict Off
Option Explicit On

Imports System.IO
Friend Class FormTargetFile1
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' With False, every box is unchecked and Enabled is left alone. With True, each box ends up
	''' either checked and enabled or unchecked and disabled, so a disabled box is never left
	''' checked. Errors are suppressed, so a failing check moves on to the next statement, and Err
	''' is cleared at the end.
	''' </summary>
	Private Sub RefreshChkAll(ByRef bValue As Boolean)
        'データベースの存在チェック-------------------------
        'エラーが発生しても処理を続行
        On Error Resume Next

        Dim bExist As Boolean

        'すべてのデータのチェックをオフにする
        If bValue = False Then

            chkCov.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkSet.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkExp.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkCri.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkVal.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkPlantManure.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkPlantBugakari.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkFind.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkKousyu.CheckState = System.Windows.Forms.CheckState.Unchecked

        Else

            'Nothingのエラーが発生しても処理を続行

            '表紙データ
            bExist = False
            ' Cover data needs both files and a source year of 2005 or later. For example, source
            ' year 2004 with both files present still leaves chkCov disabled.
            If File.Exists(gsTargetAppPath & "Cover\LpCover.mdb") AndAlso File.Exists(gsSourceAppPath & "Cover\LpCover.mdb") Then
                If gnSourceYear >= 2005 Then
                    bExist = True
                End If
            End If
            If bExist Then
                chkCov.CheckState = System.Windows.Forms.CheckState.Checked
                chkCov.Enabled = True
            Else
                chkCov.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkCov.Enabled = False
            End If

            '設定データ
            If File.Exists(gsTargetAppPath & "File\LpSet.mdb") AndAlso File.Exists(gsSourceAppPath & "File\LpSet.mdb") Then
                chkSet.CheckState = System.Windows.Forms.CheckState.Checked

                ' chkKousyu shares the LpSet.mdb test with chkSet, so the two boxes are always
                ' enabled and checked together.
                chkKousyu.CheckState = System.Windows.Forms.CheckState.Checked
                chkSet.Enabled = True

                chkKousyu.Enabled = True
            Else
                chkSet.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkKousyu.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkSet.Enabled = False

                chkKousyu.Enabled = False
            End If

            '経費データ
            If gnSourceYear <= 2000 Then
                chkExp.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkExp.Enabled = False
            Else
                If File.Exists(gsTargetDataPath & "LpExp.mdb") AndAlso File.Exists(gsSourceDataPath & "LpExp.mdb") Then
                    chkExp.CheckState = System.Windows.Forms.CheckState.Checked
                    chkExp.Enabled = True
                Else
                    chkExp.CheckState = System.Windows.Forms.CheckState.Unchecked
                    chkExp.Enabled = False
                End If
            End If

            '単価データ
            If File.Exists(gsTargetDataPath & "LpCri.mdb") AndAlso File.Exists(gsSourceDataPath & "LpCri.mdb") Then
                chkCri.CheckState = System.Windows.Forms.CheckState.Checked
                chkCri.Enabled = True
            Else
                chkCri.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkCri.Enabled = False
            End If

            '代価データ
            If File.Exists(gsTargetDataPath & "LpVal.mdb") AndAlso File.Exists(gsSourceDataPath & "LpVal.mdb") Then
                chkVal.CheckState = System.Windows.Forms.CheckState.Checked
                ' Both plant boxes follow the LpVal.mdb test, the same as chkVal.
                chkPlantManure.CheckState = System.Windows.Forms.CheckState.Checked
                chkPlantBugakari.CheckState = System.Windows.Forms.CheckState.Checked

                chkVal.Enabled = True
                chkPlantManure.Enabled = True
                chkPlantBugakari.Enabled = True
            Else
                chkVal.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkPlantManure.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkPlantBugakari.CheckState = System.Windows.Forms.CheckState.Unchecked

                chkVal.Enabled = False
                chkPlantManure.Enabled = False
                chkPlantBugakari.Enabled = False
            End If

            '関連語句データ
            If gnSourceYear <= 2007 Then
                chkFind.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkFind.Enabled = False
            Else
                If File.Exists(gsTargetDataPath & "LpFind.mdb") AndAlso File.Exists(gsSourceDataPath & "LpFind.mdb") Then
                    chkFind.CheckState = System.Windows.Forms.CheckState.Checked
                    chkFind.Enabled = True
                Else
                    chkFind.CheckState = System.Windows.Forms.CheckState.Unchecked
                    chkFind.Enabled = False
                End If
            End If

        End If

        ' This runs for both values of bValue. Because GetStatus skips hidden boxes, appDoboku can
        ' never save the plant data.
        Select Case geAppType
            Case genmAppType.appDoboku
                'チェックボックス非表示
                chkPlantManure.Visible = False
                chkPlantBugakari.Visible = False

                'チェックをすべて外しておく
                chkPlantManure.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkPlantBugakari.CheckState = System.Windows.Forms.CheckState.Unchecked
        End Select

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    Friend Sub Disp()

        'エラーが発生しても処理を続行
        On Error Resume Next

        ' --------------------------------------------------------------
        'タイトル表示
        Me.Text = gsCaption & gnCurrentYear.ToString

        'メッセージセット
        lblMsg.Text = "引き継ぎたいデータにチェックをつけてください。" & vbCrLf & "引き継がれたデータは" & gnCurrentYear.ToString & "年度フォルダ内のデータベースに保存されます。"

        '再表示(Enable状態は保持)
        RefreshChkAll(True)

        '「次へ」「実行」ボタン判定
        If gnSourceYear = 2022 Then
            'Command.exeがあるかチェック
            If gsCommandCdPath = "" Then
                ' For source year 2022, NEXT is chosen when gsCommandCdPath is empty or when
                ' Autorun.exe exists in that folder.
                cmdMove1.Text = "次へ(&N)"
                cmdMove1.Tag = "NEXT"
            ElseIf gsCommandCdPath <> "" AndAlso File.Exists(AddYenMark(gsCommandCdPath) & "Autorun.exe") Then
                cmdMove1.Text = "次へ(&N)"
                cmdMove1.Tag = "NEXT"
            Else
                ' A non-empty command path without Autorun.exe falls through to EXEC.
                cmdMove1.Text = "実行(&N)"
                cmdMove1.Tag = "EXEC"
            End If

        Else
            ' Every other source year goes straight to EXEC, so frmTargetFile2 is never shown for
            ' it.
            cmdMove1.Text = "実行(&N)"
            cmdMove1.Tag = "EXEC"
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Counts the nine boxes by CheckState alone, giving 0 to 9. Disabled and hidden boxes still
    ''' count as zero, because RefreshChkAll unchecks them.
    ''' </summary>
    Friend Function CheckedCnt() As Integer

        Dim iCnt As Integer

        If chkCov.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkExp.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkSet.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkCri.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkVal.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkPlantManure.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkPlantBugakari.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkFind.CheckState = CheckState.Checked Then iCnt = iCnt + 1
        If chkKousyu.CheckState = CheckState.Checked Then iCnt = iCnt + 1

        CheckedCnt = iCnt

    End Function

    ''' <summary>
    ''' Called from the shared CheckStateChanged handler, so the changes RefreshChkAll makes during
    ''' Disp also update the button. For every year except 2022, unchecking the last box disables
    ''' cmdMove1.
    ''' </summary>
    Private Sub RefreshMoveNextEnabled()

        'エラーが発生しても処理を続行
        On Error Resume Next

        If gnSourceYear = 2022 Then
            'チェックが一つもない かつ コマンドアクセス移行の場合は継続可とする
            cmdMove1.Enabled = True

        Else
            'チェックが一つもない場合は次へ・実行は進めない
            If CheckedCnt() > 0 Then
                cmdMove1.Enabled = True
            Else
                cmdMove1.Enabled = False
            End If

        End If

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' One handler covers all nine boxes, whether the change comes from the user or from code.
    ''' </summary>
    Private Sub chkCov_CheckStateChanged(sender As Object, e As EventArgs) Handles chkCov.CheckStateChanged _
                                                                             , chkSet.CheckStateChanged _
                                                                             , chkExp.CheckStateChanged _
                                                                             , chkCri.CheckStateChanged _
                                                                             , chkVal.CheckStateChanged _
                                                                             , chkPlantManure.CheckStateChanged _
                                                                             , chkPlantBugakari.CheckStateChanged _
                                                                             , chkFind.CheckStateChanged _
                                                                             , chkKousyu.CheckStateChanged

        '１つでもチェックが入っていないと継続できないようにする
        RefreshMoveNextEnabled()

    End Sub
    '------------------------------------------------------------------

    '------------------------------------------------------------------
    'Cancel_Click
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Yes sets gbShowedCancelMessage before disposing and closing. Closing then goes through
        ' FormClosing and ShowCancelMessage. No leaves the form open.
        Select Case MsgBox(gsCaption & "を中止しますか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, gsCaption & gnCurrentYear.ToString)
            Case MsgBoxResult.Yes
                gbShowedCancelMessage = True
                Call DisposeFormInstance(Me)
                Me.Close()
            Case MsgBoxResult.No
                Exit Sub
        End Select

    End Sub
    '------------------------------------------------------------------

    '------------------------------------------------------------------
    'Move_Click
    Private Sub cmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMove0.Click, cmdMove1.Click

        Dim btn As Button
        ' TryCast yields Nothing for a non-Button sender. The btn.Tag access below then fails, but
        ' On Error Resume Next continues past it.
        btn = TryCast(sender, System.Windows.Forms.Button)

        'エラーが発生しても処理を続行
        On Error Resume Next

        '前画面位置合わせ
        Call SetLocationAllForm(Me)

        ' The Tag drives the branch. Disp sets cmdMove1 to NEXT or EXEC, and any unrecognised
        ' value does nothing.
        Select Case ThatsNull(btn.Tag)

            Case "BACK"

                '非表示
                Me.Hide()

                '前の画面
                frmTargetDir.Show()

            Case "NEXT"

                ' GetStatus must run before Me.Hide(). Once the form is hidden, its child controls
                ' report Visible as False, and every gbSave flag would stay False.
                Call GetStatus()

                '現在の画面位置合わせ
                Call SetLocationAllForm(Me)

                '非表示
                Me.Hide()

                '-共通-----------------------------------------------------------------------------------
                'サブ画面へ移行
                frmTargetFile2.Disp()
                ' Disp is called before Show so the next form is populated first.
                frmTargetFile2.Show()
                '-----------------------------------------------------------------------------------------

            Case "EXEC"

                ' Same ordering as NEXT: the flags are read while the form is still visible.
                Call GetStatus()

                '非表示
                Me.Hide()

                '引き継ぎ情報作成
                'データ保存
                gbSaveAllLastYear = False
                ' gbSaveAllLastYear is cleared just before the HikitugiFukugen call.
                Call HikitugiFukugen()

                ' Set before closing, as in cmdCancel_Click.
                gbShowedCancelMessage = True
                Call DisposeFormInstance(Me)
                Me.Close()

            Case Else

                'NOP

        End Select

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' First resets all nine flags to False, then copies Checked only from boxes that are both
    ''' visible and enabled. For example, with source year 2000 chkExp is disabled, so gbSaveExp
    ''' stays False.
    ''' </summary>
    Private Sub GetStatus()

        gbSaveCover = False
        gbSaveExp = False
        gbSaveSetting = False
        gbSaveCri = False
        gbSaveVal = False
        gbSaveKousyu = False
        gbSaveFindDic = False
        gbSavePlantManure = False
        gbSavePlantBugakari = False

        If (chkCov.Visible = True) AndAlso (chkCov.Enabled = True) Then gbSaveCover = chkCov.Checked
        If (chkExp.Visible = True) AndAlso (chkExp.Enabled = True) Then gbSaveExp = chkExp.Checked
        If (chkSet.Visible = True) AndAlso (chkSet.Enabled = True) Then gbSaveSetting = chkSet.Checked
        If (chkCri.Visible = True) AndAlso (chkCri.Enabled = True) Then gbSaveCri = chkCri.Checked
        If (chkVal.Visible = True) AndAlso (chkVal.Enabled = True) Then gbSaveVal = chkVal.Checked
        If (chkKousyu.Visible = True) AndAlso (chkKousyu.Enabled = True) Then gbSaveKousyu = chkKousyu.Checked
        If (chkFind.Visible = True) AndAlso (chkFind.Enabled = True) Then gbSaveFindDic = chkFind.Checked
        If (chkPlantManure.Visible = True) AndAlso (chkPlantManure.Enabled = True) Then gbSavePlantManure = chkPlantManure.Checked
        If (chkPlantBugakari.Visible = True) AndAlso (chkPlantBugakari.Enabled = True) Then gbSavePlantBugakari = chkPlantBugakari.Checked

    End Sub
    '------------------------------------------------------------------

    Private Sub FormTargetFile1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Whether the close proceeds depends solely on the Boolean that ShowCancelMessage returns
        ' for this form and event.
        e.Cancel = ShowCancelMessage(Me, e)

    End Sub

End Class
