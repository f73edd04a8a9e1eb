' Sets the pixel bounds of the controls on this form's main tab in code, for four layouts:
' ReSizeRindou2020, ReSizeRindou2017, ResizeSuidouA and ResizeSuidouB. Each routine places group
' boxes in sequence, taking each position from the bounds of the group placed just before it.
' After a group is placed, ResizeGrid fits its grid and ResizeGroupRoundObject(0) handles
' GroupRound0. ResizeSuidou reads one Expenses value through gclsDbExp, records mnPlaceHoseiType,
' then calls layout A or B. Every routine runs under On Error Resume Next and clears Err before
' returning.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Data.SqlClient
Imports EldeBex.MinPrice2023.mdlMe

Partial Friend Class FormExpCalc
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Builds a layout with GroupKousyu as a full-height left column and a stack beside it:
	''' GroupBasyo, then GroupMaebarai over GroupKeiyaku over GroupAnything, with GroupRound0 below.
	''' The optional check boxes and the DouroIji label and combo go in rows under the columns.
	''' </summary>
	Private Sub ReSizeRindou2020()

		' A failing statement is skipped and the next one still runs, so one missing or failing
		' control does not stop the rest of the layout.
		On Error Resume Next

		Dim rctPos As System.Drawing.Rectangle
		rctPos.X = 10 : rctPos.Y = 8 : rctPos.Height = 410 : rctPos.Width = 185
		GroupKousyu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)

		rctPos.X = GroupKousyu.Left + GroupKousyu.Width + 10 : rctPos.Y = GroupKousyu.Top : rctPos.Width = 170 : rctPos.Height = 250
		GroupBasyo.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupBasyo, GridBasyo, True)

		rctPos.X = GroupBasyo.Left + GroupBasyo.Width + 10 : rctPos.Y = GroupBasyo.Top : rctPos.Width = 150 : rctPos.Height = 110
		GroupMaebarai.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupMaebarai, GridMaebarai, True)

		' GroupKeiyaku, GroupAnything and GroupRound0 each take their Y from the bottom of the
		' group above plus a 10 px gap. With the bounds set here: Keiyaku Y = 8+110+10 = 128,
		' Anything Y = 218, Round0 Y = 288.
		rctPos.X = GroupMaebarai.Left : rctPos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10 : rctPos.Width = GroupMaebarai.Width : rctPos.Height = 80
		GroupKeiyaku.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
		ButtonKeiyaku.Visible = False

		rctPos.X = GroupKeiyaku.Left : rctPos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10 : rctPos.Width = GroupKeiyaku.Width : rctPos.Height = 60
		GroupAnything.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupAnything, GridAnything, True)

		' GroupRound0 starts at GroupBasyo's left edge and is 275 wide. With Basyo at X 205, its
		' right edge is 480, which stays inside GroupMaebarai's right edge of 535.
		rctPos.X = GroupBasyo.Left : rctPos.Y = GroupAnything.Top + GroupAnything.Height + 10 : rctPos.Width = 275 : rctPos.Height = 73
		GroupRound0.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGroupRoundObject(0)


		' 工事項目
		rctPos.X = 10 : rctPos.Y = 8
		' GroupKousyu is stretched so its bottom matches GroupRound0's bottom. With the values
		' above: 288+73-8 = 353. This step must come after GroupRound0 is placed.
		rctPos.Height = (GroupRound0.Top + GroupRound0.Height) - rctPos.Y
		rctPos.Width = GroupKousyu.Width
		GroupKousyu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKousyu, GridKousyu, True)

		' ButtonTouki is right-aligned with GroupMaebarai and placed 6 px below GroupKousyu.
		' Example: X = 385+150-96 = 439, Y = 8+353+6 = 367.
		rctPos.Width = 96 : rctPos.X = GroupMaebarai.Left + GroupMaebarai.Width - rctPos.Width : rctPos.Height = 30 : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		ButtonTouki.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)


		rctPos.X = GroupKousyu.Left : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		' The strip between GroupKousyu's left edge and ButtonTouki is split into two columns. The
		' Double result is rounded on assignment to Integer: (439-10)/2 = 214.5 becomes 214 under
		' banker's rounding.
		rctPos.Width = (ButtonTouki.Left - GroupKousyu.Left) / 2 : rctPos.Height = 16

		' An optional control is placed only when its Tag compared through ThatsNull equals "1".
		' Only a placed control advances rctPos.Y, so hidden rows leave no gap.
		If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
			CheckHoseiHoliday.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 4
		End If

		If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
			If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
				' The check box is nudged down 1 px. The combo's Top is then set to the check's
				' Top plus the difference in heights, which lines up their bottom edges. Example:
				' check height 16 and combo height 20 put the combo 4 px above the check's top.
				CheckHoseiHoliday.Top += 1
				ComboHoseiHolidayType.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 120, ComboHoseiHoliday.Height)
				ComboHoseiHoliday.SetBounds(ComboHoseiHolidayType.Left + ComboHoseiHolidayType.Width + 3, ComboHoseiHolidayType.Top, 85, ComboHoseiHoliday.Height)
			Else
				CheckHoseiHoliday.Top += 1
				ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
			End If
		End If

		If ThatsNull(CheckHoseiIct.Tag) = "1" Then
			CheckHoseiIct.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 4
		End If

		If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
			CheckHoseiSabou.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 4
		End If

		If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
			CheckHisaiRoumu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 4
		End If
		If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
			' ComboHisaiTiku sits 3 px right of CheckHisaiRoumu and lines up with its bottom edge.
			' This depends on CheckHisaiRoumu having been placed just above.
			ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
		End If

		' The second column starts at X = GroupKousyu.Left + column width (10+214 = 224 in the
		' example) and goes back to the first row under GroupKousyu.
		rctPos.X = GroupKousyu.Left + rctPos.Width : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
			CheckKikiKansetu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 2
			' The button sits 16 px in from the check box's left edge, on the next row.
			ButtonKikiKansetu.SetBounds(rctPos.X + 16, rctPos.Y, 120, 21)
		End If

		GridOther.Visible = False

		' The label's Y is offset by half the difference between the combo and label heights, so
		' the label is vertically centred against ComboDouroIji.
		rctPos.X = GroupKousyu.Left : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
		' With only X and Y in BoundsSpecified, the zero width and height are ignored and the
		' label keeps its size.
		LabelDouroIji.SetBounds(rctPos.Left, rctPos.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		rctPos.X = LabelDouroIji.Left + LabelDouroIji.Width + 6 : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		' The combo stretches from 6 px right of the label to GroupBasyo's right edge. Height is
		' left out of BoundsSpecified, so the combo keeps its own height.
		rctPos.Width = GroupBasyo.Left + GroupBasyo.Width - rctPos.Left
		ComboDouroIji.SetBounds(rctPos.Left, rctPos.Top, rctPos.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		' The tab is sized to end 10 px past GroupMaebarai's right edge. In the example that is
		' 385+150+10 = 545.
		TabMain.Width = GroupMaebarai.Left + GroupMaebarai.Width + 10

		' Clearing Err here keeps an error skipped by Resume Next from showing up in Err for the
		' caller.
		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Builds a layout with GroupKousyu on the left and a single right column that fills
	''' TabMainPage0's width. That column holds GroupBasyo, GroupMaebarai, GroupKeiyaku and
	''' GroupAnything side by side, then GroupRound0.
	''' </summary>
	Private Sub ReSizeRindou2017()
		On Error Resume Next

		Dim rctPos As System.Drawing.Rectangle
		rctPos.X = 10 : rctPos.Y = 8
		rctPos.Height = 406 : rctPos.Width = 185
		GroupKousyu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)

		rctPos.X = GroupKousyu.Left + GroupKousyu.Width + 10 : rctPos.Y = GroupKousyu.Top
		' GroupBasyo fills the page width to the right of GroupKousyu, less a 10 px right margin.
		rctPos.Width = TabMainPage0.Width - rctPos.X - 10
		rctPos.Height = 103
		GroupBasyo.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupBasyo, GridBasyo, True)

		If ThatsNull(ComboDaitoshi.Tag) = "1" Then
			' ComboDaitoshi is placed 165 px past column 0 of GridBasyo, with its bottom on the
			' bottom of grid row 0, and extends to 10 px short of GroupBasyo's right edge. This
			' needs GridBasyo to have been resized just above.
			ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 165, GridBasyo.Top + GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 165) - 10, GridBasyo.Rows(0).HeightDisplay)
		End If

		rctPos.X = GroupBasyo.Left : rctPos.Y = GroupBasyo.Top + GroupBasyo.Height + 10 : rctPos.Width = GroupBasyo.Width : rctPos.Height = 103
		GroupMaebarai.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupMaebarai, GridMaebarai, True)

		rctPos.X = GroupMaebarai.Left : rctPos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
		' GroupKeiyaku takes half of GroupMaebarai's width, and GroupAnything takes the rest less
		' a 10 px gap, so their right edges line up. Example: width 400 gives Keiyaku 200 and
		' Anything 400-10-200 = 190.
		rctPos.Width = GroupMaebarai.Width / 2 : rctPos.Height = 73
		GroupKeiyaku.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
		ButtonKeiyaku.Visible = False

		rctPos.X = GroupKeiyaku.Left + GroupKeiyaku.Width + 10 : rctPos.Y = GroupKeiyaku.Top
		rctPos.Width = GroupMaebarai.Width - 10 - GroupKeiyaku.Width : rctPos.Height = GroupKeiyaku.Height
		GroupAnything.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupAnything, GridAnything, True)

		rctPos.X = GroupKeiyaku.Left : rctPos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10 : rctPos.Width = GroupMaebarai.Width : rctPos.Height = 73
		GroupRound0.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGroupRoundObject(0)

		' 工事項目
		rctPos.X = 10 : rctPos.Y = 8
		' GroupKousyu's bottom is matched to GroupRound0's bottom. With the values here: Basyo Y
		' 8, Maebarai Y 121, Keiyaku Y 234, Round0 Y 317, bottom 390, so the height is 382.
		rctPos.Height = (GroupRound0.Top + GroupRound0.Height) - rctPos.Y
		rctPos.Width = GroupKousyu.Width
		GroupKousyu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKousyu, GridKousyu, True)

		' ButtonTouki is right-aligned with GroupRound0, 10 px below it.
		rctPos.Width = 96 : rctPos.X = GroupRound0.Left + GroupRound0.Width - rctPos.Width : rctPos.Height = 30 : rctPos.Y = GroupRound0.Top + GroupRound0.Height + 10
		ButtonTouki.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)

		rctPos.X = GroupKousyu.Left : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		rctPos.Width = (ButtonTouki.Left - GroupKousyu.Left) / 2 : rctPos.Height = 16

		If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
			CheckHoseiSabou.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 3
		End If

		If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
			CheckHisaiRoumu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 3
		End If
		If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
			CheckHisaiRoumu.Top += 1
			ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
		End If

		' When shown, the holiday check box takes the second column's first row. ButtonTouki is
		' then moved to 3 px below it, instead of 10 px below GroupRound0.
		If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
			rctPos.X = GroupKousyu.Left + rctPos.Width : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
			CheckHoseiHoliday.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			ButtonTouki.Top = CheckHoseiHoliday.Top + CheckHoseiHoliday.Height + 3
		End If
		If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
			CheckHoseiHoliday.Top += 1
			ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
		End If


		' The second column's origin is set again because the holiday block only changes rctPos
		' when it is shown.
		rctPos.X = GroupKousyu.Left + rctPos.Width : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
			CheckKikiKansetu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
			rctPos.Y += rctPos.Height + 2
			ButtonKikiKansetu.SetBounds(rctPos.X + 16, rctPos.Y, 120, 21)
		End If

		GridOther.Visible = False

		rctPos.X = GroupKousyu.Left : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
		LabelDouroIji.SetBounds(rctPos.Left, rctPos.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		rctPos.X = LabelDouroIji.Left + LabelDouroIji.Width + 6 : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 6
		rctPos.Width = GroupBasyo.Left + GroupBasyo.Width - rctPos.Left
		ComboDouroIji.SetBounds(rctPos.Left, rctPos.Top, rctPos.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Picks the Suidou layout from data rather than from the form. If the Expenses row for Big =
	''' meExpTemp (0 when ThatsNullNum gives the default), Mdl 5, Sml -1 has Field1 equal to the
	''' literal, it uses layout A and sets mnPlaceHoseiType to 2017. Otherwise it uses layout B and
	''' sets it to 0.
	''' </summary>
	Private Sub ResizeSuidou()
		On Error Resume Next

		If gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0D).ToString & " AND Mdl=5 AND Sml=-1") = "補正係数" Then
			' mnPlaceHoseiType is set before the layout routine runs, so it holds the chosen mode
			' whether or not the layout steps fail.
			mnPlaceHoseiType = 2017

			ResizeSuidouA()
		Else
			mnPlaceHoseiType = 0

			ResizeSuidouB()
		End If

		If Err.Number Then Err.Clear()
	End Sub

	''' <summary>
	''' Builds two columns. On the left are GroupKousyu and GroupBasyo, 254 wide. On the right are
	''' GroupMaebarai, GroupKeiyaku, GroupAnything and GroupRound0, 243 wide. ButtonTouki sits under
	''' GroupRound0, and the tab, side buttons and form width are fitted to the result.
	''' </summary>
	Private Sub ResizeSuidouA()

		On Error Resume Next

		Dim rctPos As System.Drawing.Rectangle
		rctPos.X = 10 : rctPos.Y = 8 : rctPos.Width = 254 : rctPos.Height = 85
		GroupKousyu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKousyu, GridKousyu, True)

		rctPos.X = GroupKousyu.Left : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 10 : rctPos.Width = GroupKousyu.Width : rctPos.Height = 150
		GroupBasyo.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupBasyo, GridBasyo, True)

		' The right column starts 10 px past GroupKousyu: X = 10+254+10 = 274. Vertically,
		' Maebarai Y 8, Keiyaku Y 138, Anything Y 221, Round0 Y 291, ending at 357.
		rctPos.X = GroupKousyu.Left + GroupKousyu.Width + 10 : rctPos.Y = GroupKousyu.Top : rctPos.Width = 243 : rctPos.Height = 120
		GroupMaebarai.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupMaebarai, GridMaebarai, True)

		rctPos.X = GroupMaebarai.Left : rctPos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10 : rctPos.Width = GroupMaebarai.Width : rctPos.Height = 73
		GroupKeiyaku.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
		ButtonKeiyaku.Visible = False

		rctPos.X = GroupKeiyaku.Left : rctPos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10 : rctPos.Width = GroupKeiyaku.Width : rctPos.Height = 60
		GroupAnything.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupAnything, GridAnything, True)

		rctPos.X = GroupAnything.Left : rctPos.Y = GroupAnything.Top + GroupAnything.Height + 10 : rctPos.Width = GroupKeiyaku.Width : rctPos.Height = 66
		GroupRound0.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGroupRoundObject(0)

		rctPos.Y = GroupBasyo.Top + GroupBasyo.Height + 6 : rctPos.X = GroupBasyo.Left : rctPos.Width = GroupBasyo.Width : rctPos.Height = 16

		' ButtonTouki is right-aligned with GroupRound0, 23 px tall, 10 px below it: Y = 357+10 =
		' 367 with the values above.
		rctPos.Width = 96 : rctPos.X = GroupRound0.Left + GroupRound0.Width - rctPos.Width : rctPos.Height = 23 : rctPos.Y = GroupRound0.Top + GroupRound0.Height + 10
		ButtonTouki.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)

		If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
			' The holiday check box goes in the left column, vertically centred on ButtonTouki's
			' row. Only X and Y are applied, so it keeps its own size.
			rctPos.X = GroupKousyu.Left : rctPos.Y = ButtonTouki.Top + (ButtonTouki.Height - CheckHoseiHoliday.Height) / 2
			CheckHoseiHoliday.SetBounds(rctPos.X, rctPos.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		End If
		If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
			If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
				CheckHoseiHoliday.Top += 1
				ComboHoseiHolidayType.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 120, ComboHoseiHoliday.Height)
				ComboHoseiHoliday.SetBounds(ComboHoseiHolidayType.Left + ComboHoseiHolidayType.Width + 3, ComboHoseiHolidayType.Top, 85, ComboHoseiHoliday.Height)
			Else
				CheckHoseiHoliday.Top += 1
				ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
			End If
		End If

		' The tab ends 16 px past GroupRound0's right edge (274+243+16 = 533 in the example). The
		' OK, Cancel, Renewal and Hosei buttons are all lined up 10 px to the right of the tab.
		TabMain.Width = GroupRound0.Left + GroupRound0.Width + 16
		ButtonOK.Left = TabMain.Left + TabMain.Width + 10
		ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
		ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
		ButtonHosei.Left = TabMain.Left + TabMain.Width + 10
		' Me.Width minus ClientRectangle.Width is the width of the window frame. Adding it makes
		' the client area end 10 px past ButtonOK. Example: tab Left 0, button Left 543, width 80,
		' frame 16 gives 543+80+16+10 = 649.
		Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

		GridOther.Visible = False

		If Err.Number Then Err.Clear()

	End Sub

	''' <summary>
	''' Same two-column scheme as layout A, but GroupKousyu is taller (127) and GroupAnything is not
	''' placed. GroupRound0 follows GroupKeiyaku directly: Y = 8+120+10+73+10 = 211, and ButtonTouki
	''' goes at Y 287.
	''' </summary>
	Private Sub ResizeSuidouB()

		On Error Resume Next

		Dim rctPos As System.Drawing.Rectangle
		rctPos.X = 10 : rctPos.Y = 8 : rctPos.Width = 254 : rctPos.Height = 127
		GroupKousyu.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKousyu, GridKousyu, True)

		rctPos.X = GroupKousyu.Left : rctPos.Y = GroupKousyu.Top + GroupKousyu.Height + 10 : rctPos.Width = GroupKousyu.Width : rctPos.Height = 146
		GroupBasyo.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupBasyo, GridBasyo, True)

		rctPos.X = GroupKousyu.Left + GroupKousyu.Width + 10 : rctPos.Y = GroupKousyu.Top : rctPos.Width = 243 : rctPos.Height = 120
		GroupMaebarai.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupMaebarai, GridMaebarai, True)

		rctPos.X = GroupMaebarai.Left : rctPos.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10 : rctPos.Width = GroupMaebarai.Width : rctPos.Height = 73
		GroupKeiyaku.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
		ButtonKeiyaku.Visible = False

		rctPos.X = GroupKeiyaku.Left : rctPos.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10 : rctPos.Width = GroupKeiyaku.Width : rctPos.Height = 66
		GroupRound0.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)
		ResizeGroupRoundObject(0)

		rctPos.Y = GroupBasyo.Top + GroupBasyo.Height + 6 : rctPos.X = GroupBasyo.Left : rctPos.Width = GroupBasyo.Width : rctPos.Height = 16

		rctPos.Width = 96 : rctPos.X = GroupRound0.Left + GroupRound0.Width - rctPos.Width : rctPos.Height = 23 : rctPos.Y = GroupRound0.Top + GroupRound0.Height + 10
		ButtonTouki.SetBounds(rctPos.X, rctPos.Y, rctPos.Width, rctPos.Height)

		' The tab, side buttons and form width are fitted the same way as in layout A, because the
		' right column is the same width.
		TabMain.Width = GroupRound0.Left + GroupRound0.Width + 16
		ButtonOK.Left = TabMain.Left + TabMain.Width + 10
		ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
		ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
		ButtonHosei.Left = TabMain.Left + TabMain.Width + 10
		Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

		GridOther.Visible = False

		If Err.Number Then Err.Clear()

	End Sub

End Class
