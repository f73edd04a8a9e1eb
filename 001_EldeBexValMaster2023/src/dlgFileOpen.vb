' A modal dialog that lists the subfolders of the application's File folder that contain
' LpVal.mdb, preselects the one matching MdbDir, and returns the chosen folder name. Callers set
' MdbDir, call G_Show, then read Cancel and MdbDir. OK accepts a folder only when CheckMdbVersion
' returns 0 for it. GetMdbDir separately reads a stored folder name from LpSet.mdb.
Option Strict Off
Option Explicit On
Imports System.IO
Friend Class dlgFileOpen
#Region "定数宣言"
#End Region
#Region "クラス変数宣言"
	Private msMdbDir As String
	Private mbCancel As Boolean
#End Region
#Region "フォーム変数宣言"
#End Region

#Disable Warning BC42105 ' 関数にすべての制御パスから値が返されるとは限らない
	Friend Function GetMdbDir() As String
On Error GoTo HANDLER
		
		' MDBディレクトリ属性の名前を取得
		Dim objHandle As classHandleDatabase : objHandle = New classHandleDatabase
		Dim sReturn As String : sReturn = ""
		
		' M_ENVIRONから直接取得
		objHandle.ConnectionPath = gsAppPath & "File\LpSet.mdb"
		' Reads the SetName column of the Environ row whose ID is 110.
		sReturn = objHandle.ExecuteScalarStr("SELECT SetName FROM Environ WHERE [ID]=110;")
		' M_ENVIRONから直接取得end
		
		objHandle.ConnectionClose("", True)
		objHandle = Nothing
		GetMdbDir = sReturn
		
		Exit Function
' On failure the function value is never assigned, so the caller receives Nothing instead of a
' string.
HANDLER: 
		objHandle = Nothing
		Err.Clear()
	End Function
#Enable Warning BC42105 ' 関数にすべての制御パスから値が返されるとは限らない
	
	' 選択されたMDBディレクトリ名
	Friend Property MdbDir() As String
		Get
			On Error Resume Next
			
			MdbDir = msMdbDir
			
			If Err.Number <> 0 Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			msMdbDir = Value
			
			If Err.Number <> 0 Then Err.Clear()
		End Set
	End Property
	
	' キャンセルフラグ
	Friend Property Cancel() As Boolean
		Get
			On Error Resume Next
			
			Cancel = mbCancel
			
			If Err.Number <> 0 Then Err.Clear()
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			
			mbCancel = Value
			
			If Err.Number <> 0 Then Err.Clear()
		End Set
	End Property
#Enable Warning BC42105 ' 関数にすべての制御パスから値が返されるとは限らない
	
	Friend Sub G_Show()
		On Error Resume Next
		
		' Blocks until cmdOK or cmdCancel sets DialogResult or the user closes the window.
		Me.ShowDialog()
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub

#Enable Warning BC42105 ' 関数にすべての制御パスから値が返されるとは限らない
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		On Error Resume Next
		
		' Cancel is read by the caller after G_Show returns.
		mbCancel = True
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub

#Disable Warning BC42105 ' 関数にすべての制御パスから値が返されるとは限らない
	
	Private Sub lst_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lst.DoubleClick
		On Error Resume Next
		
		' Double-clicking goes through the same OK path, including the version check.
		Call cmdOK_Click(cmdOK, New System.EventArgs())
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		On Error Resume Next
		Dim sDir As String
		
		' With an empty list there is nothing to accept and the dialog stays open.
		If lst.Items.Count < 1 Then Exit Sub
		
		' MDBがVer5以降であるかをチェックする
		sDir = gsAppPath & "File\" & lst.Text & "\"
		' A nonzero result keeps the dialog open and leaves msMdbDir unchanged.
		If mdlMain.CheckMdbVersion(sDir) <> 0 Then
			Exit Sub
		End If
		
		msMdbDir = lst.Text
		mbCancel = False
		' Setting DialogResult closes the modal dialog and returns control to G_Show.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub

	Private Sub frmFileOpen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		Dim sDir As String
		Dim lCount As Integer
		Dim saDir() As String
		Dim i As Integer
		
		lblPath.Text = gsAppPath & "File\"
		
		'フォルダのサーチ
		ReDim saDir(0)
		' Dir with the Directory attribute also returns plain files, so each entry is checked
		' again with GetAttr below.
		sDir = Dir(gsAppPath & "File\*", Microsoft.VisualBasic.FileAttribute.Directory)
		
		While Len(sDir) > 0
			
			' Skips the current and parent directory entries.
			If sDir = "." Or sDir = ".." Then GoTo NEXTDIR
			
			'親ディレクトリは、無視します
			If (GetAttr(gsAppPath & "File\" & sDir) And Microsoft.VisualBasic.FileAttribute.Directory) = Microsoft.VisualBasic.FileAttribute.Directory Then
				' The array grows by one slot for each directory found.
				ReDim Preserve saDir(lCount)
				saDir(lCount) = sDir
				lCount = lCount + 1
			End If
			
NEXTDIR: 
			sDir = Dir()
			'次のフォルダ
		End While
		
		'フォルダをリストボックスに追加
		For i = LBound(saDir) To UBound(saDir)
			' Only folders that hold LpVal.mdb are offered.
			If File.Exists(gsAppPath & "File\" & saDir(i) & "\LpVal.mdb") Then
				lst.Items.Add(saDir(i))
			End If
		Next 
		
		Erase saDir
		
		' The match ignores case. If nothing matches, i ends at Items.Count, which is past the
		' last index, so the first item is selected. For example, with 3 items and no match, i is
		' 3, which is greater than 2.
		With lst
			For i = 0 To .Items.Count - 1
				If .Items(i).ToString.ToUpper = msMdbDir.ToString.ToUpper Then
					.SelectedIndex = i
					Exit For
				End If
			Next 
			
			'見つからないときは先頭
			If .Items.Count > 0 And i > .Items.Count - 1 Then .SelectedIndex = 0
		End With
		
		'有効無効
		cmdOK.Enabled = lst.Items.Count > 0
		
		' Load errors are shown only in staff mode.
		If Err.Number <> 0 Then
			If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
			Err.Clear()
		End If
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub
	
	Private Sub frmFileOpen_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		
		' Closing the window without OK counts as a cancel.
		If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing And DialogResult <> DialogResult.OK Then mbCancel = True
		
		If Err.Number <> 0 Then Err.Clear()
	End Sub
End Class
