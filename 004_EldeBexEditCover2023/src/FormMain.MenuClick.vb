' Handles the main form's menu and toolbar commands and switches the screen between design, input
' and preview work. Saving asks the user, through a DialogButtons form, whether to overwrite or
' which slot to write; it builds the slot list from database rows and hands the choice to
' frmTop.SaveCover. The right-click editing items pass fixed codes to frmTop's layout methods.
' ChangeForm shows frmTop or frmPrint for the requested mode, then calls ChangeAppMode,
' ShowMovePage, ShowSyorui and ChangeMenuTlb in that order. Every handler runs under On Error
' Resume Next and clears Err before leaving.
Imports C1.Win.C1Preview

Partial Friend Class FormMain
	Inherits Form

	'作業メニューが選択されたときの処理

	'保存
	Friend Sub mnuFileSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileSave.Click
		' Under On Error Resume Next a failing step is skipped and the rest still runs. If
		' SaveCover fails, a failure message shows and the need-save flags below are kept.
		On Error Resume Next
		Dim sBuf As String
		Dim sTitle As String
		Dim nSyorui As Integer
		Dim nInput As Integer
		' bSaved starts False, so a cancel, an empty slot list or an unhandled app mode leaves the
		' need-save flags untouched.
		Dim bSaved As Boolean

		' Only the design and print app modes do anything here; any other mode only clears the
		' status text and resets the cursor.
		Select Case geAppMode
			Case genumAppMode.eDesign

				' In normal style the three buttons map to 0 overwrite, 1 choose a target and 2
				' cancel. Commas in the style name become full-width commas because the label
				' string is comma-separated, one entry per button.
				If dlgStyle.Normal Then
					Using frm As New DialogButtons
						nInput = frm.ShowForm("書式の保存", "保存方法をを選択してください。", "上書き保存 : " & Replace(dlgStyle.StyleLongName, ",", "，") & ",保存先を選択,キャンセル（保存しない）")
					End Using
				Else
					' Patterns 101 and 102 skip the dialog and overwrite directly.
					Select Case dlgStyle.Ptn1
						Case 101, 102
							nInput = 0
						Case Else
							Using frm As New DialogButtons
								nInput = frm.ShowForm("書式の保存", "保存方法をを選択してください。", "上書き保存 : " & Replace(dlgStyle.StyleLongName, ",", "，") & ",保存先を選択,キャンセル（保存しない）")
							End Using
							' Outside normal style, "choose a target" (index 1) is redirected to
							' case 3, the user-setting slots, so case 1 is reached only in normal
							' style.
							If nInput = 1 Then nInput = 3
					End Select
				End If

				Select Case nInput
					Case 0		'上書き保存
						Cursor = Cursors.WaitCursor
						' The style title is taken from the tool window's name box before the
						' cover layout is written.
						dlgStyle.SaveTitle(frmTool.txtStyleName.Text)
						ShowInfo(dlgStyle.StyleLongName & "を保存中...")
						Err.Clear()
						' Overwrite keeps the style's current Normal, Ptn1, Ptn2 and Ptn3, so it
						' writes back to the same slot that was loaded.
						frmTop.SaveCover(dlgStyle.Normal, dlgStyle.Ptn1, dlgStyle.Ptn2, dlgStyle.Ptn3)	 '表紙１書式保存
						bSaved = (Err.Number = 0)
						ShowInfo("")
						If bSaved Then MsgBox("上書き保存が完了しました", 0 , "確認メッセージ") Else MsgBox("保存できませんでした", 0 , "確認メッセージ")
					Case 1		'保存先を選択
						' Each row with Ptn3=0 and Flg equal to the current Ptn3 is one selectable
						' slot, ordered by Ptn1. Nothing is offered when the query returns no
						' rows.
						Using rs As DataTable = gclsDbCover.DataTable("SELECT Ptn_Nm FROM 印刷 WHERE Ptn3=0 AND Flg=" & dlgStyle.Ptn3 & " ORDER BY Ptn1;")
							If rs.Rows.Count > 0 Then
								' The label has the kind in characters 1–2, the slot digit in
								' character 3 and the orientation in character 4, for example
								' 表紙1縦.
								sBuf = IIf(dlgStyle.Ptn3 = 1, "表紙", "単票").ToString() & "1" & IIf(dlgStyle.Ptn2 = 1, "縦", "横").ToString()
								sTitle = sBuf & " [" & Replace(ThatsNull(rs.Rows(0)("Ptn_Nm")), ",", "，") & "]"
								' nSyorui is the next slot number. After the loop it is row count
								' + 1, so the cancel button's index is nSyorui - 1. With 3 rows,
								' buttons 0–2 are slots, button 3 is cancel and nSyorui is 4.
								nSyorui = 2
								For ii As Integer = 1 To rs.Rows.Count - 1
									' Overwrites only the digit, so the second row is labelled
									' 表紙2縦 and the third 表紙3縦.
									Mid(sBuf, 3, 1) = nSyorui.ToString()
									sTitle = sTitle & "," & sBuf & " [" & Replace(ThatsNull(rs.Rows(ii)("Ptn_Nm")), ",", "，") & "]"
									nSyorui += 1
								Next
								Using frm As New DialogButtons
									nInput = frm.ShowForm("書式の保存（保存書式の選択）", "保存先を選択してください。", sTitle & ",キャンセル（保存しない）")
								End Using
								' A slot button index (below the cancel index nSyorui - 1) is
								' accepted and saved to slot index+1;
								' for example, the third button (index 2) saves to slot 3.
								If nInput < nSyorui - 1 Then
									Cursor = Cursors.WaitCursor
									ShowInfo("保存中...")
									nSyorui = nInput + 1
									Err.Clear()
									' The chosen slot is always saved as a normal style (True),
									' with the button index + 1 as Ptn1.
									frmTop.SaveCover(True, nSyorui, dlgStyle.Ptn2, dlgStyle.Ptn3)	 '表紙１書式保存
									bSaved = (Err.Number = 0)
									ShowInfo("")
									If bSaved Then MsgBox("保存が完了しました", 0 , "確認メッセージ") Else MsgBox("保存できませんでした", 0 , "確認メッセージ")
								End If
							End If
							rs.Dispose()
						End Using
					Case 2		'キャンセル

					Case 3		'表紙単票
						' User slots come from the user database and are limited to Ptn1 11
						' through 16, so at most six are listed.
						Using rs As DataTable = gclsDbCoverUser.DataTable("SELECT Ptn_Nm FROM 印刷 WHERE Ptn1>=11 AND Ptn1<=16 AND Ptn3=0 ORDER BY Ptn1;")
							If rs.Rows.Count > 0 Then
								' In this label the slot digit is character 8, because the
								' half-width voiced mark counts as its own character.
								sBuf = "ﾕｰｻﾞｰ設定1 " & IIf(dlgStyle.Ptn2 = 1, "縦", "横").ToString()
								sTitle = sBuf & " [" & Replace(ThatsNull(rs.Rows(0)("Ptn_Nm")), ",", "，") & "]"
								nSyorui = 2
								For ii As Integer = 1 To rs.Rows.Count - 1
									Mid(sBuf, 8, 1) = nSyorui.ToString()
									sTitle = sTitle & "," & sBuf & " [" & Replace(ThatsNull(rs.Rows(ii)("Ptn_Nm")), ",", "，") & "]"
									nSyorui += 1
								Next
								Using frm As New DialogButtons
									nInput = frm.ShowForm("書式の保存（保存書式の選択）", "保存先を選択してください。", sTitle & ",キャンセル（保存しない）")
								End Using
								If nInput < nSyorui - 1 Then	'選択可能な位置か？
									Cursor = Cursors.WaitCursor
									ShowInfo("保存中...")
									' Button index + 11 gives the Ptn1 value. Index 0 maps to 11
									' and index 5 to 16, which matches the query's range.
									nSyorui = nInput + 11
									Err.Clear()
									frmTop.SaveCover(True, nSyorui, dlgStyle.Ptn2, dlgStyle.Ptn3)	 '表紙単票書式保存
									bSaved = (Err.Number = 0)
									ShowInfo("")
									If bSaved Then MsgBox("保存が完了しました", 0 , "確認メッセージ") Else MsgBox("保存できませんでした", 0 , "確認メッセージ")
								End If
							End If
							rs.Dispose()
						End Using
				End Select

			' Print mode writes nothing in this handler. It only reports completion and sets
			' bSaved so that the need-save flags are cleared.
			Case genumAppMode.ePrint
				bSaved = True
				ShowInfo(dlgStyle.StyleLongName & "を保存中...")
				ShowInfo("")
				MsgBox("保存が完了しました", 0 , "確認メッセージ")
		End Select
		' Clears the status text on every path, including cancel.
		ShowInfo("")

		' All three need-save flags are cleared only when a save completed.
		If bSaved Then glNeedSave0 = 0 : glNeedSave1 = 0 : glNeedSave2 = 0
		Cursor = Cursors.Default
		If Err.Number Then Err.Clear()
	End Sub

	'プレビュー表示
	Friend Sub mnuFilePreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFilePreview.Click
		On Error Resume Next

		' Preview goes through the same ChangeForm path as the mode radio buttons.
		ChangeForm(genumWorkMode.ePreview)

		If Err.Number Then Err.Clear()

	End Sub

	'ヘルプ表示
	Friend Sub mnuHelpHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpHelp.Click
		On Error Resume Next
		' The help topic is the keyword stored for this form by hlp.SetHelpKeyword in
		' ChangeMenuTlb, so the page shown follows the current work mode.
		Help.ShowHelp(Me, gsAppPath & "Help\EditCover.chm", HelpNavigator.TopicId, hlp.GetHelpKeyword(Me))
	End Sub

	'バージョン情報
	Friend Sub mnuHelpVersion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpVersion.Click
		On Error Resume Next
		Using frm As New DialogVersionInfo
			frm.ShowDialog()
		End Using
		If Err.Number Then Err.Clear()
	End Sub

	'右クリックメニュー
	Friend Sub mnuEditFormLineLRLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditFormLineLRLeft.Click
		On Error Resume Next
		' For SetCtrFormLine, True pairs with the left/right items (0 left, 1 right, 2 center) and
		' False with the top/bottom items (0 top, 1 bottom, 2 center).
		frmTop.SetCtrFormLine(True, 0)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditFormLineLRRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditFormLineLRRight.Click
		On Error Resume Next
		frmTop.SetCtrFormLine(True, 1)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditFormLineLRCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditFormLineLRCenter.Click
		On Error Resume Next
		frmTop.SetCtrFormLine(True, 2)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditFormLineTBTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditFormLineTBTop.Click
		On Error Resume Next
		frmTop.SetCtrFormLine(False, 0)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditFormLineTBBottom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditFormLineTBBottom.Click
		On Error Resume Next
		frmTop.SetCtrFormLine(False, 1)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditFormLineTBCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditFormLineTBCenter.Click
		On Error Resume Next
		frmTop.SetCtrFormLine(False, 2)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalLREven_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalLREven.Click
		On Error Resume Next
		' SetCtrIntervel codes used by these handlers are 0 even, 1 none, 2 wide and 3 narrow.
		' True is the left/right direction and False is top/bottom.
		frmTop.SetCtrIntervel(True, 0)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalLRNarrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalLRNarrow.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(True, 3)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalLRNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalLRNone.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(True, 1)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalLRWide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalLRWide.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(True, 2)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalTBEven_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalTBEven.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(False, 0)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalTBNarrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalTBNarrow.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(False, 3)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalTBNone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalTBNone.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(False, 1)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditIntervalTBWide_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditIntervalTBWide.Click
		On Error Resume Next
		frmTop.SetCtrIntervel(False, 2)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditSizeBoth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditSizeBoth.Click
		On Error Resume Next
		' SetCtrSize codes used here are 1 width, 2 height and 3 both.
		frmTop.SetCtrSize(3)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditSizeHeight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditSizeHeight.Click
		On Error Resume Next
		frmTop.SetCtrSize(2)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditSizeWidth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditSizeWidth.Click
		On Error Resume Next
		frmTop.SetCtrSize(1)
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditUCoverZOrder0_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditUCoverZOrder0.Click
		On Error Resume Next
		' Z-order changes apply only while frmTop is the active MDI child; otherwise the item does
		' nothing.
		If Me.ActiveMdiChild Is frmTop Then
			frmTop.SetCtrZorder(0)
		End If
		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuEditUCoverZOrder1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditUCoverZOrder1.Click
		On Error Resume Next
		If Me.ActiveMdiChild Is frmTop Then
			frmTop.SetCtrZorder(1)
		End If
		If Err.Number Then Err.Clear()
	End Sub

	'表紙項目編集
	Friend Sub mnuViewCoverItems_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewCoverItems.Click
		On Error Resume Next
		Dim bRslt As Boolean

		Using frm As DialogCoverEditItem = New DialogCoverEditItem
			frm.ShowForm()
			' The dialog result is read inside the Using block, before the form is disposed.
			bRslt = frm.DialogResult = DialogResult.OK
		End Using
		' Titles are reloaded only after OK. The text, price and paper refresh is skipped while
		' gbNowLoading is set, but the cover list and property combos are still reloaded.
		If bRslt Then
			gclsCover.LoadTitle()
			If Not gbNowLoading Then
				gclsCover.SetPriceText()
				frmTop.SetCtrText()
				frmTop.RefreshPaper()
			End If
			frmTop.LoadCover196()
			frmProp.LoadComboList()
		End If

		If Err.Number Then Err.Clear()
	End Sub

	'オプション設定
	Friend Sub mnuViewOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewOption.Click
		On Error Resume Next
		dlgOption.ShowDialog()

		' The property panel is refreshed whatever the options dialog returned.
		frmTop.ShowProp()

		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuFileStyle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileStyle.Click
		On Error Resume Next

		ShowMenu()

		If Err.Number Then Err.Clear()
	End Sub

	Friend Sub mnuViewTool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewTool.Click
		On Error Resume Next

		' The menu check is the source of truth. The TOOL toolbar button and the three side panels
		' copy it, and the resize handler is called directly to re-lay out the form after the
		' panels show or hide.
		mnuViewTool.Checked = Not mnuViewTool.Checked
		GetTlbButton("TOOL").Checked = mnuViewTool.Checked

		frmTool.Visible = mnuViewTool.Checked : frmTool.Refresh()
		frmProp.Visible = mnuViewTool.Checked : frmProp.Refresh()
		frmBar.Visible = mnuViewTool.Checked : frmBar.Refresh()
		FormMain_Resize(Me, New System.EventArgs)

		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Sets menu and toolbar visibility from geWorkMode. Items a branch does not mention keep their
	''' earlier state, so the result partly depends on the previous mode. The eKidou branch touches
	''' only toolbar buttons, and the eInput branch leaves the help keyword as it was.
	''' </summary>
	Friend Sub ChangeMenuTlb()
		On Error Resume Next

		Select Case geWorkMode

			Case genumWorkMode.eKidou 	'モードによりメニュー類を表示する。
				GetTlbButton("STYLE").Visible = True
				GetTlbButton("PRINT").Visible = False
				GetTlbButton("SAVE").Visible = False

				GetTlbButton("TOOL").Visible = False
				GetTlbButton("ZOOMDOWN").Visible = False
				GetTlbButton("ZOOMUP").Visible = False

				GetTlbButton("EDITNEW").Visible = False
				GetTlbButton("EDITLINEINS").Visible = False
				GetTlbButton("EDITLINEDEL").Visible = False
				GetTlbButton("LOADBACKPIC").Visible = False

				GetTlbButton("RETURN").Visible = False
				GetTlbButton("HELP").Visible = True
				GetTlbButton("STAFF").Visible = False
				hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eNone).ToString)

			Case genumWorkMode.eDesign 	'初期は表紙デザインモード

				mnuFileStyle.Visible = True
				mnuFileSave.Visible = True
				mnuFilePrint.Visible = True : mnuFilePrint.Text = "プレビュー(&P)"
				mnuFilePreview.Visible = False
				mnuFileClose.Visible = True

				mnuFileNew.Visible = False
				mnuFilePrinterSetting.Visible = False
				mnuFileReturn.Visible = False

				mnuEdit.Visible = True		 'メニュー
				mnuView.Visible = True

				mnuViewTool.Visible = True
				mnuViewBar1.Visible = True
				mnuViewOption.Visible = True
				mnuViewBar3.Visible = False
				mnuViewBar2.Visible = False
				mnuViewZoom0.Visible = False
				mnuViewZoom1.Visible = False

				GetTlbButton("STYLE").Visible = True
				' In design mode the PRINT button and print menu are relabelled as preview. The
				' preview branch relabels them back to print.
				GetTlbButton("PRINT").Visible = True : GetTlbButton("PRINT").Text = "ﾌﾟﾚﾋﾞｭｰ"
				GetTlbButtonSep("SPACE2").Visible = False
				GetTlbButton("SAVE").Visible = True : GetTlbButton("SAVE").Text = "書式保存"

				GetTlbButtonSep("SPACE3").Visible = True
				GetTlbButton("TOOL").Visible = True
				GetTlbButton("ZOOMDOWN").Visible = True
				GetTlbButton("ZOOMUP").Visible = True

				GetTlbButton("EDITNEW").Visible = False
				GetTlbButton("EDITLINEINS").Visible = False
				GetTlbButton("EDITLINEDEL").Visible = False
				GetTlbButton("LOADBACKPIC").Visible = False

				GetTlbButton("RETURN").Visible = False
				' The STAFF button shows only when the user mode is eModeDev.
				GetTlbButton("STAFF").Visible = (geUserMode = genumUserMode.eModeDev)
				hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eEdit).ToString)

			Case genumWorkMode.eInput

				mnuFileNew.Visible = True
				mnuFileSave.Visible = True
				mnuFilePreview.Visible = True
				mnuFileClose.Visible = True

				mnuFileStyle.Visible = False
				mnuFilePrint.Visible = False
				mnuFilePrinterSetting.Visible = False
				mnuFileReturn.Visible = False

				mnuEdit.Visible = False		 'メニュー
				mnuView.Visible = False

				mnuViewOption.Visible = True
				mnuViewTool.Visible = False
				mnuViewBar1.Visible = False
				mnuViewBar2.Visible = False
				mnuViewBar3.Visible = False
				mnuViewZoom0.Visible = False
				mnuViewZoom1.Visible = False

				GetTlbButton("STYLE").Visible = False
				GetTlbButton("PRINT").Visible = False
				GetTlbButtonSep("SPACE2").Visible = True
				GetTlbButton("SAVE").Visible = True : GetTlbButton("SAVE").Text = "印刷物保存"

				GetTlbButtonSep("SPACE3").Visible = True
				GetTlbButton("TOOL").Visible = False
				GetTlbButton("ZOOMDOWN").Visible = False
				GetTlbButton("ZOOMUP").Visible = False

				GetTlbButtonSep("SPACE4").Visible = True
				GetTlbButton("EDITNEW").Visible = True
				GetTlbButton("EDITLINEINS").Visible = True
				GetTlbButton("EDITLINEDEL").Visible = True
				GetTlbButton("LOADBACKPIC").Visible = False

				GetTlbButton("RETURN").Visible = False
				GetTlbButton("HELP").Visible = True
				GetTlbButton("STAFF").Visible = False

			Case genumWorkMode.ePreview

				mnuFilePrint.Visible = True : mnuFilePrint.Text = "印刷(&P)"
				mnuFilePrinterSetting.Visible = True
				mnuFileReturn.Visible = True
				mnuFilePreview.Visible = False

				mnuFileStyle.Visible = False
				mnuFileNew.Visible = False
				mnuFileSave.Visible = False
				mnuFileClose.Visible = False

				mnuEdit.Visible = False		 'メニュー
				mnuView.Visible = False

				mnuViewZoom0.Visible = True
				mnuViewZoom1.Visible = True
				mnuViewTool.Visible = False
				mnuViewBar1.Visible = False
				mnuViewOption.Visible = False
				mnuViewBar2.Visible = False
				mnuViewBar3.Visible = False

				GetTlbButton("STYLE").Visible = False
				GetTlbButtonSep("SPACE2").Visible = False
				GetTlbButton("PRINT").Visible = True : GetTlbButton("PRINT").Text = "   印刷   "
				GetTlbButton("SAVE").Visible = False

				GetTlbButtonSep("SPACE3").Visible = True
				GetTlbButton("TOOL").Visible = False
				GetTlbButton("ZOOMDOWN").Visible = True
				GetTlbButton("ZOOMUP").Visible = True

				GetTlbButton("EDITNEW").Visible = False
				GetTlbButton("EDITLINEINS").Visible = False
				GetTlbButton("EDITLINEDEL").Visible = False
				GetTlbButton("LOADBACKPIC").Visible = False

				GetTlbButton("RETURN").Visible = True
				GetTlbButton("HELP").Visible = True
				GetTlbButton("STAFF").Visible = False
				hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.ePreview).ToString)

		End Select

		' The document-type label and combo are hidden only in preview and shown in every other
		' mode.
		lblSyoruiCover.Visible = geWorkMode <> genumWorkMode.ePreview	 'プレビュー以外
		cboSyoruiCover.Visible = geWorkMode <> genumWorkMode.ePreview	 'プレビュー以外

		If Err.Number Then Err.Clear()

	End Sub

	'ズーム
	Friend Sub mnuViewZoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewZoom0.Click, mnuViewZoom1.Click
		On Error Resume Next

		' In design mode zoom steps the zoom combo's index by one, staying between the first and
		' last item. In preview it uses the preview pane's own zoom. In other modes it does
		' nothing.
		Select Case geWorkMode			'モードによりメニュー類を表示する。
			Case genumWorkMode.eDesign
				If sender Is mnuViewZoom0 Then						 'ﾌｨｰﾙﾄﾞを小さく判定
					If cboZoom.SelectedIndex > 0 Then
						cboZoom.SelectedIndex -= 1
					End If
				Else												 'ﾌｨｰﾙﾄﾞを大きく判定
					If cboZoom.SelectedIndex < cboZoom.Items.Count - 1 Then
						cboZoom.SelectedIndex += 1
					End If
				End If
			Case genumWorkMode.ePreview
				If sender Is mnuViewZoom0 Then						 'ﾌｨｰﾙﾄﾞを小さく判定
					frmPrint.prev.PreviewPane.DoZoomOut()
				Else												 'ﾌｨｰﾙﾄﾞを大きく判定
					frmPrint.prev.PreviewPane.DoZoomIn()
				End If
		End Select

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' nIndex is compared against genumWorkMode values. The follow-up calls still run when it
	''' matches none of them.
	''' </summary>
	Friend Sub ChangeForm(ByVal nIndex As Integer)	 '基本モードを変更する

		On Error Resume Next
		' Does nothing during startup, so events raised while controls are being set up do not
		' switch forms.
		If gbDuringStartup Then Exit Sub

		' The paper control is made visible before any mode is shown.
		If Not frmTop.picPaper.Visible Then frmTop.picPaper.Visible = True

		Select Case nIndex
			Case genumWorkMode.eDesign

				frmPrint.Visible = False
				frmTop.ShowDispDesign()		'デザインコントロール表示
				frmTop.Visible = True : frmTop.BringToFront()

			Case genumWorkMode.eInput

				frmPrint.Visible = False
				frmTop.ShowDispInput()
				frmTop.Visible = True : frmTop.BringToFront()

			Case genumWorkMode.ePreview

				' In preview, frmTop is hidden before ShowDispPreview runs and frmPrint is brought
				' to the front.
				frmTop.Visible = False
				frmTop.ShowDispPreview()
				frmPrint.Visible = True : frmPrint.BringToFront()
		End Select

		ChangeAppMode()
		ShowMovePage()
		ShowSyorui(True) : ChangeMenuTlb()	  'モードによりメニュー類を表示する。

		If Err.Number Then Err.Clear()

	End Sub

	Private Sub optWorkMode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optWorkMode0.CheckedChanged, optWorkMode1.CheckedChanged, optWorkMode2.CheckedChanged, optWorkMode3.CheckedChanged
		On Error Resume Next
		Dim opt As RadioButton = TryCast(sender, RadioButton)
		' CheckedChanged fires for the button losing the check as well as the one gaining it.
		' Acting only on the checked one makes ChangeForm run once per switch, with the Tag giving
		' the work mode.
		If opt.Checked Then
			ChangeForm(ThatsNullInt(opt.Tag))
		End If
		If Err.Number Then Err.Clear()
	End Sub

End Class
