''' <summary>
''' A dialog that rewrites one price column in bulk. On the rate tab it multiplies a source column
''' by a percentage; on the other tab it takes the higher, lower or average of two source columns.
''' Each result is then rounded by a rule chosen per price band. Load fills the combo boxes, lays
''' out the target checkboxes and either snapshots or restores the last settings. cmdOK_Click gets
''' SELECT statements from MakeSql (or one package statement), recomputes each row with the price
''' helpers and writes changed values back through gclsDbCri. mbUpdating and the mlBackup fields are
''' the state shared across these steps and across later showings of the same instance.
''' </summary>
Friend Class dlgUniformly
#Region "メンバー変数"
	''' <summary>
	''' False until the first Load of this instance. That first Load snapshots the default control
	''' values with SaveControlData, and every later Load restores the snapshot with LoadControlData
	''' instead.
	''' </summary>
	Private mbLoaded As Boolean
	''' <summary>
	''' Set True while cmdOK_Click runs its database work and reset just before the form closes.
	''' FormClosing refuses user-initiated closes while it is True, because DoEvents inside the
	''' update loop keeps the window responsive.
	''' </summary>
	Private mbUpdating As Boolean
	Private mlBackupCboAve As Integer '最後に選択されていた比較タイプ
	''' <summary>
	''' Six entries, one per rounding band, in the same order as cboKeta: index 0 is for prices of
	''' 100000 and up, and index 5 is for prices below 10.
	''' </summary>
	Private mlBackupCboKeta(5) As Integer '前回buttonOKが押された時に設定されていた桁数
	Private msBackupCboRate As String '前回buttonOKが押された時に設定されていた掛け率
	Private mlBackupCboRound(5) As Integer '前回buttonOKが押された時に設定されていた丸め方法
	''' <summary>
	''' Three entries matching cboSource. Index 0 is the rate-tab source; indexes 1 and 2 are the
	''' two compared sources.
	''' </summary>
	Private mlBackupCboSource(2) As Integer '前回buttonOKが押された時に選択されていた参考単価
	''' <summary>
	''' Two entries matching cboTarget. Index 0 is the rate-tab target; index 1 is the target for
	''' the comparison tab.
	''' </summary>
	Private mlBackupCboTarget(1) As Integer '前回buttonOKが押された時に選択されていた対象単価
	Private mlBackupChkFilter(2) As Integer '前回buttonOKが押された際の「条件」の各チェックボックスの状態
	''' <summary>
	''' Nine CheckState values, in the fixed checkbox order used by every Choose call in this class
	''' (Roumu first, WoodKensetu last).
	''' </summary>
	Private mlBackupChkTarget(8) As Integer '前回buttonOKが押された際の「対象」の各チェックボックスの状態
	Private mlBackupChkZero As Integer '前回buttonOKが押された際の「０円の単価１のみ掛け率設定」チェックボックスの状態
	Private mlBackupOpt As Integer '前回buttonOKが押された時に選択されていた「対象」項目
#End Region

#Region "プロパティ"
	''' <summary>
	''' Backing field read directly by Load and cmdOK_Click. It must be set before the form loads,
	''' because ePack switches the whole layout and the package SQL path.
	''' </summary>
	Private meCriKind As genumCriKind
	Friend Property CriKind As genumCriKind
		Get
			On Error Resume Next
			CriKind = meCriKind
			If Err.Number <> 0 Then Err.Clear()
		End Get
		Set(value As genumCriKind)
			On Error Resume Next
			meCriKind = value
			If Err.Number <> 0 Then Err.Clear()
		End Set
	End Property
#End Region

#Region "正規表現処理"
	''' <summary>
	''' Control arrays filled from the designer controls in Load. SaveControlData, LoadControlData
	''' and cmdOK_Click index them, so Load must run before any of them.
	''' </summary>
	Private cboKeta(5) As ComboBox
	Private cboRound(5) As ComboBox
	Private cboSource(2) As ComboBox
	Private cboTarget(1) As ComboBox
#End Region

#Region "Form_Load"
	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		'
		Me.Close()
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Only user closes (window button, Alt+F4) are blocked during an update. Me.Close at the end
	''' of cmdOK_Click runs after mbUpdating is cleared, so it is not cancelled.
	''' </summary>
	Private Sub dlgUniformly_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		'
		If e.CloseReason = CloseReason.UserClosing AndAlso mbUpdating = True Then e.Cancel = True
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Runs in a fixed order: build the combo items, hide checkboxes that do not apply, reflow the
	''' checkboxes and shift the controls below them, label the category options, sync the tab
	''' panels, then snapshot or restore settings and refresh the OK button. Any error is swallowed
	''' and shown only in staff mode.
	''' </summary>
	Private Sub dlgUniformly_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		On Error Resume Next
		Dim lIndex As Integer
		Dim i As Integer
		Dim gridGroup(3) As C1.Win.C1FlexGrid.C1FlexGrid
		Dim ctl As Control

		'ヘルプの設定
		hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		' The help topic is located by the numeric id of eUniformly, passed to the help provider
		' as a keyword string.
		hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eUniformly).ToString)

		'作業変数
		gridGroup(0) = frmTop.gridGroup0
		gridGroup(1) = frmTop.gridGroup1
		gridGroup(2) = frmTop.gridGroup2
		gridGroup(3) = frmTop.gridGroup3


		'正規表現への値セット
		cboKeta(0) = _cboKeta_0
		cboKeta(1) = _cboKeta_1
		cboKeta(2) = _cboKeta_2
		cboKeta(3) = _cboKeta_3
		cboKeta(4) = _cboKeta_4
		cboKeta(5) = _cboKeta_5

		cboRound(0) = _cboRound_0
		cboRound(1) = _cboRound_1
		cboRound(2) = _cboRound_2
		cboRound(3) = _cboRound_3
		cboRound(4) = _cboRound_4
		cboRound(5) = _cboRound_5

		cboSource(0) = _cboSource_0
		cboSource(1) = _cboSource_1
		cboSource(2) = _cboSource_2

		cboTarget(0) = _cboTarget_0
		cboTarget(1) = _cboTarget_1

		'丸め部分の初期化
		For i = 0 To 5
			' Each band's digit combo lists powers of ten from 10^(5-i) down to 10^-3, so band 0
			' has nine items and band 5 has four. The padding right-aligns the integer part to six
			' characters, for example "100000" with no spaces and "    10" with four.
			With cboKeta(i)
				.Items.Clear()
				For lIndex = 5 - i To -3 Step -1
					If lIndex >= 0 Then
						.Items.Add(New String(" "c, 5 - lIndex) & (10 ^ lIndex))
					Else
						.Items.Add(New String(" "c, 5) & (10 ^ lIndex))
					End If
				Next lIndex
				' Count-3 is the 0.1 entry in every band. Band 0: nine items, index 6 gives lIndex
				' -1. Band 5: four items, index 1 gives lIndex -1. cmdOK_Click turns this into
				' rounding position 0, meaning whole units.
				.SelectedIndex = .Items.Count - 3
			End With

			With cboRound(i)
				.Items.Clear()
				.Items.Add("切り上げる")
				.Items.Add("四捨五入する")
				.Items.Add("切り捨てる")
				' Index 2 is round-down. cmdOK_Click reads the index as 0 = round up, 1 = round
				' half up, 2 = round down.
				.SelectedIndex = 2
			End With
		Next i

		'参照・対象項目
		_cboSource_0.Items.Clear()
		_cboSource_1.Items.Clear()
		_cboSource_2.Items.Clear()
		_cboTarget_0.Items.Clear()
		_cboTarget_1.Items.Clear()
		' Ten price names go into every source and target combo. The selected index plus one
		' becomes the column name PriceN in MakeSql and cmdOK_Click, so index 0 means Price1.
		For i = 0 To 9
			_cboSource_0.Items.Add(gsPriceName(i))
			_cboSource_1.Items.Add(gsPriceName(i))
			_cboSource_2.Items.Add(gsPriceName(i))
			_cboTarget_0.Items.Add(gsPriceName(i))
			_cboTarget_1.Items.Add(gsPriceName(i))
		Next i
		_cboSource_0.SelectedIndex = 0 '基準単価
		_cboSource_1.SelectedIndex = 0
		_cboSource_2.SelectedIndex = 1 '建設物価
		_cboTarget_0.SelectedIndex = 1 '建設物価
		_cboTarget_1.SelectedIndex = 2 '積算資料
		' Each drop-down is sized to show all ten names without scrolling.
		_cboSource_0.DropDownHeight = _cboSource_0.ItemHeight * 10
		_cboSource_1.DropDownHeight = _cboSource_0.ItemHeight * 10
		_cboSource_2.DropDownHeight = _cboSource_0.ItemHeight * 10
		_cboTarget_0.DropDownHeight = _cboSource_0.ItemHeight * 10
		_cboTarget_1.DropDownHeight = _cboSource_0.ItemHeight * 10

		'掛け率
		For i = 150 To 50 Step -10
			cboRate.Items.Add(CStr(i))
		Next i
		cboRate.DropDownHeight = _cboSource_0.ItemHeight * cboRate.Items.Count
		cboRate.SelectedIndex = 5

		'比較タイプ
		cboAve.Items.Add("高い方")
		cboAve.Items.Add("安い方")
		cboAve.Items.Add("平均")
		' Index 0 is higher, 1 is lower and 2 is average. cmdOK_Click adds one to get lRound.
		cboAve.SelectedIndex = 2

		'ウインドウの位置を決定
		chkTargetRoumu.Tag = genumCriKind.eRoumu
		chkTargetSizaiSekisan.Tag = genumCriKind.eSizaiSekisan
		chkTargetSizaiKensetu.Tag = genumCriKind.eSizaiKensetu
		chkTargetKikai.Tag = genumCriKind.eKikai
		chkTargetOther.Tag = genumCriKind.eOther
		chkTargetExterior.Tag = genumCriKind.eExt
		chkTargetUser.Tag = genumCriKind.eUser
		chkTargetWoodSekisan.Tag = genumCriKind.eWood
		chkTargetWoodKensetu.Tag = genumCriKind.eWoodKensetu
		With chkTargetRoumu
			' Hidden checkboxes are also unchecked. Visibility alone does not clear Checked, and
			' both CheckOkEnabled and MakeSql read the check state.
			If geOyaType = genumOyaType.eDob Then
				'DOBシステムで工種編集中の場合、
				chkTargetExterior.Visible = False
				chkTargetWoodSekisan.Visible = False
				chkTargetWoodKensetu.Visible = False
				chkTargetExterior.CheckState = CheckState.Unchecked
				chkTargetWoodSekisan.CheckState = CheckState.Unchecked
				chkTargetWoodKensetu.CheckState = CheckState.Unchecked
			End If
			If gbExistExterior = False Then
				'エクステリア単価が存在していない場合、
				chkTargetExterior.Visible = False
				chkTargetExterior.CheckState = CheckState.Unchecked
			End If
			If gbExistCriKensetu = False Then
				'建設物価単価が存在していなければ、
				chkTargetSizaiSekisan.Text = "材料単価"
				chkTargetWoodSekisan.Text = "樹木単価"
				chkTargetSizaiKensetu.Visible = False
				chkTargetWoodKensetu.Visible = False
				chkTargetSizaiKensetu.CheckState = CheckState.Unchecked
				chkTargetWoodKensetu.CheckState = CheckState.Unchecked
			End If
			' In package mode every target checkbox is hidden, but their check state is kept.
			' lblTargetPac later takes the place of the first one.
			If meCriKind = genumCriKind.ePack Then
				chkTargetRoumu.Visible = False
				chkTargetSizaiSekisan.Visible = False
				chkTargetSizaiKensetu.Visible = False
				chkTargetKikai.Visible = False
				chkTargetOther.Visible = False
				chkTargetUser.Visible = False
				chkTargetExterior.Visible = False
				chkTargetWoodSekisan.Visible = False
				chkTargetWoodKensetu.Visible = False
			End If
			' Flows the visible checkboxes left to right from chkTargetRoumu's position, starting
			' on a row centred on _opt_0. A new row starts when the next box would pass
			' fraTarget.Width - 10. Gaps are 4 pixels across and 2 pixels down.
			Dim lLeft As Integer = .Left
			Dim lTop As Integer = _opt_0.Top + CInt((_opt_0.Height - .Height) / 2)
			For i = 1 To 9
				Dim chk As CheckBox = TryCast(Choose(i, chkTargetRoumu, chkTargetSizaiSekisan, chkTargetSizaiKensetu, chkTargetKikai, chkTargetOther, chkTargetExterior, chkTargetUser, chkTargetWoodSekisan, chkTargetWoodKensetu), CheckBox)
				If chk.Visible Then
					If lLeft + chk.Width + 4 > fraTarget.Width - 10 Then lLeft = .Left : lTop += .Height + 2
					chk.SetBounds(lLeft, lTop, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
					lLeft += chk.Width + 4
				End If
			Next i
			' lDif is how far the checkbox block grew or shrank against where _opt_1 sat. The
			' remaining option buttons, the frame, every control below it and the form height all
			' move by that amount.
			Dim lDif As Integer = lTop + .Height + 4 - _opt_1.Top
			_opt_1.Top = lTop + .Height + 4
			_opt_2.Top = _opt_1.Top + _opt_1.Height + 4
			_opt_3.Top = _opt_2.Top + _opt_1.Height + 4
			fraTarget.Height += lDif
			' Only controls outside fraTarget move. fraTarget itself is resized rather than moved,
			' and tabUniformly is moved separately below.
			For Each ctl In Me.Controls
				If ctl.Equals(fraTarget) = True Then Continue For
				If ctl.Equals(tabUniformly) = True Then Continue For
				If ctl.Container IsNot Nothing AndAlso ctl.Container.Equals(fraTarget) = True Then Continue For
				ctl.Top += lDif
			Next
			Me.Height += lDif : tabUniformly.Top += lDif
		End With

		'中・小分類選択に説明を加える
		With frmTop
			' Each category option shows the name from column 1 of the selected row in the
			' matching frmTop grid. If that grid has no valid selected row, the option is disabled
			' so lType can never point at a missing row.
			If .gridGroup1.Row >= 0 AndAlso .gridGroup1.Row < .gridGroup1.Rows.Count Then
				_opt_1.Text = "現在参照している大分類 (" & ThatsNull(.gridGroup1(.gridGroup1.Row, 1)) & ")"
			Else
				_opt_1.Enabled = False
				_opt_1.Text = "現在参照している大分類"
			End If
			If .gridGroup2.Row >= 0 AndAlso .gridGroup2.Row < .gridGroup2.Rows.Count Then
				_opt_2.Text = "現在参照している中分類 (" & ThatsNull(.gridGroup2(.gridGroup2.Row, 1)) & ")"
			Else
				_opt_2.Enabled = False
				_opt_2.Text = "現在参照している中分類"
			End If
			' The small-category option is offered only when the global geCriKind is one of these
			' five kinds. Its label reads column 3 of gridGroup3, not column 1.
			If geCriKind = genumCriKind.eSizaiSekisan OrElse geCriKind = genumCriKind.eSizaiKensetu OrElse geCriKind = genumCriKind.eKikai OrElse geCriKind = genumCriKind.eOther OrElse geCriKind = genumCriKind.eUser Then
				'小分類選択が許可されている画面の場合、
				_opt_3.Enabled = True
				If .gridGroup3.Row >= 0 AndAlso .gridGroup3.Row < .gridGroup3.Rows.Count Then
					_opt_3.Text = "現在参照している小分類 (" & ThatsNull(.gridGroup3(.gridGroup3.Row, 3)) & ")"
				Else
					_opt_3.Enabled = False
					_opt_3.Text = "現在参照している小分類"
				End If
			Else
				'小分類選択が許可されていない場合、
				_opt_3.Enabled = False
				_opt_3.Text = "現在参照している小分類"
			End If
		End With

		' Called directly so fra0/fra1 visibility and the help text match the initially selected
		' tab before the user clicks anything.
		tabUniformly_Click(tabUniformly, New System.EventArgs)

		' Package mode neither snapshots nor restores settings, so the mlBackup values only ever
		' describe the non-package layout.
		If meCriKind <> genumCriKind.ePack Then
			If mbLoaded = True Then
				LoadControlData()
			Else
				SaveControlData()
				mbLoaded = True
			End If
			CheckOkEnabled()
		Else
			'パッケージの場合はレイアウトが変わります
			lblTargetPac.Left = chkTargetRoumu.Left
			lblTargetPac.Top = chkTargetRoumu.Top
			lblTargetPac.Visible = True

			_opt_1.Enabled = False
			_opt_2.Enabled = False
			_opt_3.Enabled = False
			_chkFilter_0.Enabled = False
			_chkFilter_1.Enabled = False
			_chkFilter_2.Enabled = False

			_cboSource_0.Items.Clear()
			_cboSource_0.Items.Add("基準単価")
			_cboSource_0.Items.Add("建設物価(参考)")
			_cboSource_0.Items.Add("積算資料(参考)")
			_cboSource_0.SelectedIndex = 0

			_cboSource_1.Items.Clear()
			_cboSource_1.Items.Add("基準単価")
			_cboSource_1.Items.Add("建設物価(参考)")
			_cboSource_1.Items.Add("積算資料(参考)")
			_cboSource_1.SelectedIndex = 0

			_cboSource_2.Items.Clear()
			_cboSource_2.Items.Add("基準単価")
			_cboSource_2.Items.Add("建設物価(参考)")
			_cboSource_2.Items.Add("積算資料(参考)")
			_cboSource_2.SelectedIndex = 0

			_cboTarget_0.Items.Clear()
			_cboTarget_0.Items.Add("基準単価")
			_cboTarget_0.Items.Add("建設物価(参考)")
			_cboTarget_0.Items.Add("積算資料(参考)")
			_cboTarget_0.SelectedIndex = 0

			_cboTarget_1.Items.Clear()
			_cboTarget_1.Items.Add("基準単価")
			_cboTarget_1.Items.Add("建設物価(参考)")
			_cboTarget_1.Items.Add("積算資料(参考)")
			_cboTarget_1.SelectedIndex = 0

			CheckOkEnabled()
		End If

		'
		System.Windows.Forms.Cursor.Current = Cursors.Default
		'
		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Form_Load")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Rebuilds the explanatory label and the chkZero caption from the current combo texts. Tab Tag
	''' "1" is the rate tab; any other tag gives the comparison wording chosen by cboAve (1 = lower,
	''' 2 = average, anything else = higher).
	''' </summary>
	Private Sub GetExplainWord()
		On Error Resume Next
		Select Case ThatsNull(tabUniformly.SelectedTab.Tag)
			Case "1"
				lblHelp.Text = "参考単価の何％で対象単価をコピーしますか？"
				chkZero.Text = "「" & _cboTarget_0.Text & "」の価格が０円の場合にコピーする"
            Case Else
                ' The higher and lower wordings also state that when one price is 0 the other one
                ' is copied. GetLowerPrice does this explicitly by treating values of 0 or less as
                ' absent.
                Select Case cboAve.SelectedIndex
                    Case 1
                        lblHelp.Text = _cboSource_1.Text & "と" & _cboSource_2.Text & "を比較し、安い方の価格を" & _cboTarget_1.Text & "にコピーします" & vbCrLf & "片方が０円の場合は、もう片方の価格をコピーします"
                    Case 2
                        lblHelp.Text = _cboSource_1.Text & "と" & _cboSource_2.Text & "の平均価格を" & _cboTarget_1.Text & "にコピーします"
                    Case Else
                        lblHelp.Text = _cboSource_1.Text & "と" & _cboSource_2.Text & "を比較し、高い方の価格を" & _cboTarget_1.Text & "にコピーします" & vbCrLf & "片方が０円の場合は、もう片方の価格をコピーします"
                End Select
                chkZero.Text = "「" & _cboTarget_1.Text & "」の価格が０円の場合にコピーする"
        End Select
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub cboAve_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAve.SelectedIndexChanged
		On Error Resume Next
		'
		GetExplainWord()
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub cboSource_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _cboSource_0.SelectedIndexChanged, _cboSource_1.SelectedIndexChanged, _cboSource_2.SelectedIndexChanged
		On Error Resume Next
		'
		GetExplainWord()
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub cboTarget_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _cboTarget_0.SelectedIndexChanged, _cboTarget_1.SelectedIndexChanged
		On Error Resume Next
		'
		GetExplainWord()
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Enables OK only when both conditions hold. If _opt_0 (multiple kinds) is selected, at least
	''' one target checkbox must be checked; the other options need none. In every case at least one
	''' filter checkbox must be checked, since bOK2 starts False.
	''' </summary>
	Private Sub CheckOkEnabled()
		On Error Resume Next
		On Error Resume Next
		'
		Dim bOK1, bOK2 As Boolean
		If _opt_0.Checked = True Then
			bOK1 = chkTargetRoumu.Checked OrElse chkTargetSizaiSekisan.Checked OrElse chkTargetSizaiKensetu.Checked OrElse chkTargetKikai.Checked OrElse chkTargetOther.Checked OrElse chkTargetExterior.Checked OrElse chkTargetUser.Checked OrElse chkTargetWoodSekisan.Checked OrElse chkTargetWoodKensetu.Checked
		Else
			bOK1 = True
		End If
		bOK2 = bOK2 Or _chkFilter_0.CheckState = CheckState.Checked Or _chkFilter_1.CheckState = CheckState.Checked Or _chkFilter_2.CheckState = CheckState.Checked
        cmdOK.Enabled = bOK1 And bOK2
        '
        If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub chkFilter_CheckStateChanged(sender As Object, e As EventArgs) Handles _chkFilter_0.CheckStateChanged, _chkFilter_1.CheckStateChanged, _chkFilter_2.CheckStateChanged
		On Error Resume Next
		'
		CheckOkEnabled()
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	Private Sub chkTarget_CheckStateChanged(sender As Object, e As EventArgs) Handles chkTargetExterior.CheckStateChanged, chkTargetUser.CheckStateChanged, chkTargetRoumu.CheckStateChanged, chkTargetWoodSekisan.CheckStateChanged, chkTargetSizaiSekisan.CheckStateChanged, chkTargetSizaiKensetu.CheckStateChanged, chkTargetWoodKensetu.CheckStateChanged, chkTargetKikai.CheckStateChanged, chkTargetOther.CheckStateChanged
		On Error Resume Next
		'
		CheckOkEnabled()
		'
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Fills two parallel arrays, one SELECT and its table per entry, starting at index 1; index 0
	''' stays unused. Each SELECT returns Code, source 1, source 2 and target in that order. On the
	''' rate tab source 2 repeats source 1, so cmdOK_Click can read the same column names either
	''' way.
	''' </summary>
	Private Sub MakeSql(ByRef sSql() As String, ByRef sTargetTable() As String)
		On Error Resume Next
		Dim i As Integer
		Dim n As Integer
		Dim sCommand As String = ""
		Dim lType As Integer
		Dim sCodeFilter As String = ""
		Dim lLevel As Integer
		Dim m As Integer
		Dim sSource2 As String = ""
		Dim sSource1 As String = ""
		Dim sTarget As String = ""
		Dim gridGroup(3) As C1.Win.C1FlexGrid.C1FlexGrid
		Dim crs As DataTable

		'作業変数
		gridGroup(0) = frmTop.gridGroup0
		gridGroup(1) = frmTop.gridGroup1
		gridGroup(2) = frmTop.gridGroup2
		gridGroup(3) = frmTop.gridGroup3

		'初期化
		ReDim sSql(0), sTargetTable(0)

		'対象レベル
		If _opt_0.Checked = True Then lType = 0 '複数
		If _opt_1.Checked = True Then lType = 1 '大分類
		If _opt_2.Checked = True Then lType = 2 '中分類
		If _opt_3.Checked = True Then lType = 3 '小分類

		'対象項目
		Select Case ThatsNull(tabUniformly.SelectedTab.Tag)
			Case "1"
				'掛け率ならば、
				sSource1 = "Price" & CStr(_cboSource_0.SelectedIndex + 1)
				sSource2 = sSource1
				sTarget = "Price" & CStr(_cboTarget_0.SelectedIndex + 1)
			Case Else
				'「その他」ならば、
				sSource1 = "Price" & CStr(_cboSource_1.SelectedIndex + 1)
				sSource2 = "Price" & CStr(_cboSource_2.SelectedIndex + 1)
				sTarget = "Price" & CStr(_cboTarget_1.SelectedIndex + 1)
		End Select

		'条件
		sCodeFilter = ""
		' Each checked filter adds " OR" terms, and the leading " OR " is then cut off. With
		' filters 0 and 2 checked the list is " OR LEN(Code)=10 OR LEN(Code)=15 OR LEN(Code)=12",
		' which becomes " AND (LEN(Code)=10 OR LEN(Code)=15 OR LEN(Code)=12)".
		If _chkFilter_0.Checked = True OrElse _chkFilter_1.Checked = True OrElse _chkFilter_2.Checked = True Then
			'単価種類選択があったならば、
			For i = 0 To 2
				With TryCast(Choose(i + 1, _chkFilter_0, _chkFilter_1, _chkFilter_2), CheckBox)
					If .Checked = True Then
						If i = 0 Then
							sCodeFilter &= " OR LEN(Code)=10 OR LEN(Code)=15"
						Else
							sCodeFilter &= " OR LEN(Code)=1" & CStr(i)
						End If
					End If
				End With
			Next i
			sCodeFilter = " AND (" & sCodeFilter.Substring(4, sCodeFilter.Length - 4) & ")"
		End If
		'対象項目毎にSQL作成
		If lType = 0 Then
			'選択対象が複数の場合、
			For i = 1 To 9
				' Each checked kind adds one statement. The Cri and Woody kinds keep codes of
				' length 13 or less, while the Cri_KB and Woody_KB kinds keep length 15. The kinds
				' differ by ranges on the leading code characters, compared as strings.
				With TryCast(Choose(i, chkTargetRoumu, chkTargetSizaiSekisan, chkTargetSizaiKensetu, chkTargetKikai, chkTargetOther, chkTargetExterior, chkTargetUser, chkTargetWoodSekisan, chkTargetWoodKensetu), CheckBox)
					If .CheckState = CheckState.Checked Then
						n += 1 : ReDim Preserve sSql(n), sTargetTable(n)
						Select Case ThatsNullNum(.Tag)
							Case genumCriKind.eRoumu '労務単価
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri "
								sSql(n) &= "WHERE LEFT([Code],2)='81' "
								sSql(n) &= "  AND LEN([Code])<=13 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri"
							Case genumCriKind.eSizaiSekisan '材料単価 - 積算資料
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri "
								sSql(n) &= "WHERE ((LEFT([Code], 4)>='0001' AND LEFT([Code], 4)<'8100') OR LEFT([Code], 2)='85' OR LEFT([Code], 2)='87' OR (LEFT([Code], 4)>='8900' AND LEFT([Code], 4)<'9700')) "
								sSql(n) &= "  AND LEN([Code])<=13 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri"
							Case genumCriKind.eSizaiKensetu '材料単価 - 建設物価
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri_KB "
								sSql(n) &= "WHERE ((LEFT([Code], 4)>='0001' AND LEFT([Code], 4)<'8100') OR LEFT([Code], 2)='85' OR LEFT([Code], 2)='87' OR (LEFT([Code], 4)>='8900' AND LEFT([Code], 4)<'9700')) "
								sSql(n) &= "  AND LEN([Code])=15 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri_KB"
							Case genumCriKind.eKikai '機械損料
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri "
								sSql(n) &= "WHERE ((LEFT([Code], 4)>='8200' AND LEFT([Code], 4)<'8500') OR LEFT([Code], 2)='86' OR LEFT([Code], 2)='88')"
								sSql(n) &= "  AND LEN([Code])<=13 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri"
							Case genumCriKind.eOther 'その他
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri "
								sSql(n) &= "WHERE ((LEFT([Code], 4)>='9700' AND LEFT([Code], 4)<'9850') OR (LEFT([Code], 4)>='9900' AND LEFT([Code], 4)<'9950') OR LEFT([Code], 4)>='9990') "
								sSql(n) &= "  AND LEN([Code])<=13 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri"
							Case genumCriKind.eExt 'エクステリア
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri "
								sSql(n) &= "WHERE LEFT([Code], 4) >= '9950' AND LEFT([Code], 4) < '9960' "
								sSql(n) &= "  AND LEN([Code])<=13 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri"
							Case genumCriKind.eUser 'ユーザー設定品
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Cri "
								sSql(n) &= "WHERE LEFT([Code], 4) >= '9850' AND LEFT([Code], 4) < '9900' "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Cri"
							Case genumCriKind.eWood '樹木(積算資料)
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Woody "
								sSql(n) &= "WHERE LEN([Code])<=13 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Woody"
							Case genumCriKind.eWoodKensetu '樹木(建設物価)
								sSql(n) = ""
								sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
								sSql(n) &= "FROM Woody_KB "
								sSql(n) &= "WHERE LEN([Code])=15 "
								sSql(n) &= sCodeFilter
								sTargetTable(n) = "Woody_KB"
						End Select
					End If
				End With
			Next i
        Else
            '選択レベルが単一の場合、
            Select Case geCriKind
                ' Wood kinds give a single statement. It matches the first four code characters
                ' against the selected row's column 0 in the grid for lType; at the medium level
                ' it also matches cName to column 1 of gridGroup2, with quotes doubled.
                Case genumCriKind.eWood, genumCriKind.eWoodKensetu '樹木(積算資料 or 建設物価) -> 中分類
                    n += 1 : ReDim Preserve sSql(n), sTargetTable(n)
                    '作成済みの単価データの大分類コードを取得
                    lLevel = ThatsNullInt(gridGroup(lType)(gridGroup(lType).Row, 0))
                    '
                    sSql(n) = ""
                    sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
                    If geCriKind <> genumCriKind.eWoodKensetu Then
                        sSql(n) &= "FROM Woody "
                        sTargetTable(n) = "Woody"
                    Else
                        sSql(n) &= "FROM Woody_KB "
                        sTargetTable(n) = "Woody_KB"
                    End If
                    sSql(n) &= "WHERE LEFT([Code], 4)='" & lLevel & "'"
                    If lType = 2 Then
                        sSql(n) &= " AND cName='" & Replace(ThatsNull(gridGroup(2)(gridGroup(2).Row, 1)), "'", "''") & "'"
                    End If
                    sSql(n) &= sCodeFilter
                Case Else '上記以外
                    '呼ばれている選択対象に従ってレベルを変化させる
                    lLevel = ThatsNullInt(gridGroup(lType)(gridGroup(lType).Row, 0))
                    Select Case lType
                        Case 1 '作成済みの単価データの中分類コードを取得
                            m = CInt(Int(lLevel / 10000 + 1)) * 10000
                        Case 2 '作成済みの単価データの小分類コードを取得
                            m = CInt(Int(lLevel / 100 + 1)) * 100
                        Case 3 '指定の小分類コードを取得
                            m = lLevel + 1
                    End Select
                    sCommand = ""
                    sCommand &= "SELECT [StrtCode],EndCode "
                    If geCriKind <> genumCriKind.eSizaiKensetu Then
                        sCommand &= "FROM Cri_Ind "
                    Else
                        sCommand &= "FROM Cri_IndKB "
                    End If
                    ' Every index row whose ID is in [lLevel, m) supplies a StrtCode/EndCode pair.
                    ' Each pair becomes its own SELECT over the code range [StrtCode, EndCode), so
                    ' one category can produce many statements.
                    sCommand &= "WHERE ID>=" & lLevel & " AND ID<" & m
                    crs = gclsDbCri.DataTable(sCommand)
                    'Try
                        If crs IsNot Nothing AndAlso crs.Rows.Count > 0 Then
                            For i = 0 To crs.Rows.Count - 1
                                n += 1 : ReDim Preserve sSql(n), sTargetTable(n)
                                sSql(n) = ""
                                sSql(n) &= "SELECT Code," & sSource1 & "," & sSource2 & "," & sTarget & " "
                                If geCriKind <> genumCriKind.eSizaiKensetu Then
                                    sSql(n) &= "FROM Cri "
                                    sTargetTable(n) = "Cri"
                                Else
                                    sSql(n) &= "FROM Cri_KB "
                                    sTargetTable(n) = "Cri_KB"
                                End If
                                sSql(n) &= "WHERE [Code]>='" & Replace(ThatsNull(crs.Rows(i)("StrtCode")), "'", "''") & "' AND [Code]<'" & Replace(ThatsNull(crs.Rows(i)("EndCode")), "'", "''") & "'"
                                sSql(n) &= sCodeFilter
                            Next i
                        End If
                    'Finally
                        If crs IsNot Nothing Then crs.Dispose()
                    'End Try
            End Select
        End If
        '
        If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Validates, locks the UI, builds the statements, and on the rate tab runs a set-based SQL
	''' update and rounding pass. It then re-reads every statement's rows, recomputes each price in
	''' Decimal, rounds it by band, and updates only rows whose target differs. Finally it saves the
	''' settings, flags the data as needing a save, refreshes frmTop and closes.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		'
		Dim i As Integer
		Dim sSql() As String
		Dim sTargetTable() As String
		Dim sTargetTableWithoutTop() As String
		Dim n As Integer
		Dim sErrDesc As String = ""
		Dim lKind As Integer
		Dim sSource1 As String = ""
		Dim sSource2 As String = ""
		Dim sTarget As String = ""
		Dim lRound As Integer
		Dim dRate As Decimal
		Dim sCommand As String = ""
		Dim sZero As String
		Dim lPrevious As Integer
		Dim dPrice As Decimal
		On Error Resume Next
		Dim tnd As DateTime = Now
		Dim lItem As Integer
		Dim lRoundSpot(5) As Integer
		Dim lRoundType(5) As Integer
		Dim lRoundSpot2 As Integer
		Dim lRoundType2 As Integer
		Dim ctlArea As Control
		Dim ctl As Control
		Dim sZero2 As String = ""
		Dim nLoopMax As Integer
		Dim cr As DataTable
		Dim j As Integer
		Dim k As Integer
		Dim dOld As Decimal
		Dim nDecimalBeem As Integer
		Dim nDecimalBeem2 As Integer
		Dim lDone As Integer

		'エラーが無いか確かめる
		lKind = ThatsNullInt(tabUniformly.SelectedTab.Tag.ToString) 'タブの種類
		' Only the rate tab is validated; on the comparison tab the rate text is not checked
		' before it is converted.
		If lKind = 1 Then
			sErrDesc = CheckInputError()
			If Len(sErrDesc) > 0 Then
				MsgBox(sErrDesc, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "入力エラー")
				Exit Sub
			End If
		End If

		'動作中は操作不能に
		For i = 1 To 2
			For Each ctlArea In CType(Choose(i, fra0, fra1), Panel).Controls
				If TypeOf ctlArea Is TextBox OrElse TypeOf ctlArea Is ComboBox OrElse TypeOf ctlArea Is CheckBox OrElse TypeOf ctlArea Is RadioButton Then ctlArea.Enabled = False
			Next
		Next i
		For i = 1 To 3
			For Each ctl In CType(Choose(i, fraFilter, fraMarume, fraTarget), GroupBox).Controls
				If TypeOf ctl Is TextBox OrElse TypeOf ctl Is ComboBox OrElse TypeOf ctl Is CheckBox OrElse TypeOf ctl Is RadioButton Then ctl.Enabled = False
			Next
		Next i
		tabUniformly.Enabled = False
		cmdOK.Enabled = False
		cmdCancel.Enabled = False
		mbUpdating = True
		Me.Cursor = Cursors.WaitCursor
		lblHelp.Text = "しばらくお待ちください..."
		lblHelp.Refresh()

		'パラメータ取得
		lRound = cboAve.SelectedIndex + 1
		' The rate text is a percentage, so "80" gives 0.8 and "100" gives 1.
		dRate = CDbl(cboRate.Text) / 100

		If meCriKind <> genumCriKind.ePack Then
			'この場合、Cri,Cri_IND,Cri_KB,Cri_IndKB,Woody,Woody_KB,Cri_PackageDetail
			Select Case lKind
				Case 1 '掛け率
					sSource1 = "Price" & CStr(_cboSource_0.SelectedIndex + 1)
					sTarget = "Price" & CStr(_cboTarget_0.SelectedIndex + 1)
				Case 2 'その他
					sSource1 = "Price" & CStr(_cboSource_1.SelectedIndex + 1)
					sSource2 = "Price" & CStr(_cboSource_2.SelectedIndex + 1)
					sTarget = "Price" & CStr(_cboTarget_1.SelectedIndex + 1)
			End Select
			'
			ReDim sSql(0), sTargetTable(0)
			MakeSql(sSql, sTargetTable)
			' Keeps each statement's text from "WHERE " onward so the rate-tab UPDATEs can reuse
			' the same row restriction. For example, "SELECT Code,Price1,Price1,Price2 FROM Cri
			' WHERE LEFT([Code],2)='81' ..." keeps "WHERE LEFT([Code],2)='81' ...".
			ReDim sTargetTableWithoutTop(sSql.GetUpperBound(0))
			For i = 1 To sSql.GetUpperBound(0)
				sTargetTableWithoutTop(i) = sSql(i).Substring(sSql(i).IndexOf("WHERE "))
			Next i
		Else
			'この場合、Package_Item,Cri_PECustom,Cri_PackageStand
			If lKind = 1 Then
				Select Case _cboSource_0.SelectedIndex
					Case 0
						sSource1 = "Price"
					Case 1
						sSource1 = "PriceKen"
					Case 2
						sSource1 = "PriceKei"
				End Select
				Select Case _cboTarget_0.SelectedIndex
					Case 0
						sTarget = "Price"
					Case 1
						sTarget = "PriceKen"
					Case 2
						sTarget = "PriceKei"
				End Select
				ReDim sSql(1)
				' PStandCode is aliased to Code so the row loop can read "Code" the same way as in
				' the other tables. The UPDATE further down switches back to PStandCode in its
				' WHERE clause.
				sSql(1) = "SELECT PStandCode AS Code," & sSource1 & "," & sTarget & " FROM Cri_PackageStand"
				ReDim sTargetTable(1)
				sTargetTable(1) = "Cri_PackageStand"
				ReDim sTargetTableWithoutTop(1)
				sTargetTableWithoutTop(1) = ""
			Else
				Select Case _cboSource_1.SelectedIndex
					Case 0
						sSource1 = "Price"
					Case 1
						sSource1 = "PriceKen"
					Case 2
						sSource1 = "PriceKei"
				End Select
				Select Case _cboSource_2.SelectedIndex
					Case 0
						sSource2 = "Price"
					Case 1
						sSource2 = "PriceKen"
					Case 2
						sSource2 = "PriceKei"
				End Select
				Select Case _cboTarget_1.SelectedIndex
					Case 0
						sTarget = "Price"
					Case 1
						sTarget = "PriceKen"
					Case 2
						sTarget = "PriceKei"
				End Select
				ReDim sSql(1)
				sSql(1) = "SELECT PStandCode AS Code," & sSource1 & "," & sSource2 & "," & sTarget & " FROM Cri_PackageStand"
				ReDim sTargetTable(1)
				sTargetTable(1) = "Cri_PackageStand"
				ReDim sTargetTableWithoutTop(1)
				sTargetTableWithoutTop(1) = ""
			End If
		End If

		'丸め定義を配列に格納する
		For lItem = 0 To 5
			' Turns the combo index into the power of ten the price is multiplied by before
			' truncation. For band i at index k the displayed value is 10^(5-i-k), and the spot is
			' k-6+i. The default 0.1 gives spot 0 (whole units), and choosing 10 gives spot -2, so
			' the price is rounded to hundreds.
			lRoundSpot(lItem) = cboKeta(lItem).SelectedIndex - 6 + lItem '切り上げ四捨五入する位置
			lRoundType(lItem) = cboRound(lItem).SelectedIndex '丸める型: 0=roundup 1=round 2=rounddown
		Next lItem

		' The rate tab first updates in SQL. It copies source times rate into the target and marks
		' those rows PriceDay='U'. It then rounds them band by band, and finally replaces the
		' marker with today's date. The marker must be set first, because the rounding statements
		' select rows only by PriceDay='U'.
		If lKind = 1 Then
			'掛け率設定ならば、
			sZero = ""
			If chkZero.Checked = True Then
				' When chkZero is checked, only rows whose target is 0 are overwritten.
				sZero = " AND [" & sTarget & "]=0 "
			End If
			'
			For i = 1 To UBound(sSql)
				gclsDbCri.Execute("UPDATE " & sTargetTable(i) & " SET [" & sTarget & "]=[" & sSource1 & "]* " & dRate.ToString & ",PriceDay='U' " & sTargetTableWithoutTop(i) & sZero)
				For lItem = 1 To 6
					' lItem 1 works on band 5 (values below 10) and lItem 6 on band 0 (values of
					' 100000 and up). The value ranges come from powers of ten on lItem, so each
					' pass's range matches its band.
					lRoundSpot2 = lRoundSpot(6 - lItem)
					lRoundType2 = lRoundType(6 - lItem)
					Dim sRoundLine As String
					Select Case lRoundType2
						Case 0 '切り上げ
							' Round-up adds 0.99999 before INT. With spot 0, 123.2 becomes
							' INT(124.19999) = 124, and an exact 123 stays 123. Round-half-up adds
							' 0.5 and round-down adds nothing.
							sRoundLine = "[" & sTarget & "]=INT(([" & sTarget & "]*(10^" & lRoundSpot2.ToString & "))+0.99999)*(10^" & (lRoundSpot2 * -1).ToString & ") "
						Case 1 '四捨五入
							sRoundLine = "[" & sTarget & "]=INT(([" & sTarget & "]*(10^" & lRoundSpot2.ToString & "))+0.5)*(10^" & (lRoundSpot2 * -1).ToString & ") "
						Case Else '切り捨て
							sRoundLine = "[" & sTarget & "]=INT(([" & sTarget & "]*(10^" & lRoundSpot2.ToString & "))+0.0)*(10^" & (lRoundSpot2 * -1).ToString & ") "
					End Select
					Dim sMoreCommand As String
					Dim sLessCommand As String
					Select Case lItem
						Case 1
							sMoreCommand = ""
							sLessCommand = " AND " & sTarget & "<" & (10 ^ lItem).ToString
						Case 6
							sMoreCommand = " AND " & sTarget & ">=" & (10 ^ (lItem - 1)).ToString
							sLessCommand = ""
						Case Else
							sMoreCommand = " AND " & sTarget & ">=" & (10 ^ (lItem - 1)).ToString
							sLessCommand = " AND " & sTarget & "<" & (10 ^ lItem).ToString
					End Select
					gclsDbCri.Execute("UPDATE " & sTargetTable(i) & " SET " & sRoundLine & " WHERE PriceDay='U' " & sMoreCommand & sLessCommand)
				Next lItem
				'PriceDayフィールドを更新
				gclsDbCri.Execute("UPDATE " & sTargetTable(i) & " SET PriceDay='" & Format(Now, "yyyy/MM/dd") & "' WHERE PriceDay='U';")
				lblHelp.Text = "しばらくお待ちください...  準備中 " & Int(i / UBound(sSql) * 100) & "%"
				lblHelp.Refresh()
			Next i
		End If

		'ここから前処理
		For n = 1 To UBound(sSql)
			k = 1
			cr = gclsDbCri.DataTable(sSql(n))
			'
			'Try
				If cr IsNot Nothing AndAlso cr.Rows.Count > 0 Then
					i = 0
					k = cr.Rows.Count
					nLoopMax = cr.Rows.Count - 1
					For j = 0 To nLoopMax
						' With chkZero checked, rows whose target is not 0 are skipped but still
						' counted for progress.
						If chkZero.Checked = False OrElse ThatsNullNum(cr.Rows(j)(sTarget)) = 0 Then
							'もし「0円の単価１のみ」がチェックされているなら0円の場合のみ処理
							'判別
							Select Case lKind
								Case 1 '掛け率更新ならば、
									dPrice = GetPerPrice(ThatsNullNum(cr.Rows(j)(sSource1)), dRate)
									If dRate = 1 Then
										lPrevious = 999
									Else
										lPrevious = GetDecimalBeam(ThatsNullNum(cr.Rows(j)(sSource1)))
										If ThatsNullNum(cr.Rows(j)(sSource1)) < 10 Then
											If lPrevious = 0 Then lPrevious = 1
										End If
									End If
								Case 2 'その他単価
									Select Case lRound
										Case 1
											' Comparison modes use lRound: 1 takes the higher of
											' the two sources, 2 the lower (where a 0 source is
											' ignored), and 3 the average.
											dPrice = GetHigherPrice(ThatsNullNum(cr.Rows(j)(sSource1)), ThatsNullNum(cr.Rows(j)(sSource2)))
											lPrevious = 999
										Case 2
											dPrice = GetLowerPrice(ThatsNullNum(cr.Rows(j)(sSource1)), ThatsNullNum(cr.Rows(j)(sSource2)))
											lPrevious = 999
										Case 3
											dPrice = GetAverage(ThatsNullNum(cr.Rows(j)(sSource1)), ThatsNullNum(cr.Rows(j)(sSource2)))
											If Not (ThatsNullNum(cr.Rows(j)(sSource1)) <> 0 AndAlso ThatsNullNum(cr.Rows(j)(sSource2)) <> 0) OrElse _
															(ThatsNullNum(cr.Rows(j)(sSource1)) = ThatsNullNum(cr.Rows(j)(sSource2))) = True Then
												lPrevious = 999
											Else
												nDecimalBeem = GetDecimalBeam(ThatsNullNum(cr.Rows(j)(sSource1)))
												nDecimalBeem2 = GetDecimalBeam(ThatsNullNum(cr.Rows(j)(sSource2)))
												If nDecimalBeem < nDecimalBeem2 Then
													lPrevious = nDecimalBeem2
												Else
													lPrevious = nDecimalBeem
												End If
												If dPrice < 10 And lPrevious = 0 Then lPrevious = 1
											End If
									End Select
							End Select
							'丸める処理
							dOld = dPrice
							If dOld >= 100000 Then
								'10万以上の丸め
								lRoundSpot2 = lRoundSpot(0)
								lRoundType2 = lRoundType(0)
							ElseIf dOld >= 10000 Then
								'1万以上10万未満の丸め
								lRoundSpot2 = lRoundSpot(1)
								lRoundType2 = lRoundType(1)
							ElseIf dOld >= 1000 Then
								'1千以上1万未満の丸め
								lRoundSpot2 = lRoundSpot(2)
								lRoundType2 = lRoundType(2)
							ElseIf dOld >= 100 Then
								'1百以上1千未満の丸め
								lRoundSpot2 = lRoundSpot(3)
								lRoundType2 = lRoundType(3)
							ElseIf dOld >= 10 Then
								'1拾以上1百未満の丸め
								lRoundSpot2 = lRoundSpot(4)
								lRoundType2 = lRoundType(4)
							Else
								'10円未満の単価
								lRoundSpot2 = lRoundSpot(5)
								lRoundType2 = lRoundType(5)
							End If
							'丸め型: 0=roundup 1=round 2=rounddown
							Select Case lRoundType2
								Case 0
									dPrice = GetRoundUp(dPrice, lRoundSpot2)
								Case 1
									dPrice = GetRound(dPrice, lRoundSpot2)
								Case Else
									dPrice = GetRoundDown(dPrice, lRoundSpot2)
							End Select
							'
							If ThatsNullNum(cr.Rows(j)(sTarget)) <> dPrice Then
								If meCriKind <> genumCriKind.ePack Then
									gclsDbCri.Execute("UPDATE " & sTargetTable(n) & " SET [" & sTarget & "]='" & dPrice.ToString & "' WHERE Code='" & Replace(ThatsNull(cr.Rows(j)("Code")), "'", "''") & "'")
								Else
									gclsDbCri.Execute("UPDATE " & sTargetTable(n) & " SET [" & sTarget & "]='" & dPrice.ToString & "' WHERE PStandCode='" & Replace(ThatsNull(cr.Rows(j)("Code")), "'", "''") & "'")
								End If
							End If
							'
						End If
						i += 1
						'
						If i Mod 100 = 0 AndAlso lDone <> CInt(Int(((n - 1) / UBound(sSql) + 1 / UBound(sSql) * i / k) * 100)) Then
							lDone = CInt(Int(((n - 1) / UBound(sSql) + 1 / UBound(sSql) * i / k) * 100))
							lblHelp.Text = "しばらくお待ちください... " & lDone & "%"
							lblHelp.Refresh()
							Me.Refresh()
							' DoEvents lets the window repaint and process input mid-loop. The
							' disabled controls and mbUpdating stop that input from changing or
							' closing the dialog.
							System.Windows.Forms.Application.DoEvents()
						End If
						'
					Next j
				End If
			'Finally
				If cr IsNot Nothing Then cr.Dispose()
			'End Try
			'
			lblHelp.Text = "しばらくお待ちください... " & Int(n / UBound(sSql) * 100) & "%"
			lblHelp.Refresh()
		Next n
		lblHelp.Text = "しばらくお待ちください... 100%"
		lblHelp.Refresh()

		'保存
		If meCriKind <> genumCriKind.ePack Then
			SaveControlData()
		End If

		'掛け率・その他の更新終了
		mbUpdating = False

		'
		gbNeedSave = True
		frmTop.RefreshList("", False)
		Me.Cursor = Cursors.Default
		Me.Close()
		'
		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "cmdOK_Click")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	''' <summary>
	''' Returns an empty string when the rate is acceptable, otherwise a message. On the rate tab
	''' the text must be numeric and within 0 to 1000: "abc" gets the numeric message, and "2000"
	''' gets the invalid-input message. Any runtime error jumps to L1, which also returns the
	''' invalid-input message.
	''' </summary>
	Private Function CheckInputError() As String
		On Error Resume Next
		On Error GoTo L1
		CheckInputError = ""
		Dim sErr As String
		Dim f As Single
		If ThatsNull(tabUniformly.SelectedTab.Tag) = "1" Then
			If IsNumeric(cboRate.Text) = False Then
				sErr = "掛け率には数値を入力してください"
			Else
				f = CSng(cboRate.Text)
				If f < 0 Or f > 1000 Then
					sErr = "掛け率の入力が不正です"
				End If
			End If
		End If
		'
		CheckInputError = sErr
		Exit Function
