' Shows a modal picker for one entry of the shared gsDefList table: the user chooses a folder,
' then a file within that folder. Load builds both grids, fills the folder grid and restores the
' last folder and file chosen from the local XML settings file. Moving the folder cursor reloads
' the file grid for that folder and swaps the folder icons. OK saves the chosen ids back to the
' settings file, sets DefId to the folder id joined to the file id, and clears Cancel; the caller
' reads DefId and Cancel after the dialog closes.
Option Strict Off
Option Explicit On
Imports System.IO
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Friend Class FormDefOpen
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Starts True on Load and becomes False only in cmdOK_Click, so closing the dialog any other
	''' way reads as cancelled.
	''' </summary>
	Private mbCancel As Boolean
	''' <summary>
	''' Folder id followed directly by file id, with no separator; empty unless OK was accepted.
	''' </summary>
	Private msDefId As String
	Friend ReadOnly Property DefId() As String
		Get
			On Error Resume Next
			DefId = msDefId
			If Err.Number <> 0 Then Err.Clear()
		End Get
	End Property
	Friend ReadOnly Property Cancel() As Boolean
		Get
			On Error Resume Next
			Cancel = mbCancel
			If Err.Number <> 0 Then Err.Clear()
		End Get
	End Property
	Private Sub FormDefOpen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		hlp.HelpNamespace = gsMLAppPath & "Help\Help.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetShowHelp(Me, True)
		hlp.SetHelpKeyword(Me, "120")
		' A click on cmdHelp must not end the dialog: Mono closes it as soon as the button sets the
		' form's DialogResult, before cmdHelp_Click clears it.
		cmdHelp.DialogResult = System.Windows.Forms.DialogResult.None

		mbCancel = True
		msDefId = ""

		' The order matters: InitForm names the columns that the later steps address by name, and
		' the folder grid must be filled before the saved folder can be found in it.
		Call InitForm()
		Call LoadFolder()
		Call SetFolderFilePos()

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub FormDefOpen_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		On Error Resume Next

		' The title-bar close button counts as cancel (Mono closes with UserClosing on OK too).
		If UnloadMode = System.Windows.Forms.CloseReason.UserClosing And Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
			mbCancel = True
			Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		End If
	End Sub

	Private Sub InitForm()
		Dim rng As CellRange
		cmdOK.Enabled = False
		With gridFolder
			.Rows.Count = .Rows.Fixed
			.Cols.Count = 2
			.Item(0, 0) = ""
			.Item(0, 1) = "分類"
			ModuleGridConvert.SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.LeftCenter)
			rng = .GetCellRange(0, 0, 0, .Cols.Count - 1)
			rng.StyleNew.TextAlign = TextAlignEnum.CenterCenter
			' The hidden id column holds the keys used for lookups and for building DefId.
			.Cols(0).Visible = False
			.Cols(0).Width = 1000
			.Cols(0).Name = "FolderId"
			.Cols(1).Name = "FolderName"
		End With
		With gridFile
			.Rows.Count = .Rows.Fixed
			.Cols.Count = 4
			.Item(0, 0) = ""
			.Item(0, 1) = "発注機関"
			.Item(0, 2) = "内容"
			.Item(0, 3) = "施工P変換"
			.Cols(0).TextAlign = TextAlignEnum.LeftCenter
			.Cols(1).TextAlign = TextAlignEnum.LeftCenter
			.Cols(2).TextAlign = TextAlignEnum.LeftCenter
			.Cols(3).TextAlign = TextAlignEnum.CenterCenter
			ModuleGridConvert.SetGridTextAlign(gridFile, 0, 0, 0, .Cols.Count - 1, TextAlignEnum.CenterCenter)
			.Cols(0).Visible = False
			.Cols(0).Width = 100
			.Cols(1).Width = 133
			' The description column gets the grid width minus 210; for example, a 600-wide grid
			' gives 390.
			.Cols(2).Width = .Width - 130 - 80
			.Cols(3).Width = 10
			.Cols(0).Name = "FileId"
			.Cols(1).Name = "FileName"
			.Cols(2).Name = "FileNaiyou"
			.Cols(3).Name = "ConvertBook"
			.Cols("ConvertBook").TextAlign = TextAlignEnum.CenterCenter

		End With
	End Sub


	''' <summary>
	''' Setting gridFolder.Row raises AfterRowColChange, which reloads the file grid, so the saved
	''' file can only be searched for after the folder row is set. Resetting Row to 0 first makes
	''' the final assignment always count as a change.
	''' </summary>
	Private Sub SetFolderFilePos()
		Dim sFolderId As String
		Dim sFileId As String
		Dim sFilePath As String
		Dim rc As Integer

		sFilePath = ModuleProc.GetLocalSettingFilePath(True)
		If File.Exists(sFilePath) = False Then Exit Sub

		'(1)
		With gridFolder
			rc = -1
			If .Rows.Count > .Rows.Fixed Then
				sFolderId = ModuleProc.GetXmlSettingStr(sFilePath, "XlsDefOption", "XlsDefFolder")
				If Len(sFolderId) > 0 Then
					rc = .FindRow(sFolderId, 0, .Cols("FolderId").Index, True, True, False)
				End If
			End If
			.Row = 0
			' FindRow gives -1 when nothing matches and row 0 is the header, so any rc of 0 or
			' less falls back to the first data row; for example, a saved folder that no longer
			' exists selects the first folder.
			If rc <= 0 Then
				.Row = .Rows.Fixed
			Else
				.Row = rc
				.ShowCell(rc, .Cols("FolderName").Index)
			End If
		End With

		'(2)
		With gridFile
			' The saved file is looked up only when the saved folder was found; otherwise the
			' first file of the selected folder is chosen.
			If rc > 0 Then
				rc = -1
				If .Rows.Count > .Rows.Fixed Then
					sFileId = ModuleProc.GetXmlSettingStr(sFilePath, "XlsDefOption", "XlsDefFile")
					If Len(sFileId) > 0 Then
						rc = .FindRow(sFileId, 0, .Cols("FileId").Index, True, True, False)
					End If
				End If
			End If
			.Row = 0
			If rc <= 0 Then
				.Row = .Rows.Fixed
			Else
				.Row = rc
				.ShowCell(rc, .Cols("FileName").Index)
			End If
		End With
	End Sub

	''' <summary>
	''' Rebuilds the file grid from every gsDefList row whose folder id equals sFolderId, in list
	''' order. OK is enabled only when at least one file row results.
	''' </summary>
	Private Sub LoadFile(ByRef sFolderId As String)
		Dim lR As Integer
		Dim nR As Integer

		On Error Resume Next
		With gridFile
			.BeginUpdate()
			.Rows.Count = .Rows.Fixed
			nR = .Rows.Fixed
			For lR = 0 To gsDefList.GetUpperBound(0)
				If gsDefList(lR, genumDefListCol.eFolderId) = sFolderId Then
					.Rows.Count = nR + 1
					.Item(nR, "FileId") = gsDefList(lR, genumDefListCol.eFileId)
					.Item(nR, "FileName") = gsDefList(lR, genumDefListCol.eFileName)
					.Item(nR, "FileNaiyou") = gsDefList(lR, genumDefListCol.eFileNaiyou)
					.Item(nR, "ConvertBook") = gsDefList(lR, genumDefListCol.eConvertBook)
					nR = nR + 1
				End If
			Next
			.Row = 0
			If .Rows.Count > .Rows.Fixed Then
				.Row = .Rows.Fixed
				' FileName is auto-sized but never made narrower. With a current width of 133, an
				' auto-size of 100 keeps 133, while an auto-size of 180 widens it to 180.
				Dim nWidth As Integer = .Cols("FileName").Width
				.AutoSizeCol(.Cols("FileName").Index)
				If nWidth < .Cols("FileName").Width Then
					nWidth = .Cols("FileName").Width
				End If
				.Cols("FileName").Width = nWidth
				cmdOK.Enabled = True
			Else
				cmdOK.Enabled = False
			End If
			.EndUpdate()
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Adds one row per distinct folder id, in order of first appearance. The FindRow test skips
	''' ids already added, so the folder name is taken from the first entry with that id.
	''' </summary>
	Private Sub LoadFolder()
		Dim lR As Integer

		On Error Resume Next
		With gridFolder
			.BeginUpdate()
			.Rows.Count = .Rows.Fixed
			For lR = 0 To gsDefList.GetUpperBound(0)
				If .FindRow(gsDefList(lR, genumDefListCol.eFolderId), 0, .Cols("FolderId").Index, True, True, False) = -1 Then
					.Rows.Count = .Rows.Count + 1
					.Item(.Rows.Count - 1, "FolderId") = gsDefList(lR, genumDefListCol.eFolderId)
					.Item(.Rows.Count - 1, "FolderName") = gsDefList(lR, genumDefListCol.eFolderName)
					' Every folder starts with the closed icon; only the selected one gets the
					' open icon, from AfterRowColChange.
					.SetCellImage(.Rows.Count - 1, 1, ils.Images("CloseFolder"))
				End If
			Next
			.EndUpdate()
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Returns True when either grid's cursor sits on the header or past the last row, meaning no
	''' complete selection exists.
	''' </summary>
	Private Function InputErr() As Boolean
		Dim Flg As Boolean

		InputErr = True
		Flg = False
		With gridFolder
			If .Row < .Rows.Fixed Or .Row >= .Rows.Count Then
				Flg = True
			End If
		End With
		With gridFile
			If .Row < .Rows.Fixed Or .Row >= .Rows.Count Then
				Flg = True
			End If
		End With
		InputErr = Flg
	End Function

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim sFilePath As String
		Dim sFolderId As String
		Dim sFileId As String

		On Error Resume Next
		If InputErr() = True Then
			Exit Sub
		End If
		sFolderId = ModuleProc.ThatsNull(gridFolder.Item(gridFolder.Row, "FolderId"))
		sFileId = ModuleProc.ThatsNull(gridFile.Item(gridFile.Row, "FileId"))
		' If the settings file is missing, ShowError is called, but the selection is still
		' accepted below.
		sFilePath = ModuleProc.GetLocalSettingFilePath(True)
		If File.Exists(sFilePath) = False Then
			ModuleProc.ShowError()
		Else
			Call ModuleProc.PutXmlSetting(sFilePath, "XlsDefOption", "XlsDefFolder", sFolderId)
			Call ModuleProc.PutXmlSetting(sFilePath, "XlsDefOption", "XlsDefFile", sFileId)
		End If
		' For example, folder "01" and file "03" give "0103", the same form that GetDefID returns.
		msDefId = sFolderId & sFileId
		mbCancel = False
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		msDefId = ""
		mbCancel = True
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub gridFile_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridFile.DoubleClick
		On Error Resume Next
		With gridFile
			' The MouseRow bounds ignore double-clicks on the header or on empty space below the
			' last row.
			If .MouseRow >= .Rows.Fixed And .MouseRow < .Rows.Count Then
				.Row = .MouseRow
				cmdOK_Click(cmdOK, New System.EventArgs())
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub gridFolder_AfterRowColChange(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridFolder.AfterRowColChange
		Dim sFolderId As String

		On Error Resume Next
		With gridFolder
			' The old row can be the header, for example on the first selection, so both rows are
			' range-checked before their icons change.
			If eventArgs.OldRange.r1 >= .Rows.Fixed And eventArgs.OldRange.r1 < .Rows.Count Then
				.SetCellImage(eventArgs.OldRange.r1, .Cols("FolderName").Index, ils.Images("CloseFolder"))
			End If
			If eventArgs.NewRange.r1 >= .Rows.Fixed And eventArgs.NewRange.r1 < .Rows.Count Then
				.SetCellImage(eventArgs.NewRange.r1, .Cols("FolderName").Index, ils.Images("OpenFolder"))
				sFolderId = ModuleProc.ThatsNull(.Item(eventArgs.NewRange.r1, "FolderId"))
				Call LoadFile(sFolderId)
			End If
		End With
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		Dim i As Integer
		Dim sTmp As String = ""
		Dim sChar As String
		Dim sCode As String

		On Error Resume Next
		If File.Exists(gsMLAppPath & "Help\BookDef.chm") = False Then
			MsgBox("ヘルプファイル(BookDef.chm)が見つかりません。", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "確認メッセージ")
		Else
			With gridFolder
				If .Row >= .Rows.Fixed And .Row < .Rows.Count Then
					sTmp = sTmp & ModuleProc.ThatsNull(.Item(.Row, "FolderId"))
				End If
			End With
			With gridFile
				If .Row >= .Rows.Fixed And .Row < .Rows.Count Then
					sTmp = sTmp & ModuleProc.ThatsNull(.Item(.Row, "FileId"))
				End If
			End With
			' The help topic id is the leading run of digits in folder id plus file id, stopping
			' at the first non-digit; "12A" gives "12", and a leading non-digit gives an empty id.
			sCode = ""
			For i = 1 To Len(sTmp)
				sChar = Mid(sTmp, i, 1)
				Select Case sChar
					Case "0" To "9"
						sCode = sCode + sChar
					Case Else
						Exit For
				End Select
			Next
			Help.ShowHelp(Me, gsMLAppPath & "Help\BookDef.chm", HelpNavigator.TopicId, sCode)
		End If
		' Clearing the form's DialogResult keeps the dialog open after help (Load clears cmdHelp's own).
		Me.DialogResult = System.Windows.Forms.DialogResult.None
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	''' <summary>
	''' Looks up the first entry whose folder id, file id, "_", file name, "_" and content text,
	''' joined, equal sDefPath, and returns that entry's folder id plus file id. For example,
	''' "0103_Name_Text" gives "0103"; no match gives "".
	''' </summary>
	Friend Function GetDefID(ByVal sDefPath As String) As String
		Dim lR As Integer
		Dim sTmp As String

		On Error Resume Next
		For lR = 0 To UBound(gsDefList, 1)
			sTmp = gsDefList(lR, genumDefListCol.eFolderId) & gsDefList(lR, genumDefListCol.eFileId) & "_" & gsDefList(lR, genumDefListCol.eFileName) & "_" & gsDefList(lR, genumDefListCol.eFileNaiyou)
			If sTmp = sDefPath Then
				Exit For
			End If
		Next
		' When the loop runs to the end without Exit For, lR is one past UBound, so this test
		' tells a match from no match.
		If lR <= UBound(gsDefList, 1) Then
			GetDefID = gsDefList(lR, genumDefListCol.eFolderId) & gsDefList(lR, genumDefListCol.eFileId)
		Else
			GetDefID = ""
		End If
	End Function

End Class
