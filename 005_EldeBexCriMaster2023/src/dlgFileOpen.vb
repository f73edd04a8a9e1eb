' Lists each subfolder of the application's File directory that holds an LpCri.mdb and lets the
' user pick one. The caller sets MdbDir before showing the form so that Load can preselect it,
' then reads MdbDir and Cancel afterwards. OK, or a double-click, passes the folder to
' CheckMdbVersion, and only a zero result stores the name and closes with OK. GetMdbDir is
' separate from the dialog state: it reads a stored folder name from LpSet.mdb.
Option Strict Off
Option Explicit On

Friend Class dlgFileOpen
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Folder name only, not a full path; it is replaced only when OK passes the version check.
	''' </summary>
	Private msMdbDir As String '単価ﾃﾞｰﾀﾍﾞｰｽﾃﾞｨ ﾚｸﾄﾘ
	''' <summary>
	''' Set True by Cancel or by closing the window without a result, and False only after a
	''' successful OK.
	''' </summary>
	Private mbCancel As Boolean '中止ﾌﾗｸﾞ
	
	Private Sub dlgFileOpen_Load(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
		Dim ii As Integer
		Dim vPath As String
		
		hlp.HelpNamespace = gsAppPath & "Help\EditCri.chm"
		hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
		hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpId.eFileOpen).ToString)
		
		lblPath.Text = gsAppPath & "File\"
		
		Dim dirs() As String
		dirs = IO.Directory.GetDirectories(gsAppPath & "File")
		For ii = 0 To dirs.GetUpperBound(0)
			' A folder without LpCri.mdb is never listed, and only its last path part is shown.
			If System.IO.File.Exists(dirs(ii) & "\" & "LpCri.mdb") Then
				vPath = System.IO.Path.GetFileName(dirs(ii))
				lst.Items.Add((vPath))
			End If
		Next ii
		
		dirs = Nothing
		
		For ii = 0 To lst.Items.Count - 1
			' The comparison ignores case, so a stored "abc" selects a folder listed as "ABC".
			If UCase(ThatsNull(lst.Items.Item(ii))) = UCase(msMdbDir) Then
				lst.SelectedIndex = ii
				Exit For
			End If
		Next ii
		
		' When no name matches, the loop runs out with ii equal to Items.Count, so the first
		' folder is selected instead; an empty list keeps no selection.
		If lst.Items.Count > 0 And ii > lst.Items.Count - 1 Then
			lst.SelectedIndex = 0
		End If
		
		cmdOK.Enabled = lst.Items.Count > 0
		
		' Under Resume Next, a failure such as a missing File folder ends up here, and it is shown
		' only in staff mode.
		If Err.Number <> 0 Then
			If gbStaffMode = True Then
				MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
			End If
			
			Err.Clear()
		End If
		
    End Sub

    Friend Function GetMdbDir() As String
        On Error Resume Next

        Dim vPath As String = ""
        Dim cDb As New classHandleDatabase

        cDb.ConnectionPath = gsAppPath & "File\LpSet.mdb"
        ' Empty result if row ID 110 is missing, its SetName is null, or the query fails.
        Using dt as DataTable = cDb.DataTable("SELECT SetName FROM Environ WHERE [ID]=110;")
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                If IsDBNull(dt.Rows(0)("SetName")) = False Then
                    vPath = ThatsNull(dt.Rows(0)("SetName"))
                End If
            End If
        End Using
        cDb.ConnectionClose("", True)
        cDb.ConnectionDispose()
        cDb = Nothing

        Return vPath

    End Function
	Friend Property MdbDir() As String
		Get
			On Error Resume Next
			
			MdbDir = msMdbDir
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As String)
			On Error Resume Next
			
			msMdbDir = Value
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property
	Friend Property Cancel() As Boolean
		Get
			On Error Resume Next
			
			Cancel = mbCancel
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Get
		Set(ByVal Value As Boolean)
			On Error Resume Next
			
			mbCancel = Value
			
			If Err.Number <> 0 Then
				Err.Clear()
			End If
		End Set
	End Property
	
	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error Resume Next
		
		mbCancel = True
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If
		
    End Sub

    Private Sub lst_DoubleClick(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles lst.DoubleClick
		
		On Error Resume Next
		
		' Double-clicking takes exactly the same validation path as OK.
		cmdOK_Click(cmdOK, New System.EventArgs())
		
		If Err.Number <> 0 Then
			Err.Clear()
		End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        On Error Resume Next

        Dim vPath As String

        If lst.Items.Count < 1 Then Exit Sub

        vPath = gsAppPath & "File\" & lst.Text & "\"

        ' A nonzero result from the version check leaves msMdbDir and mbCancel unchanged, and the
        ' dialog open for another folder (cmdOK carries no DialogResult).
        If CheckMdbVersion(vPath) <> 0 Then Exit Sub

        msMdbDir = lst.Text
        mbCancel = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub dlgFileOpen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        On Error Resume Next

        ' Buttons set DialogResult first, so only a title-bar or system close with no result
        ' counts as a cancel.
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult = DialogResult.None Then
            mbCancel = True
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub
End Class