L1:
		If Err.Number <> 0 Then
			sErr = "掛け率の入力が不正です"
			Err.Clear()
		End If
		CheckInputError = sErr
		If Err.Number <> 0 Then Err.Clear()
	End Function
	Private Sub opt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _opt_0.CheckedChanged, _opt_1.CheckedChanged, _opt_2.CheckedChanged, _opt_3.CheckedChanged
		On Error Resume Next
		'
		Dim rdo As RadioButton = TryCast(sender, RadioButton)
		' CheckedChanged also fires on the button being unchecked, so only the newly checked one
		' acts. The target checkboxes are enabled only for _opt_0, and the OK state is then
		' re-evaluated.
		If rdo.Checked = True Then
			Dim i As Integer
			Dim bCheck As Boolean = True
			bCheck = (sender Is _opt_0)
			For i = 1 To 9
				Dim chk As CheckBox = TryCast(Choose(i, chkTargetRoumu, chkTargetSizaiSekisan, chkTargetSizaiKensetu, chkTargetKikai, chkTargetOther, chkTargetExterior, chkTargetUser, chkTargetWoodSekisan, chkTargetWoodKensetu), CheckBox)
				chk.Enabled = bCheck
			Next i
			CheckOkEnabled()
			'
			If Err.Number <> 0 Then Err.Clear()
		End If
	End Sub
	''' <summary>
	''' Tag "1" shows the rate panel fra0 and tag "2" shows the comparison panel fra1. The help text
	''' follows the newly visible combos.
	''' </summary>
	Private Sub tabUniformly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabUniformly.Click
		On Error Resume Next
		'
		fra0.Visible = ThatsNull(tabUniformly.SelectedTab.Tag) = "1"
		fra1.Visible = ThatsNull(tabUniformly.SelectedTab.Tag) = "2"
		GetExplainWord()
		'
		If Err.Number <> 0 Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "tabUniformly_Click")
			End If
			Err.Clear()
		End If
		If Err.Number <> 0 Then Err.Clear()
	End Sub
