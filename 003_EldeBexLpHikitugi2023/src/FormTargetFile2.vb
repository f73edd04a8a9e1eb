' Second page of a data carry-over wizard. It offers to carry over the whole previous-year
' database, and enables the Next button only when that box is checked or the first page reports
' checked items. On Next with the box checked, it asks for the CD through FormDir, stores the
' folder and flag in globals, then runs HikitugiFukugen and closes. Back hides this page and shows
' the first page.
Option Strict Off
Option Explicit On
Friend Class FormTargetFile2
    Inherits System.Windows.Forms.Form

    Friend Sub Disp()
		On Error Resume Next
		Text = gsCaption & gnCurrentYear.ToString()

		chkAll.Text = gsAppName & 2022.ToString() & "の全てのデータを引き継ぐ"
		lblMsg.Text = gsAppName & 2022.ToString() & "で使用していたデータベースをそのまま全て引き継ぎ、" & vbCrLf & "使用していた環境を利用できるようにします。" & vbCrLf & "引き継がれたデータは" & 2022.ToString() & "年度フォルダ内のデータベースに保存されます。"
		lblHelp.Text = gsAppName & 2023.ToString() & "では､今年度データと前年度データのどちらを使用するか､" & vbCrLf & "起動時に下図赤枠内で設定することができます｡" & vbCrLf & "前年度を選択すると全て前年度のデータとなりますのでご利用の際はご注意ください｡"

		' The handler is called directly so that Next starts with the right enabled state, because
		' CheckStateChanged fires only when the check actually changes.
		chkAll_CheckStateChanged(chkAll, New System.EventArgs())

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub chkAll_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAll.CheckStateChanged
		On Error Resume Next

		' When the box is unchecked, Next stays enabled only if the first page reports one or more
		' checked items. A count of 0 disables it.
		If chkAll.CheckState = System.Windows.Forms.CheckState.Checked Then
			cmdMove1.Enabled = True
		Else
			'チェックが入っているか
			If frmTargetFile1.CheckedCnt() > 0 Then
				cmdMove1.Enabled = True
			Else
				cmdMove1.Enabled = False
			End If
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Select Case MsgBox(gsCaption & "を中止しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gsCaption & gnCurrentYear.ToString())
			Case MsgBoxResult.Yes
				gbShowedCancelMessage = True
				DisposeFormInstance(Me)
				Me.Close()
			Case MsgBoxResult.No
		End Select
	End Sub

	Private Sub cmdMove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMove0.Click, cmdMove1.Click
		Dim bNext As Boolean
		Dim sCdDir As String
		Dim btn As System.Windows.Forms.Button = TryCast(eventSender, System.Windows.Forms.Button)
		On Error Resume Next

		SetLocationAllForm(Me)
		' Both move buttons share this handler. The button's Tag, "BACK" or "NEXT", picks the
		' action, and any other tag does nothing.
		Select Case ThatsNull(btn.Tag)
			Case "BACK"
				Me.Hide()
				frmTargetFile1.Show()
			Case "NEXT"
				'キャンセル処理を実行するためのFlagを更新
				If chkAll.Checked = True Then
					'いったん現在のカレントディレクトリを保存しておく
					If (ThatsNull(gsCommandCdPath).Length > 0) Then
						sCdDir = AddYenMark(gsCommandCdPath)
					Else
						sCdDir = AddYenMark(GetCdDir())
					End If

					'CDを挿入させるメッセージを表示する。
					Using frmDir As New FormDir()
						With frmDir

							If Len(sCdDir) > 0 Then
								.RootDir = sCdDir
							Else
								.RootDir = "D:\"
							End If
							.AutoReload = True
							.Msg = gsAppName & 2022.ToString() & "の全てのデータを引き継ぐ場合は、" & vbCrLf & gsAppName & 2023.ToString() & "のCDを挿入してください。"
							.ErrMsg = gsAppName & 2023.ToString() & "が見つかりません。"
							.Text = "CDを挿入してください"
							Select Case geAppType
								Case genmAppType.appZouen
									.NeedFile = "Land" & 2023.ToString() & "\ProgLand.exe"
								Case genmAppType.appDoboku
									.NeedFile = "Land" & 2023.ToString() & "D\ProgLand.exe"
							End Select
							' An empty result leaves bNext False, so the page stays open and no
							' globals change.
							sCdDir = .GetDir()
						End With
					End Using

					If Len(sCdDir) > 0 Then
						gbSaveAllLastYear = True
						gsCdDir = sCdDir
						bNext = True
					End If
				Else
					' Unchecked means no CD is needed, and gbSaveAllLastYear is left as it was.
					bNext = True
				End If
		End Select

		If bNext = True Then
			Me.Hide()

			HikitugiFukugen()

			gbShowedCancelMessage = True
			DisposeFormInstance(Me)
			Me.Close()
		End If

		If Err.Number <> 0 Then
			Err.Clear()
		End If
	End Sub

	Private Sub FormTargetFile2_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Whether closing goes ahead is left to ShowCancelMessage.
		eventArgs.Cancel = ShowCancelMessage(Me, eventArgs)
	End Sub
End Class
