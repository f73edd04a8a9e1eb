Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class DialogFileOpen
    Inherits System.Windows.Forms.Form
    Private msMdbDir As String = ""
    Private mbCancel As Boolean = False
    Private gbStaffMode As Boolean = False
    Private msExplain As String = ""
	
	Private Sub dlgFileOpen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
		hlp.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, 104)
		
		Dim sName As String
		Dim sDirList() As String
		Dim i, j As Short
		' The label height is measured before and after its text is set, so the controls below
		' move by exactly the difference; for example, a label that grows from 13 to 39 moves
		' everything down by 26.
		Dim sw As Integer = lbl.Height
        lbl.Text = msExplain
        sw = lbl.Height - sw
        If sw <> 0 Then
            Me.Height = Me.Height + sw
            lblPath.Top = lblPath.Top + sw
            lst.Top = lst.Top + sw
            cmdOK.Top = cmdOK.Top + sw
            cmdCancel.Top = cmdCancel.Top + sw
        End If

        lblPath.Text = gsAppPath & "File\"
		
		i = 0
		ReDim sDirList(0)
		' Dir with the Directory attribute also returns plain files, so each name is checked again
		' with GetAttr below.
		sName = Dir(gsAppPath & "File\*", FileAttribute.Directory)
		Do While Len(sName)
			If sName = "." Or sName = ".." Then
				'無視
			Else
				If (GetAttr(gsAppPath & "File\" & sName) And FileAttribute.Directory) Then
					ReDim Preserve sDirList(i)
					sDirList(i) = sName
					i = i + 1
				End If
			End If
			sName = Dir()
		Loop 
		For j = LBound(sDirList) To UBound(sDirList)
			If System.IO.File.Exists(gsAppPath & "File\" & sDirList(j) & "\LpExp.mdb") Then
				lst.Items.Add(sDirList(j))
			End If
		Next 
		sDirList = Nothing
		
		' The match ignores case; if no item matches, j ends one past the last index, which the
		' check below detects.
		For j = 0 To lst.Items.Count - 1
			If lst.Items.Item(j).ToString.ToUpper = msMdbDir.ToString.ToUpper Then
				lst.SelectedIndex = j
				Exit For
			End If
		Next 
		
		' Selects the first entry when MdbDir matched nothing, so an item is always selected
		' whenever the list is not empty.
		If lst.Items.Count > 0 And j > lst.Items.Count - 1 Then
			lst.SelectedIndex = 0
		End If
		
		' OK can only be pressed when at least one folder with LpExp.mdb was found.
		cmdOK.Enabled = lst.Items.Count > 0
		
		If Err.Number Then
			If gbStaffMode Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
			End If
			Err.Clear()
		End If
		
		If Err.Number Then
			Err.Clear()
		End If
	End Sub

    Public Property MdbDir() As String
		Get
			On Error Resume Next
			MdbDir = msMdbDir
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
            msMdbDir = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property
    Public Property Cancel() As Boolean
        Get

            On Error Resume Next
            Cancel = mbCancel
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As Boolean)

            On Error Resume Next
			mbCancel = Value
			If Err.Number Then Err.Clear()
		End Set
	End Property
	Public Property Explain() As String
		Get
			
			On Error Resume Next
			Explain = msExplain
			If Err.Number Then Err.Clear()
		End Get
		Set(ByVal Value As String)
			
			On Error Resume Next
			msExplain = Value
			If Err.Number Then Err.Clear()
		End Set
	End Property
	Public Property VisibleCancelButton() As Boolean
		Get
			VisibleCancelButton = cmdCancel.Visible
		End Get
		Set(ByVal Value As Boolean)
			cmdCancel.Visible = Value
			If Value = True Then
				' With cancel visible, OK sits just left of it with an 8-pixel gap; otherwise OK
				' takes the cancel button's place.
				cmdOK.Left = cmdCancel.Left - cmdOK.Width - 8
			Else
				cmdOK.Left = cmdCancel.Left
			End If
		End Set
	End Property
	
    Private Sub ButtonCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        On Error Resume Next

        mbCancel = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub lst_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lst.DoubleClick
        On Error Resume Next
        ' Double-clicking an item does the same as pressing OK.
        Call ButtonOK_Click(cmdOK, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub
    Private Sub ButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        On Error Resume Next

        If lst.Items.Count <= 0 Then
            Exit Sub
        End If

        ' lst.Text is the selected item's text, which becomes the folder name the caller reads
        ' from MdbDir.
        msMdbDir = lst.Text
        mbCancel = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number Then Err.Clear()
    End Sub
	
	Private Sub dlgFileOpen_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		On Error Resume Next
		
		' Closing the window without a result, such as from the title bar, counts as cancel;
		' closing after the OK or Cancel button has set DialogResult is left alone.
		If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso Me.DialogResult = DialogResult.None Then
			mbCancel = True
		End If
		
		If Err.Number Then Err.Clear()
	End Sub
End Class
