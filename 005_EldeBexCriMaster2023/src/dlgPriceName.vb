' A modal dialog that lets the user edit ten price-type names in a two-column grid. The caller
' fills the names with SetPriceNameAll, calls ShowForm, then reads them back with GetPriceNameAll,
' and msPriceName is the state all three share. Load copies the array into the grid rows. OK
' checks lengths, then copies grid text back into the array. Cancel, or closing the window without
' a result, marks the dialog cancelled, so ShowForm returns True only when OK changed at least one
' name.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Friend Class dlgPriceName
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to True by cmdOK_Click when any name differs from the stored one; nothing in this class
    ''' resets it.
    ''' </summary>
    Private mbNeedSave As Boolean
    Private msPriceName(9) As String
    ''' <summary>
    ''' Starts True, so any way of closing other than a changing OK reports cancellation.
    ''' </summary>
    Private mbCancel As Boolean = True

    Friend Function ShowForm() As Boolean
        On Error Resume Next
        ShowDialog()
        ' Pressing OK without editing anything still returns False, because cmdOK_Click sets
        ' mbCancel to Not bChangeAnything.
        ShowForm = Not mbCancel
        If Err.Number <> 0 Then Err.Clear()
    End Function

    Private Sub dlgPriceName_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error Resume Next

        Dim I As Integer
        Dim cs As CellStyle = Nothing

        'ヘルププロバイダ設定
        hlp.HelpNamespace = mdlMain.gsAppPath & "Help\EditCri.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, mdlProc.ThatsNullNum(mdlMain.genumHelpId.ePriceName).ToString)

        With gridCriName
            .BeginUpdate()
            .Cols.Count = 2
            .Item(0, 0) = ""
            .Item(0, 1) = "単価種別の名称"

            .Cols(0).TextAlign = TextAlignEnum.LeftCenter
            .Cols(1).TextAlign = TextAlignEnum.LeftCenter
            .Rows(0).TextAlign = TextAlignEnum.CenterTop
            .Cols(0).Width = .ClientSize.Width / 4
            ' Sizes the grid so every row fits without scrolling: row height times row count, plus
            ' the border taken by Height minus ClientSize.Height. For example, 11 rows of 20 px
            ' with a 4 px border give 224 px.
            .Height = .Rows.DefaultSize * .Rows.Count + (.Height - .ClientSize.Height)

            ' Row labels are one-based, so index 0 appears as 単価1 and index 9 as 単価10.
            For I = 0 To 9
                .Item(I + .Rows.Fixed, 0) = "単価" & I + 1
                .Item(I + .Rows.Fixed, 1) = msPriceName(I)
            Next
            .EndUpdate()
        End With
        If Err.Number <> 0 Then
            ' Errors are shown only in staff mode; otherwise they are cleared silently.
            If gbStaffMode Then VB.MsgBox(Err.Description, VB.MsgBoxStyle.OkOnly + VB.MsgBoxStyle.Critical, "Form_Load")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Dim sErrMsg As String = ""
        Dim I As Integer, J As Integer, iRow As Integer
        Dim vNyuryoku As Object

        Dim bChangeAnything As Boolean
        On Error Resume Next
        With gridCriName

            ' The first pass checks every row before the second pass copies anything, so a
            ' rejected name leaves msPriceName completely unchanged.
            iRow = .Rows.Fixed
            For I = 0 To 9
                For J = 1 To 1
                    vNyuryoku = .Item(iRow, J)
                    ' An empty cell has length 0 and passes. A name of 65 characters or more
                    ' fails, and only the first row that fails is reported.
                    If VB.Len(vNyuryoku) > 64 Then
                        sErrMsg = "単価" & I + 1 & "の名称が長すぎます。"
                    End If
                    If VB.Len(sErrMsg) Then
                        .Row = iRow
                        .Focus()
                        VB.MsgBox(sErrMsg, VB.MsgBoxStyle.OkOnly + VB.MsgBoxStyle.Critical, "入力エラー")
                        ' cmdOK carries no DialogResult (Mono starts closing the moment one is set),
                        ' so the dialog stays open and the too-long name can be corrected.
                        DialogResult = System.Windows.Forms.DialogResult.None
                        Exit Sub
                    End If
                Next
                iRow = iRow + 1
            Next

            ' Cells are read through ThatsNull so they compare as text with the stored names; each
            ' differing row is copied and flags a change.
            iRow = .Rows.Fixed
            For I = 0 To 9
                If msPriceName(I) <> mdlProc.ThatsNull(.Item(iRow, 1)) Then
                    msPriceName(I) = mdlProc.ThatsNull(.Item(iRow, 1))
                    bChangeAnything = True
                End If
                iRow = iRow + 1
            Next
        End With
        If bChangeAnything Then
            mbNeedSave = True
        End If

        ' OK with nothing changed is reported to the caller as a cancel, even though DialogResult
        ' becomes OK.
        mbCancel = Not bChangeAnything

        DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then
            If gbStaffMode Then VB.MsgBox(Err.Description, VB.MsgBoxStyle.OkOnly + VB.MsgBoxStyle.Critical, "cmdOK_Click")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub gridCriName_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridCriName.AfterEdit
        On Error Resume Next
        ' The IME is switched on again here, on Enter and on RowColChange, so Japanese input stays
        ' active while moving and editing.
        gridCriName.ImeMode = System.Windows.Forms.ImeMode.On
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub gridCriName_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridCriName.Enter
        On Error Resume Next
        gridCriName.ImeMode = System.Windows.Forms.ImeMode.On
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub gridCriName_RowColChange(ByVal sender As Object, ByVal e As EventArgs) Handles gridCriName.RowColChange
        On Error Resume Next
        gridCriName.ImeMode = System.Windows.Forms.ImeMode.On
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub dlgPriceName_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next
        ' Only user closes that carry no DialogResult, such as the title-bar close box, count as
        ' cancel. A close after OK already has DialogResult.OK and keeps the value cmdOK_Click
        ' set.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing AndAlso DialogResult = DialogResult.None Then
            mbCancel = True
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        mbCancel = True
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub gridCriName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridCriName.KeyDown
        On Error Resume Next
        Dim s As String
        On Error Resume Next
        With gridCriName
            ' Keys are handled only on data rows, never on the fixed header row.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then

                Select Case e.KeyCode
                    Case Keys.Delete
                        ' The text is cleared through the editor, so finishing the edit runs
                        ' gridCriName_ValidateEdit, which refuses an empty name.
                        .StartEditing()
                        .Editor.Text = ""
                    Case Keys.C
                        If e.Control Then
                            ' An empty cell is not copied, so the clipboard keeps its previous
                            ' contents.
                            If mdlProc.ThatsNull(.Item(.Row, .Col)) <> "" Then
                                My.Computer.Clipboard.SetText(mdlProc.ThatsNull(.Item(.Row, .Col)))
                            End If
                        End If
                    Case Keys.V
                        If e.Control Then
                            s = My.Computer.Clipboard.GetText
                            Dim iTab As Integer = VB.InStr(1, s, vbTab)
                            ' Keeps only the text before the first tab or line break, so a multi-cell copy
                            ' pastes just its first cell. For example, "A<Tab>B" becomes "A".
                            If iTab > 0 Then s = VB.Left(s, iTab - 1)
                            ' CR and LF are cut separately, so CRLF, a lone CR and a lone LF all
                            ' end the pasted text at the first line.
                            Dim iBreak As Integer = VB.InStr(1, s, vbCr)
                            If iBreak > 0 Then s = VB.Left(s, iBreak - 1)
                            iBreak = VB.InStr(1, s, vbLf)
                            If iBreak > 0 Then s = VB.Left(s, iBreak - 1)
                            ' If the clipboard is empty, or begins with a tab or line break, no
                            ' edit is started.
                            If s <> "" Then
                                .StartEditing()
                                .Editor.Text = s
                            End If
                        End If
                    Case Keys.X
                        If e.Control Then
                            ' Ctrl+X calls this same handler twice with made-up key events: first
                            ' as Ctrl+C to copy the cell, then as Delete to clear it.
                            gridCriName_KeyDown(gridCriName, New System.Windows.Forms.KeyEventArgs(Keys.C Or Keys.Control))
                            gridCriName_KeyDown(gridCriName, New System.Windows.Forms.KeyEventArgs(Keys.Delete))
                        End If

                End Select

            End If
        End With

        If Err.Number <> 0 Then
            If gbStaffMode Then VB.MsgBox(Err.Description, VB.MsgBoxStyle.OkOnly + VB.MsgBoxStyle.Critical, "grid_KeyDown")
            Err.Clear()
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub gridCriName_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles gridCriName.ValidateEdit
        With gridCriName
            ' Rejects an empty name and keeps the editor open. This handler has no On Error, so
            ' errors here are not swallowed.
            If VB.Len(.Editor.Text) = 0 Then
                VB.MsgBox("名称を入力してください。", VB.MsgBoxStyle.OkOnly, "確認メッセージ")
                e.Cancel = True
            End If
        End With
    End Sub

    Friend Sub SetPriceNameAll(ByRef sPriceName() As String)
        Dim i As Integer
        ' Copies only when the caller's array has exactly ten elements; any other length is
        ' ignored without notice.
        If Me.msPriceName.Length = sPriceName.Length Then
            For i = 0 To Me.msPriceName.Length - 1

                Me.msPriceName(i) = sPriceName(i)

            Next


        End If
    End Sub

    Friend Sub GetPriceNameAll(ByRef sPriceName() As String)
        Dim i As Integer
        ' The caller must supply an array of ten elements; with any other length it gets nothing
        ' back and is not told.
        If Me.msPriceName.Length = sPriceName.Length Then
            For i = 0 To Me.msPriceName.Length - 1

                sPriceName(i) = Me.msPriceName(i)

            Next


        End If
    End Sub
End Class
