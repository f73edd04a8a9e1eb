' Handles selecting the cover controls in uCovers and editing them as a group. The selection is
' kept in mtSelectCtrNo: slot 0 is a placeholder and the real entries sit at 1..UBound, so UBound
' is the number of selected items. A selection is built either by dragging a frame
' (SelectCtrRange) or by clicking (SetSelectCtr). Both paths mark one entry as current, and
' ChangeCurrentCtr also sets mnCurrentUCover from it. CheckEnabledMenuEdit turns the edit menu
' items on or off from that count. The edit commands (align, match size, spacing) first save undo
' data and then move the non-current members relative to the cover at mnCurrentUCover. Last, they
' redraw the drag frame and its edge handles.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class FormTop
	Inherits System.Windows.Forms.Form

	'-----------------------------------------------------------------------
	'　処理概要：指定した範囲内にあるコントロールを選択する
	'　引　　数：lX = マウス位置
	'　　　　　：lY = マウス位置
	'　備　　考：
	'-----------------------------------------------------------------------
	Private Sub SelectCtrRange(ByVal lX As Integer, ByVal lY As Integer)

		' Any statement that fails is skipped and execution goes on with the next one; the pending
		' error is cleared just before the method returns, so callers never see an exception from
		' here.
		On Error Resume Next


		Dim nMin As Integer
		Dim nMyMin As Integer
		Dim nMinTh As Integer
		Dim i As Integer
		Dim c As UserCover
		' Both arrays hold a rectangle as left, top, right and bottom; vCtrRgn is the selection
		' frame and vPtrRgn is the cover being tested.
		Dim vCtrRgn(3) As Integer
		Dim vPtrRgn(3) As Integer
		Dim bChek As Boolean


		'--- 選択解除
		shpSelect.Visible = False

		'--- 選択枠の範囲を取得
		vCtrRgn(0) = shpSelect.Left
		vCtrRgn(1) = shpSelect.Top
		vCtrRgn(2) = shpSelect.Width + vCtrRgn(0)
		vCtrRgn(3) = shpSelect.Height + vCtrRgn(1)

		'--- 選択平行線配列クリア
		ReDim mtSelectCtrNo(0)
		' Slot 0 is only a placeholder that never refers to a real selection; matches are appended
		' from slot 1 on.
		mtSelectCtrNo(0).Index = 0
		mtSelectCtrNo(0).IsUCovers = False
		mtSelectCtrNo(0).IsCurrent = False
		i = 0


		Dim lSelectCtr As Integer

		' nMinTh starts far above any Top value so that the first match always replaces it; nMyMin
		' stays 0 when nothing is found.
		nMinTh = 999999
		nMyMin = 0

		'--- 範囲内にあるコントロールを選択する
		' ※平行線もしくはユーザーコントロールが対象
		For lSelectCtr = 1 To 1

			' Only covers whose Tag converts to a positive number and which are visible can be
			' selected.
			For Each c In uCovers
				If ThatsNullNum(c.Tag) > 0 Then

					'--- 選択可能フラグがOFFもしくは、非表示ならば次へ
					If Not c.Visible Then Continue For

					'--- ユーザーコントロールの範囲内にあれば選択枠内にあると判断する
					' 左上隅が選択枠の範囲内にあればTrueを返す
					' 右上隅が選択枠の範囲内にあればTrueを返す
					' 左上隅が選択枠を通り越している場合にもTrueを返す
					vPtrRgn(0) = c.Left
					vPtrRgn(1) = c.Top
					vPtrRgn(2) = c.Width + vPtrRgn(0)
					vPtrRgn(3) = c.Height + vPtrRgn(1)

					' Overlap is tested axis by axis: the left edge is inside, or the right edge
					' is inside, or the cover spans the whole frame. All comparisons are strict,
					' so edges that only touch do not count. With the frame at 100..300, a cover
					' at 50..150 passes on X, but a cover at 300..400 does not.
					bChek = False

					'--- 左上隅のX座標が選択枠内であればTrue
					If vPtrRgn(0) > vCtrRgn(0) And vPtrRgn(0) < vCtrRgn(2) Then
						bChek = True
					Else
						'--- 右上隅のX座標が選択枠内であればTrue
						If vPtrRgn(2) > vCtrRgn(0) And vPtrRgn(2) < vCtrRgn(2) Then
							bChek = True
						Else
							'--- 左上隅が選択枠内を通り越していればTrue
							If vPtrRgn(0) < vCtrRgn(0) And vPtrRgn(2) > vCtrRgn(2) Then
								bChek = True
							End If
						End If
					End If

					'--- 左上隅のY座標が選択枠内であればTrue
					If bChek Then
						bChek = False
						If vPtrRgn(1) > vCtrRgn(1) And vPtrRgn(1) < vCtrRgn(3) Then
							bChek = True
						Else
							'--- 右上隅のY座標が選択枠内であればTrue
							If vPtrRgn(3) > vCtrRgn(1) And vPtrRgn(3) < vCtrRgn(3) Then
								bChek = True
							Else
								'--- 左上隅が選択枠内を通り越していればTrue
								If vPtrRgn(1) < vCtrRgn(1) And vPtrRgn(3) > vCtrRgn(3) Then
									bChek = True
								End If
							End If
						End If
					End If

					'--- 選択枠の内にある？
					If bChek Then
						'--- 表示されていれば、選択枠内にある平行線を全て選択する
						i += 1
						' The stored Index is the cover's Tag value, and later code uses it to
						' look the cover up again as uCovers(Index).
						ReDim Preserve mtSelectCtrNo(i)
						mtSelectCtrNo(i).Index = ThatsNullInt(c.Tag)
						mtSelectCtrNo(i).IsUCovers = (lSelectCtr = 1)

						'--- 一番上にある平行線はカレントとする
						If nMinTh > vPtrRgn(1) Then
							nMinTh = vPtrRgn(1)
							nMyMin = i
						End If
					End If
				End If
			Next

			'--- 全てのコントロールで繰り返す
		Next lSelectCtr

		'--- カレント設定
		If nMyMin > 0 Then
			' A synthetic left-button down/up pair at 0,0 is sent to the chosen cover so that it
			' goes through the normal click handling before the properties are shown.
			mtSelectCtrNo(nMyMin).IsCurrent = True
			nMin = mtSelectCtrNo(nMyMin).Index
			If mtSelectCtrNo(nMyMin).IsUCovers Then
				Call uCover_MouseDown(uCovers(nMin), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
				Call uCover_MouseUp(uCovers(nMin), New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 0, 0, 0, 0))
			End If
			ShowProp()
		Else
			ClearSelectCtr()
		End If
		' Runs whether or not anything was selected, so the edit menu always matches the new
		' selection count.
		Call CheckEnabledMenuEdit()

		If Err.Number Then Err.Clear()

	End Sub

	'-----------------------------------------------------------------------
	'　処理概要：選択項目にあった項目にメニュー(編集)のEnabledを変更する
	'　引　　数：なし
	'　備　　考：
	'-----------------------------------------------------------------------
	Friend Sub CheckEnabledMenuEdit()

		On Error Resume Next

		Dim nSelectCtr As Integer
		Dim mnY As Integer
		Dim mnX As Integer
		Dim c As UserCover = Nothing

		'--- トンボ編集モードでなければ実行しない
		If geWorkMode <> genumDispMode.eNormal Then Exit Sub

		' With an edit lock, or with no current cover, the count is forced to 0, which disables
		' every menu item below except delete, which depends only on a current cover.
		If mnCurrentUCover > 0 Then

			If mnCurrentUCover > 0 Then
				c = uCovers(mnCurrentUCover)
			Else
				Return
			End If

			If mbEditLock Then
				nSelectCtr = 0
			Else
				' Because of the placeholder in slot 0, UBound equals the number of selected
				' items; the current cover's size is read for the size-matching items.
				nSelectCtr = UBound(mtSelectCtrNo)
				mnY = c.Height
				mnX = c.Width
			End If
		Else
			nSelectCtr = 0
		End If

		With frmMain

			' Thresholds: one selection enables copy, center and z-order; two enable align,
			' spacing and size matching; even spacing needs three.
			.mnuEditDel.Enabled = mnCurrentUCover > 0
			.mnuEditItemCopy.Enabled = nSelectCtr > 0
			.mnuEditCenter.Enabled = nSelectCtr > 0

			.mnuEditFormLineLR.Enabled = nSelectCtr > 1
			.mnuEditFormLineLRLeft.Enabled = nSelectCtr > 1
			.mnuEditFormLineLRCenter.Enabled = nSelectCtr > 1
			.mnuEditFormLineLRRight.Enabled = nSelectCtr > 1

			.mnuEditFormLineTB.Enabled = nSelectCtr > 1
			.mnuEditFormLineTBTop.Enabled = nSelectCtr > 1
			.mnuEditFormLineTBCenter.Enabled = nSelectCtr > 1
			.mnuEditFormLineTBBottom.Enabled = nSelectCtr > 1

			.mnuEditIntervalLR.Enabled = nSelectCtr > 1
			.mnuEditIntervalLREven.Enabled = nSelectCtr > 2
			.mnuEditIntervalLRNone.Enabled = nSelectCtr > 1
			.mnuEditIntervalLRWide.Enabled = nSelectCtr > 1
			.mnuEditIntervalLRNarrow.Enabled = nSelectCtr > 1

			.mnuEditIntervalTB.Enabled = nSelectCtr > 1
			.mnuEditIntervalTBEven.Enabled = nSelectCtr > 2
			.mnuEditIntervalTBNone.Enabled = nSelectCtr > 1
			.mnuEditIntervalTBWide.Enabled = nSelectCtr > 1
			.mnuEditIntervalTBNarrow.Enabled = nSelectCtr > 1

			' Size items also need the current cover to exceed 30 on the axis concerned. For
			' example, with two selected and a current cover 20 wide and 40 high, the Size and
			' Height items are enabled and Width and Both are not.
			.mnuEditSize.Enabled = (nSelectCtr > 1) And ((mnY > 30) Or (mnX > 30))
			.mnuEditSizeWidth.Enabled = (nSelectCtr > 1) And (mnX > 30)
			.mnuEditSizeHeight.Enabled = (nSelectCtr > 1) And (mnY > 30)
			.mnuEditSizeBoth.Enabled = (nSelectCtr > 1) And (mnY > 30) And (mnX > 30)

			.mnuEditUCoverZOrder.Enabled = nSelectCtr > 0
			.mnuEditUCoverZOrder0.Enabled = nSelectCtr > 0
			.mnuEditUCoverZOrder1.Enabled = nSelectCtr > 0
		End With

		If Err.Number Then Err.Clear()

	End Sub

	'-----------------------------------------------------------------------
	'　処理概要：コントロールを左端/中央/右端又は上端/中央/下端に合わせる
	'　引　　数：bLRMode = True:左右軸  False:上下軸
	'　　　　　：lKind = 0:始点 1:終点 2:中央
	'　備　　考：
	'-----------------------------------------------------------------------
	Friend Sub SetCtrFormLine(ByVal bLRMode As Boolean, ByRef lKind As Integer)

		On Error Resume Next

		Dim vtPos As Decimal
		Dim i As Integer
		Dim c As UserCover = Nothing

		' Does nothing without a current cover; otherwise undo data is saved before any position
		' changes, so the whole alignment can be undone as one move.
		If mnCurrentUCover > 0 Then

			'--- 元に戻すためのデータを保存
			Call SetUndoData(genumUndoFlag.eUndoMove)

			If mnCurrentUCover > 0 Then
				c = uCovers(mnCurrentUCover)
			Else
				Exit Sub
			End If

			'--- 左右軸
			If bLRMode Then

				'--- 始点/終点/中央
				Select Case lKind
					Case 0
						' The reference value is taken before the loop because c is reused for
						' each selected cover inside it.
						vtPos = c.X1Twip
						'--- カレントではない物を選択されている長さに合わせる
						' ※カレント = 枠の一番上にある物
						For i = 1 To UBound(mtSelectCtrNo)
							If Not mtSelectCtrNo(i).IsCurrent Then
								If mtSelectCtrNo(i).IsUCovers Then
									c = uCovers(mtSelectCtrNo(i).Index)
								Else
									' An entry not flagged IsUCovers ends the method at once, so
									' the drag frame and edges below are not redrawn.
									Exit Sub
								End If

								'--- ループコントロール(GridT)は除外
								If c.Kind = genumCoverItemKind.eGridT Then Continue For

								c.X1Twip = vtPos

								If c.IsLine() = genumCoverItemLineFlg.eNone Then
									c.Left = c.X1ShowPos
								Else
									c.Left = c.X1ShowPos
								End If
							End If
						Next

					Case 1

						' The right edge is start plus length; a cover with X2Twip 200 is moved so
						' that its X1Twip is the reference edge minus 200.
						vtPos = c.X1Twip + c.X2Twip

						For i = 1 To UBound(mtSelectCtrNo)

							If Not mtSelectCtrNo(i).IsCurrent Then

								If mtSelectCtrNo(i).IsUCovers Then
									c = uCovers(mtSelectCtrNo(i).Index)
								Else
									Exit Sub
								End If

								'--- ループコントロール(GridT)は除外
								If c.Kind = genumCoverItemKind.eGridT Then Continue For

								c.X1Twip = vtPos - c.X2Twip

								If c.IsLine() = genumCoverItemLineFlg.eNone Then

									c.Left = c.X1ShowPos
								Else

									c.Left = c.X1ShowPos
								End If
							End If
						Next

					Case 2

						' The center is rounded with CInt. For example, X1 1000 and X2 301 give
						' 1150.5, which rounds to 1150 (VB rounds halves to even); each other
						' cover then starts at CInt(1150 - its half width).
						vtPos = CInt(c.X1Twip + c.X2Twip / 2)

						For i = 1 To UBound(mtSelectCtrNo)

							If Not mtSelectCtrNo(i).IsCurrent Then

								If mtSelectCtrNo(i).IsUCovers Then
									c = uCovers(mtSelectCtrNo(i).Index)
								Else
									Exit Sub
								End If

								'--- ループコントロール(GridT)は除外
								If c.Kind = genumCoverItemKind.eGridT Then Continue For

								c.X1Twip = CInt(vtPos - c.X2Twip / 2)

								If c.IsLine() = genumCoverItemLineFlg.eNone Then
									c.Left = c.X1ShowPos
								Else
									c.Left = c.X1ShowPos
								End If
							End If
						Next
				End Select

			Else

				'--- 始点/終点/中央
				Select Case lKind
					Case 0
						vtPos = c.Y1Twip

						'--- カレントではない物を選択されている長さに合わせる
						' ※カレント = 枠の一番上にある物
						For i = 1 To UBound(mtSelectCtrNo)
							If Not mtSelectCtrNo(i).IsCurrent Then
								If mtSelectCtrNo(i).IsUCovers Then
									c = uCovers(mtSelectCtrNo(i).Index)
								Else
									Exit Sub
								End If

								'--- ループコントロール(GridT)は除外
								If c.Kind = genumCoverItemKind.eGridT Then Continue For

								c.Y1Twip = vtPos

								If c.IsLine() = genumCoverItemLineFlg.eNone Then
									c.Top = c.Y1ShowPos
								Else
									c.Top = c.Y1ShowPos
								End If
							End If
						Next
					Case 1
						' On the vertical axis the length used is Y2ShowPosRealTwip, not Y2Twip.
						vtPos = c.Y1Twip + c.Y2ShowPosRealTwip

						For i = 1 To UBound(mtSelectCtrNo)

							If Not mtSelectCtrNo(i).IsCurrent Then

								If mtSelectCtrNo(i).IsUCovers Then
									c = uCovers(mtSelectCtrNo(i).Index)
								Else
									Exit Sub
								End If

								'--- ループコントロール(GridT)は除外
								If c.Kind = genumCoverItemKind.eGridT Then Continue For

								c.Y1Twip = vtPos - c.Y2ShowPosRealTwip

								If c.IsLine() = genumCoverItemLineFlg.eNone Then

									c.Top = c.Y1ShowPos
								Else

									c.Top = c.Y1ShowPos
								End If
							End If
						Next
					Case 2
						' Example: Y1 1000 with height 400 gives a center of 1200, so a cover of
						' height 100 gets Y1 1150.
						vtPos = CInt(c.Y1Twip + c.Y2ShowPosRealTwip / 2)

						For i = 1 To UBound(mtSelectCtrNo)

							If Not mtSelectCtrNo(i).IsCurrent Then

								If mtSelectCtrNo(i).IsUCovers Then
									c = uCovers(mtSelectCtrNo(i).Index)
								Else
									Exit Sub
								End If

								'--- ループコントロール(GridT)は除外
								If c.Kind = genumCoverItemKind.eGridT Then Continue For

								c.Y1Twip = CInt(vtPos - c.Y2ShowPosRealTwip / 2)

								If c.IsLine() = genumCoverItemLineFlg.eNone Then
									c.Top = c.Y1ShowPos
								Else
									c.Top = c.Y1ShowPos
								End If
							End If
						Next
				End Select
			End If

			'--- 選択枠を再表示
			If mnCurrentUCover > 0 Then
				' The drag frame is rebuilt from the current cover's display position; line-type
				' covers get one extra unit in width and height.
				If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
					mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
					mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
					mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos
					mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos
				Else
					mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
					mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
					mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos + 1
					mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos + 1
				End If
			End If
			' The three edge flags are added together so that all handle groups are redrawn in one
			' call.
			Call ShowEdge(genumEdgeDirection.eTopLeft + genumEdgeDirection.eCentral + genumEdgeDirection.eBottomRight)
		End If

		If Err.Number Then Err.Clear()

	End Sub

	'================================================================================
	'   選択コントロールと同じサイズにする
	'--------------------------------------------------------------------------------
	'   Output  :   lKind   -   1:X2軸のみ,2:Y2軸のみ,3:同時
	'================================================================================
	Friend Sub SetCtrSize(ByVal lKind As Integer)

		On Error Resume Next

		Dim vtWidth As Decimal
		Dim vtHeight As Decimal
		Dim vtDstWidth As Decimal
		Dim vtDstHeight As Decimal
		Dim vtX1 As Decimal
		Dim vtY1 As Decimal
		Dim i As Integer
		Dim c As UserCover = Nothing

		If mnCurrentUCover > 0 Then

			'--- 元に戻すためのデータを保存
			Call SetUndoData(genumUndoFlag.eUndoMove)

			If mnCurrentUCover > 0 Then
				c = uCovers(mnCurrentUCover)
			Else
				Exit Sub
			End If

			' The reference size comes from the current cover and is read before c is reused in
			' the loop.
			vtWidth = c.X2Twip
			vtHeight = c.Y2Twip

			'--- カレントではない物を選択されている長さに合わせる
			' ※カレント = 枠の一番上にある物
			For i = 1 To UBound(mtSelectCtrNo)
				If Not mtSelectCtrNo(i).IsCurrent Then
					If mtSelectCtrNo(i).IsUCovers Then
						c = uCovers(mtSelectCtrNo(i).Index)
					Else
						Exit Sub
					End If

					'--- ループコントロール(GridT)は除外
					If c.Kind = genumCoverItemKind.eGridT Then Continue For

					vtX1 = c.X1Twip
					vtY1 = c.Y1Twip

					' lKind is a bit mask: bit 1 copies the width and bit 2 copies the height.
					' With lKind = 2, each cover keeps its own X2Twip and takes the reference
					' Y2Twip.
					If (lKind And 1) = 1 Then
						vtDstWidth = vtWidth
					Else
						vtDstWidth = c.X2Twip
					End If
					If (lKind And 2) = 2 Then
						vtDstHeight = vtHeight
					Else
						vtDstHeight = c.Y2Twip
					End If
					' The cover's own position is passed to CheckPosTwips together with its
					' destination size, and vtX1 and vtY1 are stored as they are after that call.
					Call CheckPosTwips(vtX1, vtY1, vtDstWidth, vtDstHeight)

					c.X1Twip = vtX1
					c.Y1Twip = vtY1

					If c.IsLine() = genumCoverItemLineFlg.eNone Then
						If (lKind And 1) = 1 Then
							c.X2Twip = vtDstWidth
						End If
						If (lKind And 2) = 2 Then
							c.Y2Twip = vtDstHeight
						End If
						' Only X and Y are specified, so SetBounds moves the control and ignores
						' the zero width and height.
						c.SetBounds(c.X1ShowPos, c.Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
					Else
						If (lKind And 1) = 1 Then c.X2Twip = vtDstWidth
						If (lKind And 2) = 2 Then c.Y2Twip = vtDstHeight
						c.SetBounds(c.X1ShowPos, c.Y1ShowPos, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
					End If
				End If
			Next

			'--- 選択枠を再表示
			If mnCurrentUCover > 0 Then
				If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
					mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
					mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
					mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos
					mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos
				Else
					mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
					mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
					mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos + 1
					mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos + 1
				End If
			End If
			ShowEdge(genumEdgeDirection.eTopLeft + genumEdgeDirection.eCentral + genumEdgeDirection.eBottomRight)
			' Forces an immediate repaint after all the covers have been resized.
			Me.Refresh()
		End If

		If Err.Number Then Err.Clear()

	End Sub

	'-----------------------------------------------------------------------
	'　処理概要：コントロールの間隔を変更する
	'　引　　数：bLRMode = True:左右軸  False:上下軸
	'　　　　　：lKind = 0:一定 1:左上詰 2:拡大 3:縮小
	'　備　　考：
	'-----------------------------------------------------------------------
	Friend Sub SetCtrIntervel(ByVal bLRMode As Boolean, ByRef lKind As Integer)

		On Error Resume Next

		Dim c As UserCover = Nothing
		Dim vSortCtr(,) As Decimal
		Dim lLockCnt As Integer
		Dim vTmp As Decimal
		Dim lCnt As Integer
		Dim i As Integer
		Dim lSwap As Integer
		Dim vtInterval As Decimal
		Dim vtX1Position As Decimal
		Dim vtY1Position As Decimal
		Dim lStart As Integer
		Dim lEnd As Integer

		If mnCurrentUCover > 0 Then

			'--- 元に戻すためのデータを保存
			Call SetUndoData(genumUndoFlag.eUndoMove)

			' Row 0 holds the selection slot number, row 1 the start and row 2 the length on the
			' chosen axis. Columns 1..n match the selection, and column 0 stays zero.
			ReDim vSortCtr(2, UBound(mtSelectCtrNo))

			'--- 選択数分繰り返す
			For lCnt = 1 To UBound(mtSelectCtrNo)
				c = Nothing
				If mtSelectCtrNo(lCnt).IsUCovers Then
					c = uCovers(mtSelectCtrNo(lCnt).Index)
				Else
					Exit Sub
				End If

				'--- ループコントロール(GridT)は除外
				If c.Kind <> genumCoverItemKind.eGridT Then

					vSortCtr(0, lCnt) = lCnt

					'--- 左右軸
					If bLRMode Then
						vSortCtr(1, lCnt) = c.X1Twip
						vSortCtr(2, lCnt) = c.X2Twip
					Else
						vSortCtr(1, lCnt) = c.Y1Twip
						vSortCtr(2, lCnt) = c.Y2ShowPosRealTwip
					End If
				Else
					' A GridT cover gets start -1 and length 0, which gives it an end of -1;
					' lLockCnt counts these entries.
					vSortCtr(0, lCnt) = 0
					vSortCtr(1, lCnt) = -1
					vSortCtr(2, lCnt) = 0
					lLockCnt = lLockCnt + 1
				End If
			Next

			'--- ソート
			For i = 1 To UBound(vSortCtr, 2) - 1
				For lCnt = 1 To UBound(vSortCtr, 2) - i

					' A bubble sort by end (start plus length). GridT columns move to the front as
					' long as every other end is above -1, which is why the later loops begin at 1
					' + lLockCnt.
					If (vSortCtr(1, (lCnt)) + vSortCtr(2, (lCnt))) > (vSortCtr(1, (lCnt + 1)) + vSortCtr(2, (lCnt + 1))) Then

						'--- 入れ替え
						For lSwap = 0 To 2
							vTmp = vSortCtr(lSwap, lCnt)
							vSortCtr(lSwap, lCnt) = vSortCtr(lSwap, lCnt + 1)
							vSortCtr(lSwap, lCnt + 1) = vTmp
						Next

					End If
				Next
			Next

			'--- Ycを優先
			lStart = 1 + lLockCnt
			' A second bubble pass reorders by start, beginning after the GridT columns and
			' comparing up to lEnd, the column before the last.
			lEnd = UBound(vSortCtr, 2) - 1
			For i = lStart To lEnd - 1
				For lCnt = lStart To lStart + lEnd - i - 1

					If vSortCtr(1, (lCnt)) > vSortCtr(1, (lCnt + 1)) Then

						'--- 入れ替え
						For lSwap = 0 To 2

							vTmp = vSortCtr(lSwap, lCnt)
							vSortCtr(lSwap, lCnt) = vSortCtr(lSwap, lCnt + 1)
							vSortCtr(lSwap, lCnt + 1) = vTmp
						Next
					End If
				Next
			Next

			'--- 間隔を一定にする場合
			Select Case lKind

				Case 0
					Dim vtTotalOverWidth As Decimal

					'--- オーバー枠を含む幅を取得
					For i = 1 + lLockCnt To UBound(vSortCtr, 2) - 1
						' Adds up the gaps between each item's end and the next item's start; a
						' negative gap, where items overlap, reduces the total.
						vtTotalOverWidth = vtTotalOverWidth + vSortCtr(1, i + 1) - (vSortCtr(1, i) + vSortCtr(2, i))
					Next

					'--- オーバー枠を含み幅が>として
					vtTotalOverWidth = vtTotalOverWidth / (UBound(vSortCtr, 2) - (1 + lLockCnt))

					' The average gap is applied from the second item on, and the last column is
					' not moved. Example: starts 0, 300 and 1000, each 100 long, give gaps of 200
					' and 600, an average of 400, so the middle item moves to 500.
					For i = 1 + lLockCnt + 1 To UBound(vSortCtr, 2) - 1

						'--- 操作ロックではない？
						If mtSelectCtrNo(CInt(vSortCtr(0, i))).IsUCovers Then
							c = uCovers(mtSelectCtrNo(CInt(vSortCtr(0, i))).Index)
						Else
							Exit Sub
						End If

						'--- 左右軸
						If bLRMode Then
							vTmp = vSortCtr(1, i - 1) + vSortCtr(2, i - 1) + vtTotalOverWidth
							c.X1Twip = vTmp
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Left = c.X1ShowPos
							Else
								c.Left = c.X1ShowPos
							End If
							' The moved start is written back so that the next item is placed
							' after this item's new end.
							vSortCtr(1, i) = vTmp
						Else
							vTmp = vSortCtr(1, i - 1) + vSortCtr(2, i - 1) + vtTotalOverWidth
							c.Y1Twip = vTmp
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Top = c.Y1ShowPos
							Else
								c.Top = c.Y1ShowPos
							End If
							vSortCtr(1, i) = vTmp
						End If
					Next

				Case 1
					'--- 左上から順に隙間を詰める

					For i = 1 + lLockCnt + 1 To UBound(vSortCtr, 2)

						'--- 操作ロックではない？
						If mtSelectCtrNo(CInt(vSortCtr(0, i))).IsUCovers Then
							c = uCovers(mtSelectCtrNo(CInt(vSortCtr(0, i))).Index)
						Else
							Exit Sub
						End If

						'--- 左右軸
						If bLRMode Then
							vtX1Position = vSortCtr(1, i - 1) + vSortCtr(2, i - 1)
							' Packs each item against the previous end; the value 100 only fills
							' the size argument of the axis that is not used.
							CheckPosTwips(vtX1Position, 0, vSortCtr(2, i), 100)
							c.X1Twip = vtX1Position
							' The start is read back from the cover, so the next item is packed
							' against the value actually stored.
							vSortCtr(1, i) = c.X1Twip
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Left = c.X1ShowPos
							Else
								c.Left = c.X1ShowPos
							End If
						Else
							vtY1Position = vSortCtr(1, i - 1) + vSortCtr(2, i - 1)
							CheckPosTwips(0, vtY1Position, 100, vSortCtr(2, i))
							c.Y1Twip = CInt(vtY1Position)
							vSortCtr(1, i) = c.Y1Twip
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Top = c.Y1ShowPos
							Else
								c.Top = c.Y1ShowPos
							End If
						End If
					Next

				Case 2
					'--- 拡大

					vtInterval = vSortCtr(1, 1 + lLockCnt)

					' Expand uses the first non-GridT start as the anchor, which stays in place.
					' Each later item moves away from it by a fraction of its distance, using its
					' original start because the table is not updated here.
					For i = 1 + lLockCnt + 1 To UBound(vSortCtr, 2)

						'--- 操作ロックではない？
						If mtSelectCtrNo(CInt(vSortCtr(0, i))).IsUCovers Then
							c = uCovers(mtSelectCtrNo(CInt(vSortCtr(0, i))).Index)
						Else
							Exit Sub
						End If

						'--- 左右軸
						If bLRMode Then
							' Example: anchor 1000 and start 1900 give 1900 + 900 ×
							' 0.11111111111111116, which is about 2000.
							vtX1Position = vSortCtr(1, i) + (vSortCtr(1, i) - vtInterval) * 0.11111111111111116
							'--- 画面外に移動しない場合の位置を取得
							Call CheckPosTwips(vtX1Position, 0, vSortCtr(2, i), 100)

							c.X1Twip = CInt(vtX1Position)
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Left = c.X1ShowPos
							Else
								c.Left = c.X1ShowPos
							End If
						Else
							vtY1Position = vSortCtr(1, i) + (vSortCtr(1, i) - vtInterval) * 0.11111111111111116
							'--- 画面外に移動しない場合の位置を取得
							Call CheckPosTwips(0, vtY1Position, 100, vSortCtr(2, i))

							c.Y1Twip = CInt(vtY1Position)
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Top = c.Y1ShowPos
							Else
								c.Top = c.Y1ShowPos
							End If
						End If
					Next
				Case 3
					'--- 縮小

					vtInterval = vSortCtr(1, 1 + lLockCnt)

					For i = 1 + lLockCnt + 1 To UBound(vSortCtr, 2)

						'--- 操作ロックではない？
						If mtSelectCtrNo(CInt(vSortCtr(0, i))).IsUCovers Then
							c = uCovers(mtSelectCtrNo(CInt(vSortCtr(0, i))).Index)
						Else
							Exit Sub
						End If

						'--- 左右軸
						If bLRMode Then
							' Shrink moves the item 10% of its distance toward the anchor: with
							' anchor 1000, a start of 2000 becomes 1900. The result is never less
							' than the previous item's already-updated start; if that is 1950, the
							' item is placed at 1950.
							vtX1Position = vSortCtr(1, i) - (vSortCtr(1, i) - vtInterval) * 0.1
							If vtX1Position > vSortCtr(1, i - 1) Then
								c.X1Twip = vtX1Position
							Else
								c.X1Twip = vSortCtr(1, i - 1)
							End If
							' The updated start is kept so that the next item's lower bound uses
							' it.
							vSortCtr(1, i) = c.X1Twip
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Left = c.X1ShowPos
							Else
								c.Left = c.X1ShowPos
							End If
						Else
							vtY1Position = vSortCtr(1, i) - (vSortCtr(1, i) - vtInterval) * 0.1
							If vtY1Position > vSortCtr(1, i - 1) Then
								c.Y1Twip = vtY1Position
							Else
								c.Y1Twip = vSortCtr(1, i - 1)
							End If
							vSortCtr(1, i) = c.Y1Twip
							If c.IsLine() = genumCoverItemLineFlg.eNone Then
								c.Top = c.Y1ShowPos
							Else
								c.Top = c.Y1ShowPos
							End If
						End If
					Next
			End Select

			'--- 選択枠を再表示
			If mnCurrentUCover > 0 Then
				If uCovers(mnCurrentUCover).IsLine() = genumCoverItemLineFlg.eNone Then
					mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
					mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
					mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos
					mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos
				Else
					mcDragRect.LeftPos = uCovers(mnCurrentUCover).X1ShowPos
					mcDragRect.Top = uCovers(mnCurrentUCover).Y1ShowPos
					mcDragRect.Width = uCovers(mnCurrentUCover).X2ShowPos + 1
					mcDragRect.Height = uCovers(mnCurrentUCover).Y2ShowPos + 1
				End If
			End If
			' The frame and all handle groups are redrawn only after every cover has moved.
			Call ShowEdge(genumEdgeDirection.eTopLeft + genumEdgeDirection.eCentral + genumEdgeDirection.eBottomRight)
		End If

		If Err.Number Then Err.Clear()

	End Sub

	'-----------------------------------------------------------------------
	'　処理概要：指定されただけカレントコントロールを選択する
	'　引　　数：
	'　　　　　：IsUCover = TRUE:ユーザーコントロール
	'　　　　　：nIndex = 該当配列
	'　　　　　：bPushShift = TRUE:シフトキーが押されている
	'　　　　　：nButton = どのボタンが押されているか
	'　戻 り 値：
	'　備　　考：
	'-----------------------------------------------------------------------
	Private Sub SetSelectCtr(ByVal IsUCover As Boolean, ByVal nIndex As Integer, ByVal bPushShift As Boolean, ByVal nButton As System.Windows.Forms.MouseButtons)

		On Error Resume Next

		Dim nMin As Integer
		Dim i As Integer

		'--- 同じコントロールがあるか探す
		For nMin = 1 To UBound(mtSelectCtrNo)
			' Looks for an existing entry with the same kind and index. If there is none, the For
			' loop leaves nMin at UBound + 1.
			If mtSelectCtrNo(nMin).IsUCovers = IsUCover Then
				If mtSelectCtrNo(nMin).Index = nIndex Then Exit For
			End If
		Next

		If nMin > UBound(mtSelectCtrNo) Then
			'--- 選択されていないコントロール

			If bPushShift Then
				'--- シフトを押されていれば、選択されているコントロールに追加選択する
				i = UBound(mtSelectCtrNo) + 1
				' With Shift held, the clicked cover is appended as a non-current entry and then
				' made current below.
				ReDim Preserve mtSelectCtrNo(i)
				mtSelectCtrNo(i).Index = nIndex
				mtSelectCtrNo(i).IsUCovers = IsUCover
				mtSelectCtrNo(i).IsCurrent = False
			Else
				'--- 選択していないコントロールが選択されれば、それまで選択されていた
				' コントロールを解除
				ReDim mtSelectCtrNo(1)
				' Without Shift the selection is replaced by this single entry and the edge
				' handles of the other covers are cleared.
				mtSelectCtrNo(1).Index = nIndex
				mtSelectCtrNo(1).IsUCovers = IsUCover
				mtSelectCtrNo(1).IsCurrent = False
				Call ShowEdgeOther(0)
			End If
			'--- カレントセット
			Call ChangeCurrentCtr(IsUCover, nIndex)
		Else
			If bPushShift Then
				If (nButton And System.Windows.Forms.MouseButtons.Left) = System.Windows.Forms.MouseButtons.Left Then
					'--- 同じオーナーとコントロール名のものが選択されていれば解除する
					i = UBound(mtSelectCtrNo)
					' Removes the entry by copying the last entry over it and shrinking the array
					' by one, so the order of the remaining entries is not kept.
					If nMin <> i Then
						mtSelectCtrNo(nMin).Index = mtSelectCtrNo(i).Index
						mtSelectCtrNo(nMin).IsUCovers = mtSelectCtrNo(i).IsUCovers
						mtSelectCtrNo(nMin).IsCurrent = mtSelectCtrNo(i).IsCurrent
					End If
					ReDim Preserve mtSelectCtrNo(i - 1)

					' The first remaining entry becomes current. If none are left, slot 0 is
					' passed; it cannot match because ChangeCurrentCtr starts at slot 1, so that
					' call ends the drag.
					If (i - 1) > 0 Then
						Call ChangeCurrentCtr(mtSelectCtrNo(1).IsUCovers, mtSelectCtrNo(1).Index)
					Else
						Call ChangeCurrentCtr(mtSelectCtrNo(0).IsUCovers, mtSelectCtrNo(0).Index)
					End If
				End If
			Else
				' Clicking an already selected cover without Shift keeps the selection and only
				' moves the current mark.
				Call ChangeCurrentCtr(IsUCover, nIndex)
			End If
		End If

		If Err.Number Then Err.Clear()

	End Sub

	'-----------------------------------------------------------------------
	'　処理概要：指定コントロールをカレントにする
	'　引　　数：IsUCover = TRUE:ユーザーコントロール
	'　　　　　：nIndex = 該当配列
	'　備　　考：
	'-----------------------------------------------------------------------
	Private Sub ChangeCurrentCtr(ByVal IsUCover As Boolean, ByVal nIndex As Integer)

		On Error Resume Next

		Dim i As Integer
		Dim bChangeMark As Boolean

		'--- カレントマークを全て解除
		For i = 1 To UBound(mtSelectCtrNo)
			' Every current mark is cleared and the matching entry is re-marked in the same pass,
			' so at most one entry, the first match, stays current unless the array holds
			' duplicates.
			mtSelectCtrNo(i).IsCurrent = False
			If mtSelectCtrNo(i).IsUCovers = IsUCover And mtSelectCtrNo(i).Index = nIndex Then
				mtSelectCtrNo(i).IsCurrent = True
				bChangeMark = True
			End If
		Next

		' When the requested control is not in the selection, the drag is ended instead of a
		' current cover being set.
		If Not bChangeMark Then
			'--- 選択されていないコントロール
			Call DragEnd()
		Else
			'--- カレントマークを付けたコントロール
			If IsUCover Then
				mnCurrentUCover = nIndex
			Else
				' A non-cover current entry leaves mnCurrentUCover at -1, which the edit commands
				' treat as having no current cover.
				mnCurrentUCover = -1
			End If
		End If

		If Err.Number Then Err.Clear()

	End Sub

End Class