#End Region

#Region "画面項目情報保存処理"
	''' <summary>
	''' Copies the current settings into the mlBackup fields. Load calls it on the first showing and
	''' cmdOK_Click after a successful run. If no option button is checked, mlBackupOpt keeps its
	''' previous value.
	''' </summary>
	Private Sub SaveControlData()
		Dim i As Integer = 0
		For i = 0 To 3
			Dim rdo As RadioButton = TryCast(Choose(i + 1, _opt_0, _opt_1, _opt_2, _opt_3), RadioButton)
			If rdo.Checked = True Then
				mlBackupOpt = i
				Exit For
			End If
		Next i
		For i = 0 To 8
			Dim chk As CheckBox = TryCast(Choose(i + 1, chkTargetRoumu, chkTargetSizaiSekisan, chkTargetSizaiKensetu, chkTargetKikai, chkTargetOther, chkTargetExterior, chkTargetUser, chkTargetWoodSekisan, chkTargetWoodKensetu), CheckBox)
			mlBackupChkTarget(i) = chk.CheckState
		Next i
		mlBackupChkFilter(0) = _chkFilter_0.CheckState
		mlBackupChkFilter(1) = _chkFilter_1.CheckState
		mlBackupChkFilter(2) = _chkFilter_2.CheckState
		mlBackupChkZero = chkZero.CheckState
		For i = 0 To cboSource.Length - 1
			mlBackupCboSource(i) = cboSource(i).SelectedIndex
		Next i
		For i = 0 To cboTarget.Length - 1
			mlBackupCboTarget(i) = cboTarget(i).SelectedIndex
		Next i
		For i = 0 To cboRound.Length - 1
			mlBackupCboRound(i) = cboRound(i).SelectedIndex
		Next i
		For i = 0 To cboKeta.Length - 1
			mlBackupCboKeta(i) = cboKeta(i).SelectedIndex
		Next i
		mlBackupCboAve = cboAve.SelectedIndex
		msBackupCboRate = cboRate.Text
	End Sub
	''' <summary>
	''' Writes the mlBackup values back into the controls. The change events this raises refresh the
	''' help text and the OK state. Load still calls CheckOkEnabled afterwards, so the button
	''' reflects the restored checkboxes.
	''' </summary>
	Private Sub LoadControlData()
		Dim i As Integer = 0
		Dim rdo As RadioButton = TryCast(Choose(mlBackupOpt + 1, _opt_0, _opt_1, _opt_2, _opt_3), RadioButton)
		rdo.Checked = True
		For i = 0 To 8
			Dim chk As CheckBox = TryCast(Choose(i + 1, chkTargetRoumu, chkTargetSizaiSekisan, chkTargetSizaiKensetu, chkTargetKikai, chkTargetOther, chkTargetExterior, chkTargetUser, chkTargetWoodSekisan, chkTargetWoodKensetu), CheckBox)
			chk.CheckState = mlBackupChkTarget(i)
		Next i
		_chkFilter_0.CheckState = mlBackupChkFilter(0)
		_chkFilter_1.CheckState = mlBackupChkFilter(1)
		_chkFilter_2.CheckState = mlBackupChkFilter(2)
		chkZero.CheckState = mlBackupChkZero
		For i = 0 To cboSource.Length - 1
			cboSource(i).SelectedIndex = mlBackupCboSource(i)
		Next i
		For i = 0 To cboTarget.Length - 1
			cboTarget(i).SelectedIndex = mlBackupCboTarget(i)
		Next i
		For i = 0 To cboRound.Length - 1
			cboRound(i).SelectedIndex = mlBackupCboRound(i)
		Next i
		For i = 0 To cboKeta.Length - 1
			cboKeta(i).SelectedIndex = mlBackupCboKeta(i)
		Next i
		cboAve.SelectedIndex = mlBackupCboAve
		' The rate is restored as text, not by index, so a typed value such as "85" comes back
		' exactly.
		cboRate.Text = msBackupCboRate
	End Sub
