' Provides the cover-editing window, an MDI child of frmMain that shows the paper as a picture box
' with a vertical bar on the right and a horizontal bar along the bottom. Load connects the
' property and tool forms, selects the pointer tool, sets up F1 help, creates element 0 of the
' cover, text-box and edge-label arrays, parents the drag and selection shapes to the paper and
' initializes undo. FormClosing keeps the window alive when the MDI parent closes; otherwise it
' hides the window and releases undo data and shared references. Resize re-lays the scroll bars,
' then calls RefreshScrollBase. Most handlers run under On Error Resume Next, so a failing step is
' skipped and Err is cleared before returning.
Imports C1.Win.C1FlexGrid
Imports EldeBex.EditCover2023.mdlProc

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FormTop
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer
	Private WithEvents scrV As System.Windows.Forms.VScrollBar
	Private WithEvents scrH As System.Windows.Forms.HScrollBar
	Private WithEvents hlp As System.Windows.Forms.HelpProvider
	Private WithEvents shpDrag As UserShape
	Private WithEvents shpSelect As UserShape
	Friend WithEvents imgBackPic As System.Windows.Forms.PictureBox
	Friend WithEvents picPaper As System.Windows.Forms.PictureBox
	Friend WithEvents gridUndo As C1.Win.C1FlexGrid.C1FlexGrid
	Friend WithEvents timerMenuRightAfterProc As System.Windows.Forms.Timer
	Friend WithEvents imgBuf As System.Windows.Forms.PictureBox
	Friend WithEvents gridCopyItem As C1.Win.C1FlexGrid.C1FlexGrid

	Const mlNoMoveRange As Integer = 4

	Dim mlCtrMouseDownX As Integer
	Dim mlCtrMouseDownY As Integer

	Dim mlHandleClickX As Integer
	Dim mlHandleClickY As Integer

	Dim mcDragRect As New ClassRect

	Dim mlSelectCtrClickX As Integer 'コントロールをクリックした場所（ミリ単位）
	Dim mlSelectCtrClickY As Integer
	Dim mcSelectCtrRect As New ClassRect

	Dim mlLineStandX As Integer
	Dim mlLineStandY As Integer
	Dim mlLineMoveX As Integer
	Dim mlLineMoveY As Integer

	Dim meToolButton As mdlMain.genumToolButton
	Dim mnCurrentUCover As Integer
	Dim msDefaultFont As String

	Dim mbDragState As Boolean
	Dim mbEditLock As Boolean
	Dim mbLoading As Boolean

	'---------------
	'元に戻すために、選択したコントロールを保存する配列
	Dim mtSelectCtrNo() As mtypSelectControl

	'-------------------------------
	'   クリック時間判定用
	Dim mwDragTime As Double
	Dim mbDragTimerOn As Boolean

	'Undo用
	Dim mbUndoing As Boolean
	Dim mlUndoMaxID As Integer
	Dim mlUndoDelCtrMaxID As Integer		'削除中のコントロールのKEY（連番）を振る
	Dim mbNoRefreshMode As Boolean
	Private WithEvents mFormProp As FormProp
	Private WithEvents mFormTool As FormTool
	Friend uCovers() As UserCover
	Private uTextBoxs() As UserTextBox
	''' <summary>
	''' Declared with upper bound 8, so it holds nine labels, indices 0 through 8.
	''' </summary>
	Private lblEdges(8) As Label	'縁用のラベル
	Private lblEdgeOthers() As Label

	Private WithEvents menuRightClick As New ContextMenuStrip
	Private mbMenuRightClickClose As Boolean = False

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		' The parent is set after InitializeComponent, so the designer layout exists before the
		' form joins frmMain's MDI client area.
		Me.MdiParent = frmMain
		Form_Initialize_Renamed()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.scrV = New System.Windows.Forms.VScrollBar()
		Me.scrH = New System.Windows.Forms.HScrollBar()
		Me.hlp = New System.Windows.Forms.HelpProvider()
		Me.imgBackPic = New System.Windows.Forms.PictureBox()
		Me.picPaper = New System.Windows.Forms.PictureBox()
		Me.gridCopyItem = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.gridUndo = New C1.Win.C1FlexGrid.C1FlexGrid()
		Me.timerMenuRightAfterProc = New System.Windows.Forms.Timer(Me.components)
		Me.shpSelect = New UserShape()
		Me.shpDrag = New UserShape()
		Me.imgBuf = New System.Windows.Forms.PictureBox()
		CType(Me.imgBackPic, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picPaper, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gridCopyItem, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.gridUndo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.imgBuf, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'scrV
		'
		Me.scrV.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrV.LargeChange = 1
		Me.scrV.Location = New System.Drawing.Point(485, 9)
		Me.scrV.Maximum = 32767
		Me.scrV.Name = "scrV"
		Me.scrV.Size = New System.Drawing.Size(17, 319)
		Me.scrV.TabIndex = 8
		'
		'scrH
		'
		Me.scrH.Cursor = System.Windows.Forms.Cursors.Default
		Me.scrH.LargeChange = 1
		Me.scrH.Location = New System.Drawing.Point(4, 326)
		Me.scrH.Maximum = 32767
		Me.scrH.Name = "scrH"
		Me.scrH.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.scrH.Size = New System.Drawing.Size(478, 16)
		Me.scrH.TabIndex = 7
		'
		'imgBackPic
		'
		Me.imgBackPic.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgBackPic.Location = New System.Drawing.Point(798, 12)
		Me.imgBackPic.Name = "imgBackPic"
		Me.imgBackPic.Size = New System.Drawing.Size(34, 35)
		Me.imgBackPic.TabIndex = 11
		Me.imgBackPic.TabStop = False
		Me.imgBackPic.Visible = False
		'
		'picPaper
		'
		Me.picPaper.BackColor = System.Drawing.Color.White
		Me.picPaper.Cursor = System.Windows.Forms.Cursors.Default
		Me.picPaper.ForeColor = System.Drawing.SystemColors.WindowText
		Me.picPaper.Location = New System.Drawing.Point(520, 54)
		Me.picPaper.Name = "picPaper"
		Me.picPaper.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picPaper.Size = New System.Drawing.Size(187, 116)
		Me.picPaper.TabIndex = 1
		Me.picPaper.TabStop = False
		'
		'gridCopyItem
		'
		Me.gridCopyItem.AllowEditing = False
		Me.gridCopyItem.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.gridCopyItem.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.gridCopyItem.ColumnInfo = "10,0,0,0,0,90,Columns:"
		Me.gridCopyItem.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.gridCopyItem.Location = New System.Drawing.Point(520, 12)
		Me.gridCopyItem.Name = "gridCopyItem"
		Me.gridCopyItem.Rows.Count = 0
		Me.gridCopyItem.Rows.DefaultSize = 18
		Me.gridCopyItem.Rows.Fixed = 0
		Me.gridCopyItem.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.gridCopyItem.Size = New System.Drawing.Size(103, 25)
		Me.gridCopyItem.TabIndex = 10
		Me.gridCopyItem.TabStop = False
		Me.gridCopyItem.Visible = False
		'
		'gridUndo
		'
		Me.gridUndo.AllowEditing = False
		Me.gridUndo.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
		Me.gridUndo.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
		Me.gridUndo.ColumnInfo = "10,0,0,0,0,90,Columns:"
		Me.gridUndo.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
		Me.gridUndo.Location = New System.Drawing.Point(664, 12)
		Me.gridUndo.Name = "gridUndo"
		Me.gridUndo.Rows.Count = 0
		Me.gridUndo.Rows.DefaultSize = 18
		Me.gridUndo.Rows.Fixed = 0
		Me.gridUndo.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.gridUndo.Size = New System.Drawing.Size(102, 25)
		Me.gridUndo.TabIndex = 9
		Me.gridUndo.TabStop = False
		Me.gridUndo.Visible = False
		'
		'shpSelect
		'
		Me.shpSelect.BackColor = System.Drawing.Color.Black
		Me.shpSelect.Location = New System.Drawing.Point(505, 116)
		Me.shpSelect.Name = "shpSelect"
		Me.shpSelect.Size = New System.Drawing.Size(61, 16)
		Me.shpSelect.TabIndex = 15
		Me.shpSelect.Visible = False
		'
		'shpDrag
		'
		Me.shpDrag.BackColor = System.Drawing.Color.Black
		Me.shpDrag.Location = New System.Drawing.Point(505, 68)
		Me.shpDrag.Name = "shpDrag"
		Me.shpDrag.Size = New System.Drawing.Size(61, 32)
		Me.shpDrag.TabIndex = 14
		Me.shpDrag.Visible = False
		'
		'imgBuf
		'
		Me.imgBuf.Cursor = System.Windows.Forms.Cursors.Default
		Me.imgBuf.Enabled = False
		Me.imgBuf.Location = New System.Drawing.Point(853, 12)
		Me.imgBuf.Name = "imgBuf"
		Me.imgBuf.Size = New System.Drawing.Size(32, 25)
		Me.imgBuf.TabIndex = 12
		Me.imgBuf.TabStop = False
		Me.imgBuf.Visible = False
		'
		'FormTop
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1027, 375)
		Me.Controls.Add(Me.shpSelect)
		Me.Controls.Add(Me.shpDrag)
		Me.Controls.Add(Me.imgBuf)
		Me.Controls.Add(Me.gridUndo)
		Me.Controls.Add(Me.gridCopyItem)
		Me.Controls.Add(Me.imgBackPic)
		Me.Controls.Add(Me.scrV)
		Me.Controls.Add(Me.scrH)
		Me.Controls.Add(Me.picPaper)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Name = "FormTop"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "表紙編集ウィンドウ"
		CType(Me.imgBackPic, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picPaper, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gridCopyItem, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.gridUndo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.imgBuf, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub

	Private Sub Form_Initialize_Renamed()
		'UPGRADE_NOTE: オブジェクト Err をクリーンアップします。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"' をクリックしてください。
		On Error Resume Next
		' Err is cleared so an error skipped under Resume Next does not leave a nonzero Err.Number
		' for later code.
		If Err.Number Then
			Err.Clear() 
		End If
	End Sub

	Private Sub FormTop_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'UPGRADE_NOTE: オブジェクト Err をクリーンアップします。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"' をクリックしてください。
		On Error Resume Next

		' The WithEvents fields make this form handle events raised by frmProp and frmTool;
		' setting them to Nothing on close detaches those handlers.
		mFormProp = frmProp
		mFormTool = frmTool
		' With KeyPreview on, key events reach this form before the focused child control sees
		' them.
		Me.KeyPreview = True

		msDefaultFont = ThatsNull(dlgOption.GetOption(genumPrintOption.eFontName))

		DragInit()

		frmTool.ButtonIndex = genumToolButton.ePointer

		ReDim mtSelectCtrNo(0)

		shpSelect.BorderStyle = Drawing2D.DashStyle.Solid
		' With the TopicId navigator and the keyword from genumHelpId.eEdit, F1 on this form opens
		' that topic in EditCover.chm under the application's Help folder.
		hlp.HelpNamespace = gsAppPath & "Help\EditCover.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, CStr(ThatsNullNum(genumHelpId.eEdit)))


		' Each array starts with a single element at index 0, created here before any cover is
		' loaded.
		' Mono raises Load again when the splash makes this an MDI child (the handle is made anew),
		' so loaded items are kept.
		If uCovers Is Nothing Then ReDim uCovers(0)
		MakeUCoverInstance(0)

		ReDim uTextBoxs(0)
		MakeUTextBoxInstance(0)


		ReDim lblEdgeOthers(0)
		lblEdgeOthers(0) = New Label

		' Only X and Y are applied, so the paper moves to the top-left corner while its width and
		' height stay as they were.
		picPaper.SetBounds(0, 0, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

		' After reparenting, the shapes' locations are in picPaper coordinates and they draw over
		' the paper instead of the form.
		shpDrag.Parent = picPaper
		shpSelect.Parent = picPaper

		shpSelect.BorderColor = System.Drawing.Color.Black

		'Undoの初期化
		InitUndoEditData()

		If Err.Number Then
			Err.Clear() 
		End If
	End Sub

	Private Sub FormTop_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Cancel is a local copy, so it must be written back to eventArgs at the end for the
		' decision to take effect.
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		'UPGRADE_NOTE: オブジェクト Err をクリーンアップします。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"' をクリックしてください。
		On Error Resume Next

		' When frmMain itself is closing, this child cancels its own close and none of the cleanup
		' below runs.
		If UnloadMode = System.Windows.Forms.CloseReason.MdiFormClosing Then
			Cancel = True
		Else
			' The window is hidden first, so the user does not see it while undo data and
			' references are released.
			Me.Visible = False

			'Undoの終了
			Call ClearUndoData()

			' gclsCover is shared state; clearing it here means no cover object stays referenced
			' once the window is closed.
			gclsCover = Nothing

			mFormProp = Nothing
			mFormTool = Nothing

		End If

		eventArgs.Cancel = Cancel

		If Err.Number Then
			Err.Clear() 
		End If
	End Sub

	Private Sub FormTop_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

		'UPGRADE_NOTE: オブジェクト Err をクリーンアップします。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"' をクリックしてください。
		On Error Resume Next

		Dim lLeft As Integer
		Dim lTop As Integer
		Dim lWidth As Integer
		Dim lHeight As Integer
		Dim lS As Integer

		'UPGRADE_WARNING: オブジェクト Me.ClientRectangle の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		If (Me.ClientRectangle.Width <= 0) Or (Me.ClientRectangle.Height <= 0) Then
			Exit Sub
		End If

		' The vertical-bar width is used as the thickness of both bars. For example, with a client
		' area of 1027 x 375 and lS = 17, scrV goes at x = 1010 with height 358 and scrH goes at y
		' = 358 with width 1010, leaving a 17 x 17 corner empty.
		lS = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth

		'============== scrV
		'UPGRADE_WARNING: オブジェクト Me.ClientRectangle の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		lLeft = Me.ClientRectangle.Width - lS
		lTop = 0
		lWidth = lS
		'UPGRADE_WARNING: オブジェクト Me.ClientRectangle の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		lHeight = Me.ClientRectangle.Height - lS
		Call LetToZeroIjou(lLeft, lHeight)

		scrV.SetBounds(lLeft, lTop, lWidth, lHeight)

		'============== scrH
		lLeft = 0
		'UPGRADE_WARNING: オブジェクト Me.ClientRectangle の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		lTop = Me.ClientRectangle.Height - lS
		'UPGRADE_WARNING: オブジェクト Me.ClientRectangle の既定プロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		lWidth = Me.ClientRectangle.Width - lS
		lHeight = lS
		Call LetToZeroIjou(lTop, lWidth)

		scrH.SetBounds(lLeft, lTop, lWidth, lHeight)

		'============== 表示位置の再設定
		Call RefreshScrollBase()

		If Err.Number Then
			Err.Clear() 
		End If

	End Sub

	Private Sub FormTop_PreviewKeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PreviewKeyDownEventArgs) Handles MyBase.PreviewKeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode

		Select Case KeyCode
			Case Keys.Escape
		End Select

	End Sub

End Class
