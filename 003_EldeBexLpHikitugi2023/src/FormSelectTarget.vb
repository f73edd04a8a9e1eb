' Lets the user pick a data folder under the application's File folder. On load, RefreshSource
' lists each subfolder that holds at least one of LpCri.mdb, LpExp.mdb or LpVal.mdb, and
' preselects the folder matching the current gsTargetDataPath. OK writes the chosen folder back
' into gsTargetDataPath and closes the dialog with OK; Cancel closes it with Cancel.
Imports System.IO

Friend Class FormSelectTarget

    '=== 20060621 ===
    Private Sub FormSelectTarget_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        '引継元を探す
        Call RefreshSource()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub RefreshSource()
        On Error Resume Next
        Dim sDirNames(0) As String

        ListSource.Items.Clear()

        Dim iCnt2 As Integer
        Dim sDirName As String
        Dim iFileCnt As Integer
        Dim iMax As Integer
        Dim sDirs() As String

        ' Only the folder names are kept, each with a trailing backslash, so that an item can be
        ' appended to the File path and compared with gsTargetDataPath.
        sDirs = Directory.GetDirectories(gsTargetAppPath & "File\")
        iMax = sDirs.Length - 1
        For iCnt2 = 0 To iMax
            If sDirs(iCnt2).Length > 0 Then
                sDirName = Path.GetFileName(sDirs(iCnt2))
                iFileCnt = iFileCnt + 1
                ' sDirNames starts with one slot, so the first ReDim keeps size 1. After that the
                ' array grows by one slot per folder, and iFileCnt counts the stored names.
                ReDim Preserve sDirNames(iFileCnt - 1)
                sDirNames(iFileCnt - 1) = sDirName & "\"
            End If
        Next iCnt2

        For iCnt2 = 0 To iFileCnt - 1
            Dim iCntTemp As Integer
            iCntTemp = 0
            ' A folder qualifies when any one of the three database files exists; for example, a
            ' folder holding only LpVal.mdb gives iCntTemp 1 and is listed.
            If File.Exists(gsTargetAppPath & "File\" & sDirNames(iCnt2) & "LpCri.mdb") = True Then
                iCntTemp = iCntTemp + 1
            End If
            If File.Exists(gsTargetAppPath & "File\" & sDirNames(iCnt2) & "LpExp.mdb") = True Then
                iCntTemp = iCntTemp + 1
            End If
            If File.Exists(gsTargetAppPath & "File\" & sDirNames(iCnt2) & "LpVal.mdb") = True Then
                iCntTemp = iCntTemp + 1
            End If
            If iCntTemp > 0 Then
                ListSource.Items.Add(sDirNames(iCnt2))
                ' For a match, gsTargetDataPath must end with a backslash; a folder named 2022
                ' matches only a path ending in File\2022\.
                If gsTargetAppPath & "File\" & sDirNames(iCnt2) = gsTargetDataPath Then
                    ListSource.SelectedIndex = ListSource.Items.Count - 1
                End If
            End If
        Next

        If ListSource.Items.Count >= 1 Then
            ' If no folder matched gsTargetDataPath, the last listed folder is selected by
            ' default.
            If ListSource.SelectedIndex = -1 Then
                ListSource.SelectedIndex = ListSource.Items.Count - 1
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        On Error Resume Next

        ' The stored path is the File folder plus the item text, trailing backslash included,
        ' which is the same form RefreshSource matches against on the next load.
        gsTargetDataPath = gsTargetAppPath & "File\" & ThatsNull(ListSource.Items.Item(ListSource.SelectedIndex))

        Me.DialogResult = Windows.Forms.DialogResult.OK
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        On Error Resume Next

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub
End Class
