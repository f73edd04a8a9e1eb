''' <summary>
''' Renumbers or clears the Index column of the Cri table, then refreshes the list on frmTop. OK
''' chooses by opt0: Set123 numbers Cri rows within each Cri_Ind code range (ID above 10000, taken
''' in ID order), while SetNull sets every Index to NULL. mbCancel is shared between the numbering
''' loop and the Cancel button. While it is True, Cancel just closes the dialog; once Set123 sets it
''' False, Cancel asks for confirmation and sets it True, which the loop notices after DoEvents.
''' </summary>
Friend Class dlgRowNumber

  Dim mbCancel As Boolean

  Private Sub dlgRowNumber_Load(
        ByVal sender As System.Object,
        ByVal eventArgs As System.EventArgs
    ) Handles MyBase.Load

    On Error Resume Next

    mbCancel = True
    lbl.Text = ""

    If Err.Number Then
      Err.Clear()
    End If
  End Sub

  Private Sub cmdCancel_Click(
        ByVal sender As System.Object,
        ByVal eventArgs As System.EventArgs
    ) Handles cmdCancel.Click

    On Error Resume Next

    Dim ans As Integer

    If mbCancel Then
      Me.Close()
    Else
      ans = MsgBox("処理を中止します。", MsgBoxStyle.OkCancel, "確認メッセージ")
      ' Setting the flag only stops the numbering at its next range; the dialog stays open.
      If ans = vbOK Then mbCancel = True
    End If

    If Err.Number Then
      Err.Clear()
    End If
  End Sub

  Private Sub cmdOK_Click(
        ByVal sender As System.Object,
        ByVal eventArgs As System.EventArgs
    ) Handles cmdOK.Click

    On Error Resume Next

    Me.Cursor = Cursors.WaitCursor
    cmdOK.Enabled = False

    If opt0.Checked Then
      Set123()
    Else
      SetNull()
    End If

    Me.Close()

    ' 画面更新
    frmTop.RefreshList("", False)

    Me.Cursor = Cursors.Default

    If Err.Number Then
      Err.Clear()
    End If
  End Sub

  Private Sub SetNull()

    On Error Resume Next

    gclsDbCri.Execute("UPDATE Cri SET [Index]=NULL;")

    If Err.Number Then
      MsgBox(Err.Description, MsgBoxStyle.Critical, "SetNull")
      Err.Clear()
    End If
  End Sub

  Private Sub Set123()

    On Error Resume Next

    Dim dtbl As DataTable

    Dim IdxCnt As Integer
    Dim strStrtCode As String
    Dim strEndCode As String
    Dim strCode As String
    Dim fg As Boolean

    Dim strSQL As String

    On Error GoTo ErrorHandler

    mbCancel = False

    dtbl = gclsDbCri.EditTable("SELECT * FROM Cri")

    strSQL = "SELECT " & _
                "[StrtCode]," & _
                "[EndCode] " & _
              "FROM Cri_Ind " & _
              "WHERE " & _
              "[ID]>10000 " & _
              "ORDER BY [ID];"

    Using rs As DataTable = gclsDbCri.DataTable(strSQL)

      If rs IsNot Nothing Then
        If rs.Rows.Count > 0 Then

          Dim totalCount = rs.Rows.Count
          Dim currentCount = 0

          For ixRs = 0 To rs.Rows.Count - 1
            ' DoEvents lets a pending Cancel click run and set mbCancel before the next range is
            ' processed.
            Windows.Forms.Application.DoEvents()

            If mbCancel Then
              Exit For
            End If

            strStrtCode = ThatsNull(rs.Rows(ixRs)("StrtCode"))
            strEndCode = ThatsNull(rs.Rows(ixRs)("EndCode"))

            currentCount += 1
            lbl.Text = CStr(currentCount) & " / " & CStr(totalCount)
            lbl.Refresh()

            ' Numbering restarts at 1 for each range, and a row's code must be at least StrtCode
            ' and below EndCode. For a range "A100" to "A200", codes A100, A150 and A200 get 1, 2,
            ' and then the loop stops at A200.
            IdxCnt = 0
            fg = False
            For ix1 = 0 To dtbl.Rows.Count - 1
              strCode = ThatsNull(dtbl.Rows(ix1)("Code"))

              If strCode >= strStrtCode And strCode < strEndCode Then
                fg = True
                IdxCnt = IdxCnt + 1
                dtbl.Rows(ix1)("Index") = IdxCnt
                ' Each matching row is written back as soon as it is numbered.
                gclsDbCri.EditTableUpdateNotClose()
              Else
                ' Only the first contiguous run of matching Cri rows is numbered; the first
                ' non-match after a match ends the scan.
                If fg Then
                  Exit For
                End If
              End If
            Next
          Next

        End If
      End If

    End Using

    gclsDbCri.EditEnd()
    Exit Sub

ErrorHandler:
    ' The edit table is ended on the error path too.
    gclsDbCri.EditEnd()
    MsgBox(Err.Description, MsgBoxStyle.Critical, "Set123")
    Err.Clear()

    If Err.Number Then
      Err.Clear()
    End If
  End Sub

End Class
