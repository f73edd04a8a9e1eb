' Lays out the dynamically built settings form. It walks the control rows of mcCtr from 0 to
' mnAlready and stacks frames and their controls top to bottom, then sizes the scrolling panels,
' places the form on the screen's working area, and places the footer buttons and reference
' labels. nTop tracks the running form-level position, and nFraTop is the vertical cursor inside
' the current frame; it restarts for each frame row. Each frame's height is only written once the
' next frame row, or the end of the loop, closes it. Per-kind counters in nObjCount pick the next
' instance of each control array, and nTopMax picks the row's set of title, head, hip and info
' labels.
Partial Friend Class FormSpe
	Inherits System.Windows.Forms.Form
	
	Private Sub ResizeMe()
		
		gsProcName = "formSpe.ResizeMe"
		gClsSpe.RaiseEventProgress(gsSpeCode, "フォームをリサイズ中...")
		
		' The row pitch is the tallest of the element-0 controls plus 8. For example, heights 20,
		' 21, 12 and 17 give a pitch of 29.
		Dim nLineHeight As Integer = Texts(0).Height
		If nLineHeight < ComboLists(0).Height Then nLineHeight = ComboLists(0).Height
		If nLineHeight < Labels(0).Height Then nLineHeight = Labels(0).Height
		If nLineHeight < Checks(0).Height Then nLineHeight = Checks(0).Height
		nLineHeight = nLineHeight + 8
		
		Dim nTop As Integer = 8
		Dim nFraTop As Integer
		Dim nTopMax As Integer
		Dim nTopTmp As Integer
		Dim nTmp As Integer
		Dim nTmpP1 As Double
		Dim nSizeType As Integer
		Dim nFraTitleNum As Integer
		Dim bLabelShown As Boolean
		' nObjCount holds one counter per control kind, with index 2 for frames and 3 to 11 for
		' the other kinds. Each counter is bumped before it is used, so the first placed instance
		' is element 1 and element 0 is only read for measurements.
		Dim nObjCount(13) As Integer
		Dim nType As ModuleSpe.genmControl
		Dim nLeft() As Integer
		Dim nRightLeft() As Integer
		Dim nMaxFrame As Integer = mnAlready
		Dim nLp As Integer
		Dim bShown As Boolean
		Dim sFraX As Boolean
		Dim nFraTopMax As Integer
		Dim nGridTop As Integer
		
		' The order of the rows matters, because a frame row closes the previous frame and the
		' rows after it are placed inside the new one.
		For nLp = 0 To nMaxFrame Step 1
			
			'コントロールの種類
			nType = CInt(mcCtr(nLp, eCtrLp.ctl_Type)(0))
			Select Case nType
				
				Case genmControl.eForm
					
					'フォームの枠幅
					If Len(mcCtr(nLp, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
						' The form row only sets up the column edges; nLeft(i) is later passed as
						' an X position and nRightLeft(i) as a width.
						nRightLeft = GetVvpWidth(mcCtr(nLp, eCtrLp.TableWidthToBorder)(0))
					Else
						nRightLeft = GetVvpWidth(mcCtr(nLp, eCtrLp.TableWidth)(0))
					End If
					nLeft = GetVvpWidthToLeft(nRightLeft)
					
				Case genmControl.eFrame
					
					nFraTopMax = nLp
					
					'Frame左・上
					If nObjCount(2) <> 0 Then
						If nFraTop > 0 Then
							'Line + Frame Title
							Frames(nObjCount(2)).Height = nFraTop + 8
							If bShown Then nTop = nTop + nFraTop + 8 + 8
						Else
							'No Frame Title
							Frames(nObjCount(2)).Height = 0
							If bShown Then nTop = nTop + nFraTop + 8
						End If
					End If
					' The counter is incremented after the close, so the height above went to the
					' old frame and everything below configures the new one.
					nObjCount(2) = nObjCount(2) + 1
					
					'Frame枠幅
					If Len(mcCtr(nLp, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(nLp, eCtrLp.TableWidthToBorder)(0))
					ElseIf Len(mcCtr(nLp, eCtrLp.TableWidth)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(nLp, eCtrLp.TableWidth)(0))
					ElseIf Len(mcCtr(0, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(0, eCtrLp.TableWidthToBorder)(0))
					Else
						nRightLeft = GetVvpWidth(mcCtr(0, eCtrLp.TableWidth)(0))
					End If
					nLeft = GetVvpWidthToLeft(nRightLeft)
					
					'Shown
					bShown = GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue)
					
					'中央表示
					sFraX = Len(mcCtr(nLp, eCtrLp.FramePosX).TrueValue) <> 0
					
					'Frame Title数
					nFraTitleNum = ThatsNullInt(mcCtr(nLp, eCtrLp.FraTitleNum).TrueValue, 0)
					
					'Frame Title幅
					If nFraTitleNum > 0 Then
						' A multi-line frame title pushes the frame down by half of its extra
						' lines. For example, 3 title lines at a pitch of 29 add 29.
						If bShown Then nTop = nTop + ((nFraTitleNum - 1) * nLineHeight) \ 2
						LabelFraTitles(nObjCount(2)).BorderStyle = System.Windows.Forms.BorderStyle.None
						LabelFraTitles(nObjCount(2)).ForeColor = System.Drawing.SystemColors.WindowText
						LabelFraTitles(nObjCount(2)).BackColor = Me.BackColor
						With LabelFraTitles(nObjCount(2)).Font
							LabelFraTitles(nObjCount(2)).Font = New Font(.Name, .Size, System.Drawing.FontStyle.Regular)
						End With
						
						LabelFraTitles(nObjCount(2)).TextAlign = System.Drawing.ContentAlignment.MiddleLeft
						' With a title count the in-frame cursor restarts at 0; otherwise it
						' restarts at 24.
						nFraTop = 0
					Else
						nFraTop = 24
					End If
					
					'Frame Title表示
					LabelFraTitles(nObjCount(2)).Visible = bShown And sFraX
					LabelFraTitles(nObjCount(2)).SetBounds(nLeft(1), nTop, nLeft(10) + nRightLeft(10), 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
					
					'Frame表示
					Frames(nObjCount(2)).Visible = bShown
					
					'Frame位置
					If bShown And sFraX Then
						nTop = nTop + nLineHeight
					End If
					Frames(nObjCount(2)).SetBounds(nLeft(1), nTop, nLeft(10) + nRightLeft(10), 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
					
				' Password and link rows are skipped, so they consume no counter, label row or
				' vertical space.
				Case genmControl.eTextPassword, genmControl.eLink
					
				Case Else
					
					'枠幅
					If Len(mcCtr(nLp, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(nLp, eCtrLp.TableWidthToBorder)(0))
					ElseIf Len(mcCtr(nFraTopMax, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(nFraTopMax, eCtrLp.TableWidthToBorder)(0))
					ElseIf Len(mcCtr(nFraTopMax, eCtrLp.TableWidth)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(nFraTopMax, eCtrLp.TableWidth)(0))
					ElseIf Len(mcCtr(0, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
						nRightLeft = GetVvpWidth(mcCtr(0, eCtrLp.TableWidthToBorder)(0))
					Else
						nRightLeft = GetVvpWidth(mcCtr(0, eCtrLp.TableWidth)(0))
					End If
					nLeft = GetVvpWidthToLeft(nRightLeft)
					
					' nTopMax counts every placed row, whatever its kind, so the title, head, hip
					' and info label arrays stay aligned with the rows.
					nTopMax = nTopMax + 1
					
					If nType = genmControl.eLabel Then
						nFraTitleNum = ThatsNullInt(mcCtr(nLp, eCtrLp.FraTitleNum).TrueValue, 0)
						bLabelShown = GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue)
						
						If nFraTitleNum > 0 Then
							' A label's title count shifts its row by half a pitch per line beyond
							' two. For example, 1 line at a pitch of 29 gives (−29)\2 = −14, so
							' the label moves up. The cursor only keeps this shift when the label
							' is shown.
							nTopTmp = nFraTop + ((nFraTitleNum - 2) * nLineHeight) \ 2
							If bLabelShown Then nFraTop = nTopTmp
						Else
							nTopTmp = nFraTop
						End If
					Else
						nTopTmp = nFraTop
						nFraTitleNum = 0
					End If
					
					' A titled row spans from column 3 to column 10; otherwise the title only gets
					' column 3's width.
					If nFraTitleNum <> 0 Then
						LabelTitles(nTopMax).SetBounds(nLeft(3), nTopTmp + 2, nLeft(10) - nLeft(3), 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
					Else
						With LabelTitles(nTopMax)
							.SetBounds(nLeft(3), nTopTmp + 2, nRightLeft(3), 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
						End With
					End If
					
					' Bold headers sit flush at the row top, while the other labels get a 2-pixel
					' offset.
					If GetToBln(mcCtr(nLp, eCtrLp.ctl_HeaderBold).TrueValue) Then
						LabelHeads(nTopMax).SetBounds(nLeft(1), nTopTmp, nRightLeft(1) + 1, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
					Else
						With LabelHeads(nTopMax)
							.SetBounds(nLeft(1), nTopTmp + 2, nRightLeft(1) + 1, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
						End With
					End If
					
					With LabelHips(nTopMax)
						.SetBounds(nLeft(7), nTopTmp + 2, nRightLeft(7) + 1, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
					End With
					
					With LabelInfo1s(nTopMax)
						.SetBounds(nLeft(9), nTopTmp + 2, nRightLeft(9) + 1, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
					End With
					
					' Hip and info labels only appear on rows without a title count.
					If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
						LabelTitles(nTopMax).Visible = True
						LabelHips(nTopMax).Visible = (nFraTitleNum = 0)
						LabelInfo1s(nTopMax).Visible = (nFraTitleNum = 0)
					End If
					
					If nFraTitleNum = 0 Then
						'幅広くタイトル１行の時
						LabelTitles(nTopMax).AutoSize = True
					Else
						' The title wraps within the column 3 to 10 span. The info label is
						' borrowed as a one-line measuring box, so its text is saved here and
						' restored afterwards.
						LabelTitles(nTopMax).MaximumSize = New System.Drawing.Size(nLeft(10) - nLeft(3), 0)
						LabelTitles(nTopMax).AutoSize = True
						Dim s_labelInfoText As String
						s_labelInfoText = LabelInfo1s(nTopMax).Text
						LabelInfo1s(nTopMax).MaximumSize = New System.Drawing.Size(nLeft(10) - nLeft(3), 0)
						LabelInfo1s(nTopMax).Text = ""
						' The height of the empty info label is taken as the height of a single
						' line.
						Dim boxHeight As Decimal: boxHeight = LabelInfo1s(nTopMax).Height
						If LabelTitles(nTopMax).Height <> boxHeight Then
							Dim sTitleText As String = ""
							' When the title has wrapped, its characters are copied one by one
							' into the measuring label. When that label grows past one line, the
							' title is cut to the text that still fitted. The copying stops early
							' at the first character for which GetLenB is not 1.
							For nS As Integer = 0 To LabelTitles(nTopMax).Text.Length - 1
								sTitleText = LabelTitles(nTopMax).Text.Substring(nS, 1)
								If GetLenB(sTitleText) <> 1 Then
									Exit For
								Else
									
									LabelInfo1s(nTopMax).Text = LabelInfo1s(nTopMax).Text & sTitleText
									
								End If
								If LabelInfo1s(nTopMax).Height > boxHeight Then
									LabelTitles(nTopMax).Text = LabelInfo1s(nTopMax).Text.Substring(0, LabelInfo1s(nTopMax).Text.Length - 1)
									Exit For
								End If
								
							Next
						End If
						
						' This undoes the measuring changes so the info label shows its own text
						' again without a width limit.
						LabelInfo1s(nTopMax).MaximumSize = New System.Drawing.Size(0, 0)
						LabelInfo1s(nTopMax).Text = s_labelInfoText
					End If
					
					'Frame幅
					nSizeType = ThatsNullInt(mcCtr(nLp, eCtrLp.SizeType).TrueValue, 0)
					' The size type picks the control width. eRightEdge2 and eEdgeToForm span from
					' column 5 to column 8 or 10. eTitleOnly and eAuto leave nTmp at the value of
					' an earlier row and hide the title instead.
					Select Case nSizeType
						Case eSizeType.eListGyo, eSizeType.eList
							nTmp = nRightLeft(5)
							
						Case eSizeType.eRightEdge2
							nTmp = nLeft(8) - nLeft(5)
						Case eSizeType.eEdgeToForm
							nTmp = nLeft(10) - nLeft(5)
							
						Case eSizeType.eTitleOnly, eSizeType.eAuto
							LabelTitles(nTopMax).Visible = False
							
					End Select
					' A reversed column pair would give a negative width, so it is clamped to 0.
					If nTmp < 0 Then nTmp = 0
					
					'コントロールの設置
					Select Case nType
						
						Case genmControl.eComboUserText
							nObjCount(3) = nObjCount(3) + 1
							' BoundsSpecified leaves out Height, so each control keeps its own
							' height and only its position and width change.
							ComboLists(nObjCount(3)).SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								ComboLists(nObjCount(3)).Visible = True
								' Only shown controls advance the cursor, so hidden rows leave no
								' gap.
								nFraTop = nFraTop + nLineHeight
							End If
						Case genmControl.eUserCombo
							nObjCount(4) = nObjCount(4) + 1
							ComboTexts(nObjCount(4)).SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
							ComboTexts(nObjCount(4)).SelectionLength = 0
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								ComboTexts(nObjCount(4)).Visible = True
								nFraTop = nFraTop + nLineHeight
							End If
						Case genmControl.eUserOptionGroup
							nObjCount(5) = nObjCount(5) + 1
							UserOpts(nObjCount(5)).SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								UserOpts(nObjCount(5)).Visible = True
								' Option groups advance by their real height plus 8 instead of one
								' pitch, because they can be taller than a single row.
								nFraTop = nFraTop + UserOpts(nObjCount(5)).Height + 8
							End If
						Case genmControl.eTextInformation
							nObjCount(6) = nObjCount(6) + 1
							Texts(nObjCount(6)).SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								Texts(nObjCount(6)).Visible = True
								nFraTop = nFraTop + nLineHeight
							End If
							
						Case genmControl.eLabel
							nObjCount(7) = nObjCount(7) + 1
							' The TableWidth value, read as a boolean, switches the label to a
							' sunken border. A label without a border is nudged down 2 pixels to
							' line up with the text of bordered controls.
							If GetToBln(mcCtr(nLp, eCtrLp.TableWidth).TrueValue) Then
								With Labels(nObjCount(7))
									.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
									.SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
								End With
							Else
								With Labels(nObjCount(7))
									.BorderStyle = System.Windows.Forms.BorderStyle.None
									.SetBounds(nLeft(5), nFraTop + 2, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
								End With
							End If
							
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								If nFraTitleNum = 0 Then Labels(nObjCount(7)).Visible = True
								nFraTop = nFraTop + nLineHeight
							End If
							
						Case genmControl.eCheck
							nObjCount(8) = nObjCount(8) + 1
							Checks(nObjCount(8)).SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								Checks(nObjCount(8)).Visible = True
								nFraTop = nFraTop + nLineHeight
							End If
							
						Case genmControl.eList
							nObjCount(9) = nObjCount(9) + 1
							' The title count is reused here as a visible line count, with a
							' minimum of 1. For example, 3 gives three times the height of
							' Lists(0).
							nTmpP1 = ThatsNullInt(mcCtr(nLp, eCtrLp.FraTitleNum).TrueValue, 0)
							If nTmpP1 <= 0 Then nTmpP1 = 1
							nTmpP1 = Lists(0).Height * nTmpP1
							Lists(nObjCount(9)).SetBounds(nLeft(5), nFraTop, nTmp, CInt(nTmpP1))
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								Lists(nObjCount(9)).Visible = True
								nFraTop = nFraTop + Lists(nObjCount(9)).Height + 8
							End If
							
						Case genmControl.eUserCris
							'gridCris
							nObjCount(10) = nObjCount(10) + 1
							
							' The grid shows the title count plus one rows. Its height is that
							' count times the row height plus the template grid's border. For
							' example, (4+1)×20+4 = 104.
							nTmpP1 = (ThatsNullInt(mcCtr(nLp, eCtrLp.FraTitleNum).TrueValue, 0) + 1)
							
							nTmpP1 = nTmpP1 * GridCris(0).Rows(0).HeightDisplay
							nTmpP1 = nTmpP1 + GridCris(0).Height - GridCris(0).ClientSize.Height
							
							' nGridTop leaves 24 pixels above the grid for the row's labels in the
							' list-style size types.
							nGridTop = nFraTop + 16 + 8
							Select Case nSizeType
								Case eSizeType.eListGyo
									GridCris(nObjCount(10)).SetBounds(nLeft(5), nFraTop, nLeft(10) - nLeft(5), CInt(nTmpP1))
								Case eSizeType.eList
									GridCris(nObjCount(10)).SetBounds(nLeft(3), nGridTop, nLeft(6) - nLeft(3), CInt(nTmpP1))
								Case eSizeType.eRightEdge2
									GridCris(nObjCount(10)).SetBounds(nLeft(3), nGridTop, nLeft(8) - nLeft(3), CInt(nTmpP1))
								Case eSizeType.eEdgeToForm
									GridCris(nObjCount(10)).SetBounds(nLeft(3), nGridTop, nLeft(10) - nLeft(3), CInt(nTmpP1))
								Case eSizeType.eTitleOnly
									' eTitleOnly and eAuto pull the grid up 8 pixels over the
									' title line, and this overlap is why BringToFront is called
									' below.
									GridCris(nObjCount(10)).SetBounds(nLeft(3), nFraTop - 8, nLeft(10) - nLeft(3), CInt(nTmpP1))
								Case eSizeType.eAuto
									GridCris(nObjCount(10)).SetBounds(nLeft(1), nFraTop - 8, nLeft(10) - nLeft(1), CInt(nTmpP1))
							End Select
							
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								GridCris(nObjCount(10)).Visible = True
								nFraTop = nFraTop + GridCris(nObjCount(10)).Height + 8
								' The list-style types also use up the label band above the grid,
								' and their head, hip and info labels are moved into that band.
								Select Case nSizeType
									Case eSizeType.eList, eSizeType.eRightEdge2, eSizeType.eEdgeToForm
										nFraTop = nFraTop + 16 + 8
										LabelHeads(nTopMax).Top = nGridTop + 2
										LabelHips(nTopMax).Top = nGridTop + 2
										LabelInfo1s(nTopMax).Top = nGridTop + 2
									Case eSizeType.eTitleOnly, eSizeType.eAuto
										nFraTop = nFraTop - 8
										GridCris(nObjCount(10)).BringToFront()
								End Select
							Else
								GridCris(nObjCount(10)).Visible = False
							End If
							
							Dim nakaHaba As Double = 0
							' The space left after the border, a scrollbar when there are more
							' rows than are shown, and the UNIT and PRICE columns is split between
							' NAME and STAND. For example, 400−4−17−50−80 = 249, which gives
							' Int(124.5) = 124 each, with a floor of 33.
							nakaHaba = GridCris(nObjCount(10)).Width() - (GridCris(0).Width - GridCris(0).ClientSize.Width)
							If GridCris(nObjCount(10)).Rows.Count > (ThatsNullInt(mcCtr(nLp, eCtrLp.FraTitleNum).TrueValue, 0) + 1) Then
								nakaHaba = nakaHaba - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
							End If
							nakaHaba = nakaHaba - GridCris(nObjCount(10)).Cols("UNIT").WidthDisplay ''単位の幅
							nakaHaba = nakaHaba - GridCris(nObjCount(10)).Cols("PRICE").WidthDisplay ''金額の幅
							nakaHaba = Int(nakaHaba / 2)
							If nakaHaba < 33 Then nakaHaba = 33
							GridCris(nObjCount(10)).Cols("NAME").Width = nakaHaba ''項目名の幅を半分にする
							GridCris(nObjCount(10)).Cols("STAND").Width = nakaHaba ''規格外の幅を半分にする
							
						Case genmControl.eButton
							nObjCount(11) = nObjCount(11) + 1
							Buttons(nObjCount(11)).SetBounds(nLeft(5), nFraTop, nTmp, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
							If GetToBln(mcCtr(nLp, eCtrLp.ctl_Shown).TrueValue) Then
								Buttons(nObjCount(11)).Visible = True
								nFraTop = nFraTop + nLineHeight
							End If
							
						Case Else
							
					End Select
					
			End Select
			
		Next 
		
		'Frame高さ
		Frames(nObjCount(2)).Height = nFraTop + 8
		' This closes the last frame, since no later frame row will do it.
		If bShown Then nTop = nTop + nFraTop + 8 + 8
		
		' nTop started at 8, so removing the 8 gives the height of the content.
		Dim nHeight As Integer = nTop - 8
		
		'フォームの枠幅
		If Len(mcCtr(0, eCtrLp.TableWidthToBorder)(0)) <> 0 Then
			nRightLeft = GetVvpWidth(mcCtr(0, eCtrLp.TableWidthToBorder)(0))
		Else
			nRightLeft = GetVvpWidth(mcCtr(0, eCtrLp.TableWidth)(0))
		End If
		nLeft = GetVvpWidthToLeft(nRightLeft)
		
		'大きさの調整
		Dim nWidth As Integer
		Dim nScrollHeight As Integer
		
		With System.Windows.Forms.Screen.GetWorkingArea(Me)
			' This is the client height available on the working area after the form's border, the
			' OK button and a 16-pixel margin.
			nTmpP1 = .Bottom - .Top - Me.Height + Me.ClientRectangle.Height - 16 - ButtonOK.Height
		End With
		' Content taller than that is shown in a capped viewport and scrolls instead of stretching
		' the form.
		If nHeight > nTmpP1 Then
			nScrollHeight = nTmpP1
		Else
			nScrollHeight = nHeight
		End If
		
		'スクロールする枠のサイズ決定
		picScrollData.SetBounds(0, 0, nLeft(10) + nRightLeft(10) + nLeft(1) * 2, nHeight)
		' picScrollData takes the full content size, while picScrollBase is the visible viewport,
		' widened by a vertical scrollbar's width.
		picScrollBase.SetBounds(0, 0, nLeft(10) + nRightLeft(10) + nLeft(1) * 2 + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, nScrollHeight)
		
		'Form幅決定
		nWidth = picScrollBase.Width + Me.Width - Me.ClientRectangle.Width
		
		'Form高さ決定
		nHeight = nScrollHeight + ButtonOK.Height + 16 + Me.Height - Me.ClientRectangle.Height
		
		With System.Windows.Forms.Screen.GetWorkingArea(Me)
			' The form is centred horizontally, and each count of gnSpeCount beyond 1 moves it 26
			' pixels right. For example, a 1920-wide area, a 600-wide form and a count of 3 give
			' 660+52 = 712. nLp is reused here as the X position.
			nLp = (.Right - .Left - nWidth) / 2 + .Left + (gnSpeCount - 1) * 26
		End With
		
		With System.Windows.Forms.Screen.GetWorkingArea(Me)
			nTop = (.Bottom - .Top - nHeight) / 2 + .Top
		End With
		
		Me.SetBounds(nLp, nTop, nWidth, nHeight)
		
		'末端個決定
		ButtonShowBeforeVal.SetBounds(8, nScrollHeight + 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		
		' ButtonVersion and ButtonShowBeforeVal share the same spot at first; the latter is moved
		' below the footer labels when it is needed.
		ButtonVersion.Visible = gbStaffMode
		ButtonVersion.SetBounds(8, nScrollHeight + 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		
		' OK and Cancel are aligned to the right, with Cancel 8 pixels to the right of OK.
		ButtonOK.SetBounds(Me.ClientRectangle.Width - ButtonOK.Width - ButtonCancel.Width - 32, nScrollHeight + 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		ButtonCancel.SetBounds(ButtonOK.Left + ButtonOK.Width + 8, nScrollHeight + 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
		Dim nBtnVertMax As Integer
		nBtnVertMax = ButtonOK.Top + ButtonOK.Height
		
		'末端Label調整
		Dim nSankoHeight As Integer
		' The separator line appears when there is a condition text or a previous-value code.
		' nSankoHeight adds up the extra height that each footer item needs.
		If ThatsNull(lblBookCondition.Text).Length > 0 OrElse gsBeforeValCode.Length > 0 Then
			lblLine.Visible = True : lblLine.BringToFront()
			lblLine.SetBounds(8, nBtnVertMax + 8, picScrollData.Width, 1)
			nSankoHeight = nSankoHeight + (lblLine.Height + 8)
		End If
		If ThatsNull(lblBookCondition.Text).Length > 0 Then
			lblSanko.Visible = True
			lblSanko.SetBounds(8, nBtnVertMax + nSankoHeight + 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
			nSankoHeight = nSankoHeight + (lblSanko.Height + 8)
			lblBookCondition.Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
			lblBookCondition.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
			lblBookCondition.BackColor = System.Drawing.SystemColors.Window
			Dim lblBookTmpWidth As Integer
			Dim lblBookTmpHeight As Integer
			' A single-line condition is measured at its natural width and then wrapped by
			' arithmetic. Text containing line breaks is measured directly with its padding.
			If lblBookCondition.Text.IndexOf(vbCrLf) = -1 Then
				lblBookCondition.Padding = New Windows.Forms.Padding(0)
				lblBookCondition.AutoSize = True
				lblBookTmpWidth = lblBookCondition.Width
				lblBookTmpHeight = lblBookCondition.Height
				lblBookCondition.AutoSize = False
				lblBookCondition.Padding = New Windows.Forms.Padding(5)
				' The line count is Round(width/(panel−6)+0.5), which rounds up except on exact
				' ties. For example, 900/440+0.5 gives 3 lines and 16×3+10 = 58.
				lblBookTmpHeight = 16 * System.Math.Round(lblBookTmpWidth / (picScrollData.Width - 6) + 0.5, 0) + 10
			Else
				lblBookCondition.Padding = New Windows.Forms.Padding(5)
				lblBookCondition.AutoSize = True
				lblBookTmpHeight = lblBookCondition.Height
				lblBookCondition.AutoSize = False
			End If
			
			' AutoSize has been switched off, so this explicit height is the one that remains.
			lblBookCondition.SetBounds(8, nBtnVertMax + nSankoHeight + 4.0, picScrollData.Width, lblBookTmpHeight)
			
			nSankoHeight = nSankoHeight + (lblBookCondition.Height + 8)
			lblBookCondition.Visible = True
		End If
		' Only now is the previous-value button moved below the footer labels and shown.
		If gsBeforeValCode.Length > 0 Then
			
			ButtonShowBeforeVal.SetBounds(8, nBtnVertMax + nSankoHeight + 8, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
			
			ButtonShowBeforeVal.Visible = True
			nSankoHeight = nSankoHeight + (ButtonShowBeforeVal.Height + 8)
		End If
		
		' The form grows by the footer height when it still fits the working area.
		If nSankoHeight > 0 Then
			Dim nFormHeightDif As Integer
			' A positive difference means the footer would push the form past the working area
			' height.
			nFormHeightDif = Me.Height + nSankoHeight - (System.Windows.Forms.Screen.GetWorkingArea(Me).Bottom - System.Windows.Forms.Screen.GetWorkingArea(Me).Top)
			If nFormHeightDif <= 0 Then
				Me.Height = Me.Height + nSankoHeight
			Else
				' The overflow is taken from the scroll viewport, and every footer control moves
				' up by the same amount. For example, a 700-high form with 80 of footer in a
				' 740-high area shrinks the viewport by 40 and grows the form by 40.
				With picScrollBase
					.Height = .Height - nFormHeightDif
				End With
				Me.Height = Me.Height + (nSankoHeight - nFormHeightDif)
				With ButtonShowBeforeVal
					.Top = .Top - nFormHeightDif
				End With
				With ButtonVersion
					.Top = .Top - nFormHeightDif
				End With
				With ButtonOK
					.Top = .Top - nFormHeightDif
				End With
				With ButtonCancel
					.Top = .Top - nFormHeightDif
				End With
				With lblLine
					.Top = .Top - nFormHeightDif
				End With
				With lblSanko
					.Top = .Top - nFormHeightDif
				End With
				With lblBookCondition
					.Top = .Top - nFormHeightDif
				End With
			End If
		End If
		
		' An empty message clears the progress text set at the start.
		gClsSpe.RaiseEventProgress(gsSpeCode, "")
		
	End Sub
End Class
