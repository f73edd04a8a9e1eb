' Edits a set of user-defined names kept in the Environ table under IDs 100100 to 101109: five
' characteristic names, five classification titles and 45 classification entries, shown in text
' boxes spread over six panels. On load the rows are read in ID order and placed into the boxes by
' position, and OK deletes that whole ID range and writes it back from the boxes. ShowUserSetting
' shows the form modally and returns mbResult, which only a clean OK sets to True.
Option Strict Off
Option Explicit On
Friend Class dlgEditWoodUser
    Inherits System.Windows.Forms.Form
    Private msTokusei(4) As String
    Private msBunruiTitle(4) As String
    Private msBunrui(44) As String
    Private mbResult As Boolean

    ''' <summary>
    ''' Reads mbResult after ShowDialog returns and before Close, so the outcome of the buttons and
    ''' FormClosing is what the caller gets.
    ''' </summary>
    Friend Function ShowUserSetting() As Boolean
        On Error Resume Next

        Dim b As Boolean

        Me.ShowDialog()

        b = mbResult

        Me.Close()

        If Err.Number Then Err.Clear()

        ShowUserSetting = b
    End Function

    Private Sub dlgEditWoodUser_Load(sender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next

        Dim n As Integer
        Dim sql As String
        Dim fra As Panel
        Dim ctrl As Control
        Dim s As String
        Dim i As Integer

        '//名称設定
        sql = "SELECT SetName FROM Environ " & _
                "WHERE [ID] BETWEEN 100100 AND 101109 " & _
                "ORDER BY [ID];"

        ' Rows are taken by position, not by ID: rows 0 to 4 are characteristics, 5 to 9 titles
        ' and 10 to 54 classifications. This works because the IDs written in cmdOK_Click sort
        ' into exactly that order.
        Using tbl As DataTable = gclsDbSet.DataTable(sql)
            If tbl IsNot Nothing Then
                If tbl.Rows.Count >= 15 Then
                    For n = 0 To 5 - 1
                        msTokusei(n) = ThatsNull(tbl.Rows(n)("SetName"))
                    Next n
                    For n = 0 To 5 - 1
                        msBunruiTitle(n) = ThatsNull(tbl.Rows(n + 5)("SetName"))
                    Next n
                    For n = 0 To 45 - 1
                        msBunrui(n) = ThatsNull(tbl.Rows(n + 10)("SetName"))
                    Next n
                End If
            End If
        End Using

        '//画面に設定
        For n = 1 To 6
            fra = TryCast(Choose(n, Me.fra0, Me.fra1, Me.fra2, Me.fra3, Me.fra4, Me.fra5), Panel)
            For Each ctrl In fra.Controls
                ' The prefixes are tested in this order so that a name like txtBunruiTitle3
                ' matches txtBunruiTitle before the shorter txtBunrui prefix can claim it. Exit
                ' For stops at the first match.
                For i = 1 To 3
                    s = ThatsNull(Choose(i, "txtTokusei", "txtBunruiTitle", "txtBunrui"))
                    If ctrl.Name.ToString.Length > s.Length Then
                        If ctrl.Name.ToString.Substring(0, s.Length) = s Then
                            ' The index is whatever follows the prefix, with underscores removed,
                            ' so txtBunrui_21 gives 21.
                            Dim no As Integer = ThatsNullInt(Replace(ctrl.Name.ToString.Substring(Len(s)), "_", ""))
                            Console.WriteLine(ctrl.Name.ToString & vbTab & s & vbTab & no)
                            Select Case i
                                Case 1
                                    ctrl.Text = msTokusei(no)
                                Case 2
                                    ctrl.Text = msBunruiTitle(no)
                                Case 3
                                    ctrl.Text = msBunrui(no)
                            End Select
                            Exit For
                        End If
                    End If
                Next
            Next
        Next

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Form_Load")
            Err.Clear()
        End If
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdOK_Click(sender As Object, eventArgs As EventArgs) Handles cmdOK.Click
        On Error Resume Next

        Dim rec As DataRow
        Dim n As Integer
        Dim i As Integer

        ' The whole range is cleared first, so the inserts below replace the table's contents
        ' rather than adding to them.
        gclsDbSet.Execute("DELETE FROM Environ " & _
                "WHERE [ID] BETWEEN 100100 AND 101109;")

        '//特性
        For n = 0 To 5 - 1
            rec = gclsDbSet.AddNew("Environ")
            ' Gives IDs 100100, 100200 and so on up to 100500.
            rec("ID") = 100000 + (n + 1) * 100
            rec("SetName") = GetObjectText("txtTokusei", n)
            gclsDbSet.AddUpdate()
        Next n

        '//分類のタイトル
        For n = 0 To 5 - 1
            rec = gclsDbSet.AddNew("Environ")
            ' Gives IDs 100601 to 100605.
            rec("ID") = 100600 + (n + 1)
            rec("SetName") = GetObjectText("txtBunruiTitle", n)
            gclsDbSet.AddUpdate()
        Next n

        '//分類
        For n = 0 To 5 - 1
            For i = 0 To 9 - 1
                rec = gclsDbSet.AddNew("Environ")
                ' Group n and item i map to an ID and a box. For example, n=2 and i=3 give 100000
                ' + 900 + 4 = 100904, read from the box with index 2*9+3 = 21.
                rec("ID") = 100000 + (n + 7) * 100 + (i + 1)
                rec("SetName") = GetObjectText("txtBunrui", n * 9 + i)
                gclsDbSet.AddUpdate()
            Next i
        Next n

        ' Errors are not raised under On Error Resume Next, so the result is only set to success
        ' when no step failed.
        If Err.Number = 0 Then
            mbResult = True
            Me.DialogResult = DialogResult.OK
        End If

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "cmdOK_Click")
            Err.Clear()
        End If
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, eventArgs As EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        mbResult = False
        Me.DialogResult = DialogResult.Cancel

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub dlgEditWoodUser_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next

        ' Only a close with reason UserClosing clears the result.
        If e.CloseReason = CloseReason.UserClosing Then
            mbResult = False
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Searches all six panels for the control named exactly sName followed by the index, for
    ''' example txtTokusei0. It returns "" when there is no such control, and also when the matching
    ''' control's text is empty.
    ''' </summary>
    Private Function GetObjectText(ByVal sName As String, ByVal lIndex As Integer) As String
        Dim fra As Panel
        Dim ctrl As Control
        Dim i As Integer
        Dim j As Integer

        GetObjectText = ""
        For i = 1 To 6
            fra = TryCast(Choose(i, Me.fra0, Me.fra1, Me.fra2, Me.fra3, Me.fra4, Me.fra5), Panel)
            For Each ctrl In fra.Controls
                For j = 1 To 3
                    If ctrl.Name.ToString = sName & ThatsNull(lIndex) Then
                        GetObjectText = ThatsNull(ctrl.Text)
                        Exit For
                    End If
                Next j
                If GetObjectText.ToString.Length > 0 Then Exit For
            Next
            If GetObjectText.ToString.Length > 0 Then Exit For
        Next
    End Function
End Class
