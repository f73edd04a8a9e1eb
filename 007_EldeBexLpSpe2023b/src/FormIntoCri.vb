' Runs a modal search dialog over Cri records. ShowCriDetail stores the code and unit, shows the
' form, and returns msCriDetail once the form closes; the cancel button empties that value first.
' The find button calls FindCri. Search text comes from the cboFind0 and cboFind1 combos.
' CheckInputError flags empty or punctuated input, GetSqlFindNameStand turns the text into a WHERE
' fragment, and SetCombo and WriteFindHistory keep recent search strings most-recent-first. The
' cancel and stop buttons both write mnFindStop, with different values.
Partial Friend Class FormIntoCri
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' These ten history menu items and the ChangeViewKB items below are wired through WithEvents,
	''' so handlers can attach to them with Handles clauses.
	''' </summary>
	Private WithEvents MenuCriIndexHistoryItem7 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem8 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem9 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem10 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem1 As ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem2 As ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem3 As ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem4 As ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem5 As ToolStripMenuItem
    Private WithEvents MenuCriIndexHistoryItem6 As ToolStripMenuItem
    Private WithEvents MenuTab As MenuStrip
    Private WithEvents MenuCriChangeViewKBItem1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem3 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem4 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem5 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem6 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem7 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem8 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem9 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem10 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem11 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem12 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem13 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem14 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem15 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem16 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKB As ContextMenuStrip

    Private WithEvents MenuCriChangeViewKBItem28 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem29 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem30 As System.Windows.Forms.ToolStripMenuItem
    Public Function ShowCriDetail(ByVal sCode As String, ByVal sUnit As String) As String
        msCode = sCode
        msUnit = sUnit

        ' ShowDialog blocks until the form closes, so msCriDetail is read only after the buttons
        ' have had their chance to set it.
        Me.ShowDialog()
        ShowCriDetail = msCriDetail
    End Function
    ''' <summary>
    ''' Index 0 selects cboFind0 and any other value selects cboFind1. The current text is added
    ''' only if no item already equals it.
    ''' </summary>
    Private Sub SetCombo(ByVal Index As Integer)
        On Error Resume Next

        Dim i As Integer
        Dim c2 As ComboBox
        If Index = 0 Then
            c2 = Me.cboFind0
        Else
            c2 = Me.cboFind1
        End If
        With c2
            For i = 0 To .Items.Count - 1
                If ThatsNull(c2.Items(i)) = .Text Then Exit For
            Next i
            ' If the loop finished without Exit For, i equals Items.Count, so this test means no
            ' match was found.
            If i > .Items.Count - 1 Then
                .Items.Insert(0, .Text)
                ' New text goes to the top, and the oldest item at the bottom is dropped, so the
                ' list holds at most 20 entries.
                If .Items.Count > 20 Then .Items.RemoveAt(.Items.Count - 1)
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub ButtonCancel_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Emptying msCriDetail makes ShowCriDetail return an empty string when the dialog is
        ' cancelled.
        msCriDetail = ""
        ' MsgBoxResult.Cancel is a different value from the 1 that cmdFind1 writes, so code that
        ' reads mnFindStop can tell cancel from stop.
        mnFindStop = MsgBoxResult.Cancel
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Keeps a most-recent-first list in _Public rows with IDs nStart to nEnd. nEnd is ByRef and
    ''' may be moved to the position of an existing duplicate.
    ''' </summary>
    Private Sub WriteFindHistory(ByRef sFind As String, ByRef nStart As Integer, ByRef nEnd As Integer)
        On Error Resume Next

        Dim strSql As String
        Dim nRowsCount As Integer

        strSql = "SELECT ID FROM _Public WHERE ([ID] BETWEEN " & nStart & " AND " & nEnd & ") AND " _
            & "      [LclStr1] = '" & Replace(sFind, "'", "''") & "';"


        ' If sFind already sits in the range, that row becomes the one to remove. For example,
        ' with nStart=100, nEnd=119 and the text at 105, nEnd becomes 105.
        Using ds = gclsDbWork.DataTable(strSql)
            If Not (ds Is Nothing) Then
                If ds.Rows.Count > 0 Then
                    If Not IsDBNull(ds.Rows(0)("Id")) Then
                        nEnd = ThatsNullInt(ds.Rows(0)("Id"), 0)
                    End If
                End If
            End If
        End Using

        ' This removes either the duplicate or the oldest slot (ID nEnd), which frees the ID that
        ' the shift below moves into.
        strSql = "DELETE * FROM _Public WHERE [ID] = " & nEnd & ";"
        gclsDbWork.Execute(strSql)

        ' Descending order moves the highest ID first, into the freed slot, so no update collides
        ' with an ID still in use. In the example, rows 104 to 100 become 105 to 101.
        strSql = "SELECT * FROM _Public WHERE [ID] >= " & nStart & " AND " _
            & "[ID] < " & nEnd & " ORDER BY [ID] DESC;"


        Using ds = gclsDbWork.DataTable(strSql)
            If Not (ds Is Nothing) Then
                If ds.Rows.Count > 0 Then
                    nRowsCount = 0
                    For i As Integer = 0 To ds.Rows.Count - 1
                        ' The shift stops after 1000 rows, whatever the size of the range.
                        If nRowsCount >= 1000 Then Exit For

                        gclsDbWork.Execute("UPDATE _Public SET [ID]=[ID]+1 WHERE  [ID] = " _
                                   & ThatsNull(ds.Rows(i)("ID")) & ";")
                        nRowsCount = nRowsCount + 1
                    Next i
                End If
            End If
        End Using

        ' The search text is written at nStart, the front of the list, after the shift has left
        ' that ID free.
        strSql = "INSERT INTO _Public(ID, Result, LclStr1) VALUES (" & nStart & " , 0, '" & Replace(sFind, "'", "''") & "');"
        gclsDbWork.Execute(strSql)

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Index 1 matches name or stand, and Index 2 also matches Cri_Base.県Code. Any other Index
    ''' returns an empty string.
    ''' </summary>
    Private Function GetSqlFindNameStand(ByVal Index As Integer) As String
        Dim sSql As String = ""
        On Error Resume Next

        Dim sFind0 As String = Replace(cboFind0.Text, "'", "''")
        Dim sFind1 As String = Replace(cboFind1.Text, "'", "''")

        Select Case Index
            Case 1
                If Len(cboFind0.Text) Then sSql = sSql & "(INSTR(Cri.cName,'" & sFind0 & "') OR INSTR(Cri.cStand,'" & sFind0 & "'))"
                If Len(cboFind1.Text) Then
                    ' The two terms are joined by whatever text cboCase shows, placed between them
                    ' as a SQL operator.
                    If Len(sSql) Then sSql = sSql & " " & cboCase.Text & " "
                    sSql = sSql & "(INSTR(Cri.cName,'" & sFind1 & "') OR INSTR(Cri.cStand,'" & sFind1 & "'))"
                End If
                ' With both boxes empty the fragment is "1", a condition that is true for every
                ' row.
                If Len(sSql) = 0 Then sSql = "1"

            Case 2
                sSql = ""
                If Len(cboFind0.Text) Then sSql = sSql & "(INSTR(Cri_Base.県Code,'" & sFind0 & "') OR INSTR(Cri.cName,'" & sFind0 & "') OR INSTR(Cri.cStand,'" & sFind0 & "'))"
                If Len(cboFind1.Text) Then
                    If Len(sSql) Then sSql = sSql & " " & cboCase.Text & " "
                    sSql = sSql & "(INSTR(Cri_Base.県Code,'" & sFind1 & "') OR INSTR(Cri.cName,'" & sFind1 & "') OR INSTR(Cri.cStand,'" & sFind1 & "'))"
                End If
                If Len(sSql) = 0 Then sSql = "1"
        End Select

        GetSqlFindNameStand = sSql

        If Err.Number Then Err.Clear()
    End Function

    Private Function CheckInputError() As Boolean
        Dim Ret As Boolean
        ' The return value is set to True first, so each later "Ret Or CheckInputError" evaluates
        ' to True. The result is True when both boxes are empty or either box contains ', comma, (
        ' or ).
        CheckInputError = True

        On Error Resume Next

        Ret = False
        If Len(cboFind0.Text) = 0 And Len(cboFind1.Text) = 0 Then Ret = Ret Or True
        If InStr(cboFind0.Text, "'") Then Ret = Ret Or True
        If InStr(cboFind0.Text, ",") Then Ret = Ret Or CheckInputError
        If InStr(cboFind0.Text, "(") Then Ret = Ret Or CheckInputError
        If InStr(cboFind0.Text, ")") Then Ret = Ret Or CheckInputError

        If InStr(cboFind1.Text, "'") Then Ret = Ret Or CheckInputError
        If InStr(cboFind1.Text, ",") Then Ret = Ret Or CheckInputError
        If InStr(cboFind1.Text, "(") Then Ret = Ret Or CheckInputError
        If InStr(cboFind1.Text, ")") Then Ret = Ret Or CheckInputError

        CheckInputError = Ret

        If Err.Number Then Err.Clear()
    End Function

    Private Sub cmdFind0_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdFind0.Click
        On Error Resume Next
        FindCri()
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdFind1_Click(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles cmdFind1.Click
        On Error Resume Next

        ' The stop button only beeps and sets mnFindStop to 1. It does not close the form.
        Call Beep()
        mnFindStop = 1

        If Err.Number Then Err.Clear()
    End Sub

End Class