#End Region

#Region "標準コード1"
	''' <summary>
	''' Returns the source times the rate, for example 1234 * 0.8 = 987.2. Any runtime error, such
	''' as a Decimal overflow, returns 0 instead.
	''' </summary>
	Private Function GetPerPrice(ByVal cSource1 As Decimal, ByVal cPer As Decimal) As Decimal
		'引数  :cSource1 = 元となる数値
		'       :cPer = 掛ける割合
		'返り値:元となる数値に割合を掛けた値
		On Error GoTo L0
		'
		Dim ReturnValue As Decimal
		ReturnValue = cSource1 * cPer
		'
		Return ReturnValue
L0:
		Err.Clear()
		Return 0
	End Function
#End Region

#Region "標準コード2"
	''' <summary>
	''' Returns the larger of the two values; on a tie it returns the second. If one value is 0 the
	''' other is returned whenever it is positive. The error path returns Nothing, which for Decimal
	''' is 0.
	''' </summary>
	Private Function GetHigherPrice(ByVal cSource1 As Decimal, ByVal cSource2 As Decimal) As Decimal
		'引数  :cSource1 = 第１引数
		'       :cSource2 = 第２引数
		'返り値:第１引数と第２引数の内、大きい方を返す
		On Error GoTo L0
		'
		Dim ReturnValue As Decimal = 0
		If cSource1 > cSource2 Then
			ReturnValue = cSource1
		Else
			ReturnValue = cSource2
		End If
		'
		Return ReturnValue
L0:
		Err.Clear()
		Return Nothing
	End Function
#End Region

#Region "標準コード3"
	Private Function GetLowerPrice(ByVal cSource1 As Decimal, ByVal cSource2 As Decimal) As Decimal
		'引数  :cSource1 = 第１引数
		'       :cSource2 = 第２引数
		'返り値:第１引数と第２引数の内、小さい方を返す
		On Error GoTo L0
		'
		Dim ReturnValue As Decimal = 0
		' A value of 0 or less counts as missing, so the other value is returned. (0, 500) gives
		' 500 and (300, 500) gives 300. If both are 0 or less, the second is returned.
		If cSource1 <= 0 Then
			ReturnValue = cSource2
		ElseIf cSource2 <= 0 Then
			ReturnValue = cSource1
		Else
			If cSource1 < cSource2 Then
				ReturnValue = cSource1
			Else
				ReturnValue = cSource2
			End If
		End If
		'
		Return ReturnValue
L0:
		Err.Clear()
		Return Nothing
	End Function
#End Region

End Class
