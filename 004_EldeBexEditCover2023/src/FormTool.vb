''' <summary>
''' Tool palette form whose nine radio buttons choose the current editing tool, with a status label
''' that describes the chosen tool. The buttons are gathered into an array indexed by
''' genumToolButton, so the enum value, the array slot and each button's Tag must agree. When a
''' button becomes checked, whether by a click or through ButtonIndex, it stores the tool, updates
''' the label and raises ButtonClick. Escape returns to the pointer tool, resizing stretches the
''' controls to the form's width, and a button shown only in development mode cycles frmTop's undo
''' and copy grids.
''' </summary>
Friend Class FormTool

	Private meButtonIndex As genumToolButton
	Private mbIconEnabled As Boolean
	''' <summary>
	''' Slots 0 to 8 hold opt0 to opt8 in order, and ButtonIndex and GetOptionObject index this
	''' array directly by enum value.
	''' </summary>
	Private opt(8) As RadioButton
	''' <summary>
	''' Last width seen by Resize, so a resize that changes only the height skips the layout work.
	''' </summary>
	Private mnBeforeWidth As Integer

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
		' This must run after InitializeComponent, because it copies the buttons that the designer
		' creates into the opt array.
		Form_Initialize_Renamed()
	End Sub

	Private Sub cmdViewUndo_Click(sender As System.Object, e As System.EventArgs) Handles cmdViewUndo.Click

		' Each click moves one step through a cycle: nothing shown, then the undo grid, then the
		' copy grid, then nothing again. Each grid that is shown is stretched over picPaper.
		If Not frmTop.gridUndo.Visible AndAlso Not frmTop.gridCopyItem.Visible Then
			'UndoBoard表示
			frmTop.gridUndo.SetBounds(0, 0, frmTop.picPaper.Width, frmTop.picPaper.Height)
			frmTop.gridUndo.Visible = True
			frmTop.gridCopyItem.Visible = False
		ElseIf frmTop.gridUndo.Visible AndAlso Not frmTop.gridCopyItem.Visible Then
			'CopyItem表示
			frmTop.gridCopyItem.SetBounds(0, 0, frmTop.picPaper.Width, frmTop.picPaper.Height)
			frmTop.gridUndo.Visible = False
			frmTop.gridCopyItem.Visible = True
		Else
			frmTop.gridUndo.Visible = False
			frmTop.gridCopyItem.Visible = False
		End If

	End Sub

	Private Sub Form_Initialize_Renamed()

		On Error Resume Next

		mbIconEnabled = True
		opt(0) = opt0
		opt(1) = opt1
		opt(2) = opt2
		opt(3) = opt3
		opt(4) = opt4
		opt(5) = opt5
		opt(6) = opt6
		opt(7) = opt7
		opt(8) = opt8

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	Private Sub frmTool_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

		On Error Resume Next

		Select Case e.KeyCode
			Case Keys.Escape
				' Escape returns to the pointer tool, and this check avoids focusing the button
				' again when the pointer is already active.
				If ButtonIndex <> genumToolButton.ePointer Then
					ButtonIndex = genumToolButton.ePointer
					opt0.Focus()
				End If
		End Select

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	Private Sub frmTool_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

		hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eTool).ToString)

		' The undo and copy viewer button is shown only in development user mode.
		cmdViewUndo.Visible = (geUserMode = genumUserMode.eModeDev)

	End Sub

	Private Sub opt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
		opt0.CheckedChanged, opt1.CheckedChanged, opt2.CheckedChanged, opt3.CheckedChanged, opt4.CheckedChanged, _
		opt5.CheckedChanged, opt6.CheckedChanged, opt7.CheckedChanged, opt8.CheckedChanged

		On Error Resume Next

		Dim opt As RadioButton
        Dim eButtonIndex As genumToolButton

        opt = TryCast(sender, RadioButton)
		' CheckedChanged also fires for the button that loses the check, so only the newly checked
		' button is acted on and one selection raises ButtonClick once.
		If opt.Checked = True Then

            ' The tool is read from the button's Tag, not from its position in the array.
            eButtonIndex = CType(ThatsNullInt(opt.Tag), genumToolButton)
            Me.meButtonIndex = eButtonIndex

            Select Case eButtonIndex
                Case genumToolButton.ePointer
                    lbl.Text = "《選択》　印刷物の文字・線・表などを選択します。"
                Case genumToolButton.eText
                    lbl.Text = "《追加》　自由に文字を設定できます。"
                Case genumToolButton.eTextDB
                    lbl.Text = "《追加》　" & gsOyaTitleY & "の表紙画面のデータを表示します。"
                Case genumToolButton.eLine
                    lbl.Text = "《追加》　直線や破線を表示できます。"
                Case genumToolButton.eRect
                    lbl.Text = "《追加》　四角い線を表示できます。"
                Case genumToolButton.ePicture
                    lbl.Text = "《追加》　絵のファイル(BMP、JPEG形式等)を表示できます。"
                Case genumToolButton.eGrid
                    lbl.Text = "《追加》　表紙データを表示したり、文字を入力できます。"
                Case genumToolButton.eGridDB
                    lbl.Text = "《追加》　工種内訳書や内訳書のデータを表示できます。"
                Case genumToolButton.ePage
                    lbl.Text = "《追加》　現在のページとページ総数を表示できます。"
            End Select

            ' Listeners receive the tool after meButtonIndex and the label have already been
            ' updated.
            RaiseEvent ButtonClick(eButtonIndex)

			If Err.Number <> 0 Then Err.Clear()

        End If

	End Sub

	Friend Property IconEnabled() As Boolean
		Get

			On Error Resume Next
			Dim result As Boolean = mbIconEnabled
			If Err.Number <> 0 Then Err.Clear()
			Return result

		End Get
		Set(ByVal Value As Boolean)

			On Error Resume Next
			' Enables or disables all nine tool buttons together.
			For i As Integer = 0 To opt.Length - 1
				opt(i).Enabled = Value
			Next i
			mbIconEnabled = Value
			If Err.Number <> 0 Then Err.Clear()

		End Set
	End Property

	Friend Property ButtonIndex() As genumToolButton
		Get
			On Error Resume Next

			Dim result As genumToolButton = meButtonIndex
			If Err.Number <> 0 Then Err.Clear()
			Return result

		End Get
		Set(ByVal eButtonIndex As genumToolButton)

			On Error Resume Next

			' Checking the button runs opt_CheckedChanged, which raises ButtonClick, but no event
			' follows if the button is already checked. Focus is skipped for buttons hidden by
			' SetCoverType.
			Me.meButtonIndex = eButtonIndex
			opt(eButtonIndex).Checked = True
			If opt(eButtonIndex).Visible Then opt(eButtonIndex).Focus()

			If Err.Number <> 0 Then Err.Clear()

		End Set
	End Property

	Private Sub frmTool_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

		On Error Resume Next

		If Me.Width <> mnBeforeWidth Then

			mnBeforeWidth = Me.Width

			' Each control is stretched to leave a 6-pixel right margin, e.g. client width 300 and
			' lbl.Left 10 give lbl.Width 284. The separator subtracts its left offset twice, so
			' its right gap equals that offset plus 6.
			If Me.ClientRectangle.Width - txtStyleName.Left - 6 > 0 Then txtStyleName.Width = Me.ClientRectangle.Width - txtStyleName.Left - 6
			If Me.ClientRectangle.Width - lbl.Left - 6 > 0 Then lbl.Width = Me.ClientRectangle.Width - lbl.Left - 6
			If Me.ClientRectangle.Width - lblLineSep.Left - 6 > 0 Then lblLineSep.Width = Me.ClientRectangle.Width - (lblLineSep.Left * 2) - 6

		End If

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	Private Sub frmTool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

		On Error Resume Next

		' A close started by the MDI parent is cancelled for this form, and closes for any other
		' reason proceed.
		If e.CloseReason = CloseReason.MdiFormClosing Then e.Cancel = True

		If Err.Number <> 0 Then Err.Clear()

	End Sub

	Friend Sub SetCoverType()
		' Hides the last three tool buttons. They stay in the array, so ButtonIndex can still
		' check them but will not focus them.
		opt(6).Visible = False
		opt(7).Visible = False
		opt(8).Visible = False
	End Sub

	Friend Function GetOptionObject(ByVal e As genumToolButton) As RadioButton
		Return Me.opt(e)
	End Function

	''' <summary>
	''' Raised from opt_CheckedChanged with the selected tool, which is passed ByRef.
	''' </summary>
	Friend Event ButtonClick(ByRef eToolButton As genumToolButton)

End Class
