' Lays out the rounding controls inside the two group boxes. It moves the construction-period
' correction settings (mtSekouJiki) and the equipment structure (mudtKiki) between stored data,
' DialogExpCalcTouki and form fields. It decides which grid cells may be edited, and writes prices
' from gclsDataPublic into GridRitu0. DispInitJikiHosei fills mtSekouJiki, Get_施工時期補正 pushes it
' into the dialog, and Set施工時期補正 reads it back. SetStructureKikiKansetu and
' GetStructureKikiKansetu do the same for mudtKiki. Nearly every method traps errors, skips the
' failing statement and clears Err before returning, so callers never see an exception.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

#Region "オブジェクト作成"
	'施工時期補正

	Private Sub ResizeGroupRoundObject(ByVal Index As Integer)
		' Errors are skipped statement by statement, so one missing control does not stop the rest
		' of the layout. They are cleared at the end.
		On Error Resume Next

		Dim GroupRound As GroupBox
		Dim LabelRoundTyoku As Label
		Dim LabelRoundKyotu As Label
		Dim LabelRoundGenba As Label
		Dim LabelRoundIppan As Label
		Dim LabelRoundTotal As Label
		Dim Pt As Rectangle
		Dim increaseY As Integer
		Dim OffsetY As Integer
		Dim Width1 As Integer
		Dim Width2 As Integer
		Dim PosX As Integer

		' Choose is 1-based, so Index 0 picks the controls ending in 0 and Index 1 the controls
		' ending in 1. Any other Index makes Choose return Nothing, and every later statement that
		' uses these variables fails and is skipped.
		GroupRound = Choose(Index + 1, GroupRound0, GroupRound1)
		LabelRoundTyoku = Choose(Index + 1, LabelRoundTyoku0, LabelRoundTyoku1)
		LabelRoundKyotu = Choose(Index + 1, LabelRoundKyotu0, LabelRoundKyotu1)
		LabelRoundGenba = Choose(Index + 1, LabelRoundGenba0, LabelRoundGenba1)
		LabelRoundIppan = Choose(Index + 1, LabelRoundIppan0, LabelRoundIppan1)
		LabelRoundTotal = Choose(Index + 1, LabelRoundTotal0, LabelRoundTotal1)

		' The same 3-pixel gap separates rows vertically and separates the position combo from the
		' kind combo horizontally.
		increaseY = 3

		LabelRoundTyoku.AutoSize = True
		Pt.X = 10
		' Centres the label against the Tyoku combo, which is placed at Y = 18 below. For example,
		' combo height 21 and label height 13 give 3 + 4 + 15 = 22.
		Pt.Y = increaseY + (GetComboTyokuRoundPosObject(Index).Height - LabelRoundTyoku.Height) / 2 + 15
		LabelRoundTyoku.SetBounds(Pt.X, Pt.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		Pt.Y = increaseY + 15
		Pt.X = LabelRoundTyoku.Left + LabelRoundTyoku.Width
		' Splits the space right of the label 53/47 between the position combo and the kind combo.
		' For example, width 300 and X 60 leave 232, which gives 123 and 109 after rounding.
		Width1 = (GroupRound.Width - Pt.X - 8) * 0.53
		Width2 = (GroupRound.Width - Pt.X - 8) * 0.47
		GetComboTyokuRoundPosObject(Index).SetBounds(Pt.X, Pt.Y, Width1, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		' OffsetY always holds the bottom of the last placed row plus the gap. Each later row
		' starts there, so rows stack without overlapping.
		OffsetY = GetComboTyokuRoundPosObject(Index).Top + GetComboTyokuRoundPosObject(Index).Height + increaseY
		' PosX and Width1 are read back from the combo after SetBounds, so every later row lines
		' up with the size the control actually took.
		PosX = GetComboTyokuRoundPosObject(Index).Left
		Width1 = GetComboTyokuRoundPosObject(Index).Width

		Pt.X = Pt.X + (Width1 + increaseY)
		GetComboTyokuRoundKindObject(Index).SetBounds(Pt.X, Pt.Y, Width2, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		' The Kyotu row is placed only when its label's Tag is "1". Otherwise its controls keep
		' their old bounds, OffsetY does not advance, and the next row moves up into the space.
		If ThatsNull(LabelRoundKyotu.Tag) = "1" Then
			Pt.Y = OffsetY
			Pt.X = PosX
			GetComboKyotuRoundPosObject(Index).SetBounds(Pt.X, Pt.Y, Width1, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

			OffsetY = GetComboKyotuRoundPosObject(Index).Top + GetComboKyotuRoundPosObject(Index).Height + increaseY

			Pt.X = Pt.X + (Width1 + increaseY)
			GetComboKyotuRoundKindObject(Index).SetBounds(Pt.X, Pt.Y, Width2, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

			' AutoSize is switched on before Height is read, so the centring below uses the fitted
			' label height.
			LabelRoundKyotu.AutoSize = True

			Pt.X = LabelRoundTyoku.Left
			Pt.Y = GetComboKyotuRoundPosObject(Index).Top + (GetComboKyotuRoundPosObject(Index).Height - LabelRoundKyotu.Height) / 2
			LabelRoundKyotu.SetBounds(Pt.X, Pt.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		End If

		' Same conditional pattern as the Kyotu row. The Genba row starts at whatever OffsetY the
		' previous placed row left.
		If ThatsNull(LabelRoundGenba.Tag) = "1" Then
			Pt.Y = OffsetY
			Pt.X = PosX
			GetComboGenbaRoundPosObject(Index).SetBounds(Pt.X, Pt.Y, Width1, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

			OffsetY = GetComboGenbaRoundPosObject(Index).Top + GetComboGenbaRoundPosObject(Index).Height + increaseY

			Pt.X = Pt.X + (Width1 + increaseY)
			GetComboGenbaRoundKindObject(Index).SetBounds(Pt.X, Pt.Y, Width2, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

			LabelRoundGenba.AutoSize = True

			Pt.X = LabelRoundTyoku.Left
			Pt.Y = GetComboGenbaRoundPosObject(Index).Top + (GetComboGenbaRoundPosObject(Index).Height - LabelRoundGenba.Height) / 2
			LabelRoundGenba.SetBounds(Pt.X, Pt.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		End If

        ' Same conditional pattern for the Ippan row, stacked under the last placed row.
        If ThatsNull(LabelRoundIppan.Tag) = "1" Then
            Pt.Y = OffsetY
            Pt.X = PosX
            GetComboIppanRoundPosObject(Index).SetBounds(Pt.X, Pt.Y, Width1, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

            OffsetY = GetComboIppanRoundPosObject(Index).Top + GetComboIppanRoundPosObject(Index).Height + increaseY

            Pt.X = Pt.X + (Width1 + increaseY)
            GetComboIppanRoundKindObject(Index).SetBounds(Pt.X, Pt.Y, Width2, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

            LabelRoundIppan.AutoSize = True

            Pt.X = LabelRoundTyoku.Left
            Pt.Y = GetComboIppanRoundPosObject(Index).Top + (GetComboIppanRoundPosObject(Index).Height - LabelRoundIppan.Height) / 2
            LabelRoundIppan.SetBounds(Pt.X, Pt.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        End If

		' The Total row is always placed, directly under the last conditional row that was shown.
		Pt.Y = OffsetY
		Pt.X = PosX
		GetComboTotalRoundPosObject(Index).SetBounds(Pt.X, Pt.Y, Width1, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		OffsetY = GetComboTotalRoundPosObject(Index).Top + GetComboTotalRoundPosObject(Index).Height + increaseY

		Pt.X = Pt.X + (Width1 + increaseY)
		GetComboTotalRoundKindObject(Index).SetBounds(Pt.X, Pt.Y, Width2, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		LabelRoundTotal.AutoSize = True

		Pt.X = LabelRoundTyoku.Left
		Pt.Y = GetComboTotalRoundPosObject(Index).Top + (GetComboTotalRoundPosObject(Index).Height - LabelRoundTotal.Height) / 2
		LabelRoundTotal.SetBounds(Pt.X, Pt.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		If ThatsNull(GetCheckTotalRoundAddObject(Index).Tag) = "1" Then
			Pt.Y = OffsetY
			Pt.X = LabelRoundTyoku.Left + 2
			' This X overrides the value set just above. It right-aligns the checkbox with the
			' right edge of the Total kind combo.
			Pt.X = GetComboTotalRoundKindObject(Index).Left + GetComboTotalRoundKindObject(Index).Width - GetCheckTotalRoundAddObject(Index).Width
			GetCheckTotalRoundAddObject(Index).SetBounds(Pt.X, Pt.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

			OffsetY = GetCheckTotalRoundAddObject(Index).Top + GetCheckTotalRoundAddObject(Index).Height + increaseY
		End If

		' The group box height follows the final OffsetY, so it shrinks when optional rows are
		' left out and grows when they are shown.
		GroupRound.Height = OffsetY

		If Err.Number Then
			Err.Clear()
		End If
	End Sub


	''' <summary>
	''' Both a row/column change and a click call ChangeGridOpt on GridMaebarai, so the same refresh
	''' runs however the selection moves.
	''' </summary>
	Private Sub GridMaebarai_AfterRowColChange(sender As System.Object, e As RangeEventArgs) Handles GridMaebarai.AfterRowColChange
		On Error Resume Next
		Call ChangeGridOpt(GridMaebarai)
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

	Private Sub GridMaebarai_Click(sender As System.Object, e As EventArgs) Handles GridMaebarai.Click
		On Error Resume Next
		Call ChangeGridOpt(GridMaebarai)
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

#End Region

#Region "施工関連"

    ''' <summary>
    ''' Builds mtSekouJiki in three layers: hard defaults, then title and text from Exp_Marume rows
    ''' with Mdl 21, then the saved records for the current mode. Later layers overwrite earlier
    ''' ones, so saved values win.
    ''' </summary>
    Private Sub DispInitJikiHosei()
        ' Any error jumps to L0 and ends the load. Fields already assigned keep their values, and
        ' later fields stay at the defaults set above.
        On Error GoTo L0

        With mtSekouJiki
            Dim wSQL As String
            Dim dt As DataTable
            Dim i As Integer
            Dim objNumber As Decimal

            .cboTiiki_ItemData = 0
            .cboHosei_ItemData = 0
            .DTPic0 = Today
            .DTPic1 = Today
            .HoseiTitle = "施工時期補正"
            .HoseiText = ""
            .HoseiPer = 0
            .HoseiIndex = 0

            wSQL = "SELECT * FROM Exp_Marume WHERE ([Mdl] = 21) ORDER BY [Mdl], [ID] ;"
            dt = gclsDbExp.DataTable(wSQL)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        ' A null Sml becomes 0, so such a row is treated as the text row. Sml -1
                        ' supplies the title.
                        objNumber = ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                        If objNumber = -1 Then
                            .HoseiTitle = ThatsNull(dt.Rows(i).Item("Value"))
                        ElseIf objNumber = 0 Then
                            .HoseiText = ThatsNull(dt.Rows(i).Item("Value"))
                        End If
                    Next i
                End If
            End If

            ' Walks the records for meExpTemp that FindFirst/FindNext match, passing the same
            ' -999999 arguments to both, until NoMatch becomes true.
            gclsDataExp.FindFirst(meExpTemp, -999999, -999999, -999999, 0)

            Do Until gclsDataExp.NoMatch
                ' Only Mdl values 21 to 26 are considered. Mdl 22 falls inside the range but has
                ' no Case, so it changes nothing.
                If CInt(gclsDataExp.Mdl) >= 21 And CInt(gclsDataExp.Mdl) <= 26 Then
                    Select Case CInt(gclsDataExp.Mdl)
                        Case 21
                            ' Mdl 21 carries the whole chosen correction at once: the radio index
                            ' in Sml, the rate in Result, and the title and text in the two local
                            ' strings.
                            .HoseiIndex = gclsDataExp.Sml
                            .HoseiPer = gclsDataExp.Result
                            .HoseiTitle = gclsDataExp.LclStr1
                            .HoseiText = gclsDataExp.LclStr2
                        Case 23
                            .cboTiiki_ItemData = ThatsNullInt(gclsDataExp.Result)
                        Case 24
                            ' The stored string is converted implicitly to a date because Option
                            ' Strict is Off. A string that cannot be converted raises an error and
                            ' jumps to L0.
                            .DTPic0 = gclsDataExp.LclStr1
                        Case 25
                            .DTPic1 = gclsDataExp.LclStr1
                        Case 26
                            .cboHosei_ItemData = ThatsNullInt(gclsDataExp.Result)
                    End Select
                End If
                ' The first three arguments must match the FindFirst call above so the search
                ' keeps walking the same set.
                gclsDataExp.FindNext(meExpTemp, -999999, -999999, -999999)
            Loop
        End With
L0:
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    '施工時期補正の計算時のクラスへ値をセット
    Public Sub Set施工時期補正(ByRef dlgExpCalcTouki As DialogExpCalcTouki)
        ' If a combo has no selection, Items(-1) throws and that assignment is skipped, so the
        ' field keeps its previous value.
        On Error Resume Next

        With dlgExpCalcTouki
            ' The selected item's ItemData is stored rather than its index. Get_施工時期補正 finds the
            ' item again by matching this value.
            mtSekouJiki.cboTiiki_ItemData = CType(.ComboWinterTiku.Items(.ComboWinterTiku.SelectedIndex), ClassComboBoxItem).ItemData
            mtSekouJiki.cboHosei_ItemData = CType(.ComboWinterKubun.Items(.ComboWinterKubun.SelectedIndex), ClassComboBoxItem).ItemData

            mtSekouJiki.DTPic0 = .DataPickWinterKikanA.Value
            mtSekouJiki.DTPic1 = .DataPickWinterKikanB.Value

            ' Unparsable or empty text becomes 0 for the rates and the result of ThatsNullInt for
            ' the day counts.
            mtSekouJiki.WinterHosei = ThatsNullNum(.TextWinterHosei.Text, 0)
            mtSekouJiki.SummerDays = ThatsNullInt(.TextSummerM.Text)
            mtSekouJiki.WorkDays = ThatsNullInt(.TextSummerK.Text)

            mtSekouJiki.SummerHosei = ThatsNullNum(.TextSummerHosei.Text, 0)


            mtSekouJiki.HoseiTitle = .GroupMethod.Text

            ' Radios are checked in a fixed order: None, Winter, Emergency, then Summer as the
            ' fallback when none of the first three is checked. HoseiIndex 0 to 3 matches the
            ' Select Case in Get_施工時期補正.
            If .RadioNone.Checked Then
                mtSekouJiki.HoseiText = .RadioNone.Text
                mtSekouJiki.HoseiPer = 0
                mtSekouJiki.HoseiIndex = 0
            ElseIf .RadioWinter.Checked Then
                mtSekouJiki.HoseiText = .RadioWinter.Text
                ' The Winter rate comes from the same text box as WinterHosei, so both fields hold
                ' the same number in this case.
                mtSekouJiki.HoseiPer = ThatsNullNum(.TextWinterHosei.Text, 0)
                mtSekouJiki.HoseiIndex = 1
            ElseIf .RadioEmergency.Checked Then
                mtSekouJiki.HoseiText = .RadioEmergency.Text
                ' The Emergency rate is read from the database rather than the dialog.
                ' GetDBRituKinkyu returns 0 if the query fails.
                mtSekouJiki.HoseiPer = GetDBRituKinkyu()
                mtSekouJiki.HoseiIndex = 2
            Else
                mtSekouJiki.HoseiText = .RadioSummer.Text
                mtSekouJiki.HoseiPer = ThatsNullNum(.TextSummerHosei.Text, 0)
                mtSekouJiki.HoseiIndex = 3
            End If
        End With

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Copies the caller's arrays into mudtKiki element by element. The number copied comes from
    ''' the current lengths of mudtKiki's arrays, so extra input elements are not stored. The A/B
    ''' quantity arrays are indexed in step with their code arrays.
    ''' </summary>
    Public Sub SetStructureKikiKansetu(ByVal lSetubiIndex As Integer, ByVal lKikiIndex As Integer, ByVal sCode() As String, ByVal sCodeSI() As String, ByVal cKikiHosei As Decimal, ByRef cQuantA() As Decimal, ByRef cQuantB() As Decimal, ByRef cQuantSIA() As Decimal, ByRef cQuantSIB() As Decimal)
        On Error Resume Next

        ' クラス設定
        mudtKiki.lSetubiIndex = lSetubiIndex
        mudtKiki.lKikiIndex = lKikiIndex
        mudtKiki.cKikiHosei = cKikiHosei

        Dim iCnt As Integer
        For iCnt = 0 To mudtKiki.sCode.Length - 1
            mudtKiki.sCode(iCnt) = sCode(iCnt)
            mudtKiki.cQuantA(iCnt) = cQuantA(iCnt)
            mudtKiki.cQuantB(iCnt) = cQuantB(iCnt)
        Next

        For iCnt = 0 To mudtKiki.sCodeSI.Length - 1
            mudtKiki.sCodeSI(iCnt) = sCodeSI(iCnt)
            mudtKiki.cQuantSIA(iCnt) = cQuantSIA(iCnt)
            mudtKiki.cQuantSIB(iCnt) = cQuantSIB(iCnt)
        Next

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Reads Field1 of the Expenses row for the current mode with Mdl 12 and Sml 1. Vol starts at 0
    ''' as a Decimal, so a failed query returns 0.
    ''' </summary>
    Private Function GetDBRituKinkyu() As Decimal
        On Error Resume Next

        Dim wSQL As String
        Dim Vol As Decimal

        ' meExpTemp is concatenated as its numeric value, so Big is compared against the mode
        ' number.
        wSQL = "SELECT [Field1] FROM Expenses WHERE [Big]= " & meExpTemp & " And [Mdl] = 12 AND [Sml] = 1;"

        Vol = gclsDbExp.ExecuteScalarDecimal(wSQL)

        If Err.Number Then
            Err.Clear()
        End If

        GetDBRituKinkyu = Vol
    End Function

    '施工時期補正のクラスからデータを取得する
    Public Sub Get_施工時期補正(ByRef dlgExpCalcTouki As DialogExpCalcTouki)
        ' A failure in any step, such as a date outside the picker range, is skipped so the
        ' remaining controls are still filled.
        On Error Resume Next

        Dim cboItem As ComboBox
        Dim i As Integer

        With dlgExpCalcTouki
            cboItem = .ComboWinterTiku
            ' Selects the first item whose ItemData equals the stored value. If nothing matches,
            ' the current selection is left unchanged.
            For i = 0 To cboItem.Items.Count - 1
                If CType(cboItem.Items(i), ClassComboBoxItem).ItemData = mtSekouJiki.cboTiiki_ItemData Then
                    cboItem.SelectedIndex = i
                    Exit For
                End If
            Next i

            cboItem = .ComboWinterKubun
            For i = 0 To cboItem.Items.Count - 1
                If CType(cboItem.Items(i), ClassComboBoxItem).ItemData = mtSekouJiki.cboHosei_ItemData Then
                    cboItem.SelectedIndex = i
                    Exit For
                End If
            Next i

            ' The limits are set before the values, so picker A cannot go past the stored end date
            ' and picker B cannot go before the stored start date. Assigning a Value outside the
            ' limits throws and is skipped.
            .DataPickWinterKikanA.MaxDate = mtSekouJiki.DTPic1
            .DataPickWinterKikanB.MinDate = mtSekouJiki.DTPic0

            .DataPickWinterKikanA.Value = mtSekouJiki.DTPic0
            .DataPickWinterKikanB.Value = mtSekouJiki.DTPic1

            ' HoseiIndex 0, 1 and 2 map to None, Winter and Emergency. Any other value, including
            ' 3, checks Summer.
            Select Case mtSekouJiki.HoseiIndex
                Case 0
                    .RadioNone.Checked = True
                Case 1
                    .RadioWinter.Checked = True
                Case 2
                    .RadioEmergency.Checked = True
                Case Else
                    .RadioSummer.Checked = True
            End Select

            ' The stored numbers are written after GetWinterRate, so they are the last values
            ' assigned to these text boxes.
            .GetWinterRate()

            .TextWinterHosei.Text = mtSekouJiki.WinterHosei
            .TextSummerM.Text = mtSekouJiki.SummerDays
            .TextSummerK.Text = mtSekouJiki.WorkDays

            .TextSummerHosei.Text = mtSekouJiki.SummerHosei
        End With

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Copies mudtKiki back into the caller's arrays, resizing each caller array to mudtKiki's
    ''' length. On the first call (bInit False) the arrays are first created with one element each,
    ''' so the copy never runs against unallocated arrays.
    ''' </summary>
    Public Sub GetStructureKikiKansetu(ByRef lSetubiIndex As Integer, ByRef lKikiIndex As Integer, ByRef sCode() As String, ByRef sCodeSI() As String, ByRef cKikiHosei As Decimal, ByRef cQuantA() As Decimal, ByRef cQuantB() As Decimal, ByRef cQuantSIA() As Decimal, ByRef cQuantSIB() As Decimal)
        On Error Resume Next

        ' クラス設定
        lSetubiIndex = mudtKiki.lSetubiIndex
        lKikiIndex = mudtKiki.lKikiIndex
        cKikiHosei = mudtKiki.cKikiHosei

        If mudtKiki.bInit = False Then
            ReDim mudtKiki.sCode(0)
            ReDim mudtKiki.cQuantA(0)
            ReDim mudtKiki.cQuantB(0)
            ReDim mudtKiki.sCodeSI(0)
            ReDim mudtKiki.cQuantSIA(0)
            ReDim mudtKiki.cQuantSIB(0)
            mudtKiki.bInit = True
        End If

        ' The quantity arrays are sized from sCode's length, on the rule that codes and quantities
        ' are parallel arrays.
        ReDim sCode(mudtKiki.sCode.Length - 1)
        ReDim cQuantA(mudtKiki.sCode.Length - 1)
        ReDim cQuantB(mudtKiki.sCode.Length - 1)

        Dim iCnt As Integer
        For iCnt = 0 To mudtKiki.sCode.Length - 1
            sCode(iCnt) = mudtKiki.sCode(iCnt)
            cQuantA(iCnt) = mudtKiki.cQuantA(iCnt)
            cQuantB(iCnt) = mudtKiki.cQuantB(iCnt)
        Next

        ' The SI arrays are resized from sCodeSI's length, independently of the main code arrays.
        ReDim sCodeSI(mudtKiki.sCodeSI.Length - 1)
        ReDim cQuantSIA(mudtKiki.sCodeSI.Length - 1)
        ReDim cQuantSIB(mudtKiki.sCodeSI.Length - 1)

        For iCnt = 0 To mudtKiki.sCodeSI.Length - 1
            sCodeSI(iCnt) = mudtKiki.sCodeSI(iCnt)
            cQuantSIA(iCnt) = mudtKiki.cQuantSIA(iCnt)
            cQuantSIB(iCnt) = mudtKiki.cQuantSIB(iCnt)
        Next

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

#End Region

#Region "採掘の加算項目"
    ''直接工事費処理
    Private Sub SetGridRituIME(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        ' Turns the input method off for the whole grid, so typed characters go in directly.
        On Error Resume Next

        gridTarget.ImeMode = ImeMode.Off

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the current cell of gridTarget may be edited. A light focus rectangle marks
    ''' editable cells and none marks locked ones.
    ''' </summary>
    Private Sub SetGridRituAllowEditting(ByRef gridTarget As C1.Win.C1FlexGrid.C1FlexGrid)
        On Error Resume Next

        With gridTarget

            ' With no valid current row or column the method leaves AllowEditing as it was.
            If .Row < 0 Or .Row > .Rows.Count - 1 Then
                Exit Sub
            End If

            If .Col < 0 Or .Col > .Cols.Count - 1 Then
                Exit Sub
            End If

            ' In eKenchiku mode only GridRitu0's Total1 and Total2 can be edited, and only when
            ' the cell is not coloured gray, Level4 or the fixed-row colour. In every other grid
            ' only the Per column can be edited.
            Select Case meExpTemp
                Case GEnumExpCalcMode.eKenchiku
                    If gridTarget Is GridRitu0 Then
                        Select Case .Cols(.Col).Name
                            Case "Total1", "Total2"
                                ' Colours are compared as OLE integers. Level4 is used without
                                ' conversion, so it is compared as it is stored.
                                Select Case System.Drawing.ColorTranslator.ToOle(.GetCellRange(.Row, .Col).StyleDisplay.BackColor)
                                    Case System.Drawing.ColorTranslator.ToOle(gtColorValue.Grid.Gray), gtColorValue.Kousyumei.Level4, System.Drawing.ColorTranslator.ToOle(.Styles.Fixed.BackColor)
                                        .AllowEditing = False
                                        .FocusRect = FocusRectEnum.None
                                    Case Else
                                        .AllowEditing = True
                                        .FocusRect = FocusRectEnum.Light
                                End Select
                            Case Else
                                .AllowEditing = False
                                .FocusRect = FocusRectEnum.None
                        End Select
                    Else
                        Select Case .Cols(.Col).Name
                            Case "Per"
                                .AllowEditing = True
                                .FocusRect = FocusRectEnum.Light
                            Case Else
                                .AllowEditing = False
                                .FocusRect = FocusRectEnum.None
                        End Select
                    End If
                Case Else
                    Select Case .Cols(.Col).Name
                        Case "Per"
                            ' In other modes the Per column is editable except in rows with Mdl
                            ' 52. Those rows are editable in eMinkan and eSuidouSai modes, and
                            ' otherwise only while CheckImageUp is checked. A null Mdl counts as 0
                            ' and stays editable.
                            Select Case ThatsNullInt(.Item(.Row, "Mdl"))
                                Case 52
                                    Select Case meExpTemp
                                        Case GEnumExpCalcMode.eMinkan, GEnumExpCalcMode.eSuidouSai
                                            .AllowEditing = True
                                            .FocusRect = FocusRectEnum.Light
                                        Case Else
                                            Select Case CheckImageUp.CheckState
                                                Case CheckState.Checked
                                                    .AllowEditing = True
                                                    .FocusRect = FocusRectEnum.Light
                                                Case Else
                                                    .AllowEditing = False
                                                    .FocusRect = FocusRectEnum.None
                                            End Select
                                    End Select
                                Case Else
                                    .AllowEditing = True
                                    .FocusRect = FocusRectEnum.Light
                            End Select
                        Case Else
                            .AllowEditing = False
                            .FocusRect = FocusRectEnum.None
                    End Select
            End Select

        End With

        If Err.Number Then
            Err.Clear()
        End If

    End Sub

    ''直接工事費処理 end
#End Region

#Region "直接工事費"
    ''直接工事費取得
    Private Sub SetGridKenchikuPrice()
        ' Walks the gclsDataPublic records matched by FindFirst(100, 400, 0). Ids 100, 300 and 400
        ' are mapped to grid rows through GetGridRowTyokusetuK indexes 0, 2 and 3, and each value
        ' is written into Total1.
        On Error Resume Next

        With GridRitu0
            Dim lRow As Integer
            gclsDataPublic.FindFirst(100, 400, 0)

            Do Until gclsDataPublic.NoMatch
                Select Case gclsDataPublic.Id
                    Case 100
                        lRow = GetGridRowTyokusetuK(0)
                    Case 300
                        lRow = GetGridRowTyokusetuK(2)
                    Case 400
                        lRow = GetGridRowTyokusetuK(3)
                    Case Else
                        ' Any other Id gets -1, so the write below skips it.
                        lRow = -1
                End Select

                ' Row 0 and -1 are never written. Only rows 1 and above receive values.
                If lRow > 0 Then
                    .Item(lRow, "Total1") = gclsDataPublic.LclStr1
                    ' The user data is set from the cell text read back after the assignment, so
                    ' it matches what the grid shows.
                    Call SetGridUserData(GridRitu0, lRow, .Cols("Total1").Index, ThatsNull(.Item(lRow, .Cols("Total1").Index)))
                End If

                gclsDataPublic.FindNext(100, 400)
            Loop
        End With

        ' Unlike the other methods, an error here is reported with its number and description.
        ' Because execution resumes after each failure, Err holds the most recent error raised in
        ' the loop.
        If Err.Number Then
            MsgBox("直接工事費の取得に失敗しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, , "エラーメッセージ")
            Err.Clear()
        End If
    End Sub
#End Region

End Class
