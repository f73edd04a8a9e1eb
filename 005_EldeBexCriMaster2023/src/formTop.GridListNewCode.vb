' Handles the list grid on the main form, generates the next free item code and renames codes in
' the value database. The list grid keeps a trailing blank row that works as the new-line row.
' StartEdit checks that a free code exists before that row can be edited, and DoubleClick sends it
' to LineAddInput and any other data row to LineEdit. BeforeSort takes that row out before a sort
' and AfterSort puts it back and renumbers. geCriKind selects the code width, table and edit
' routine throughout, and gbStaffMode changes code lengths, editable columns and whether errors
' are shown.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

#Region "private変数"
#End Region
#Region "フォーム内のObject定義"
#End Region
#Region "Procedure"
    ''' <summary>
    ''' Renames a code in two places. Every "Val###s" table gets a plain UPDATE. PlantTable entries
    ''' are ";"-joined, so only the leading segment is matched and replaced. Errors are skipped;
    ''' they are shown only in staff mode.
    ''' </summary>
    Friend Sub UpdateDbValCode(ByRef sOldCode As String, ByRef sNewCode As String)
        On Error Resume Next

        Dim i As Integer, One() As String, sSQL As String
        Dim sTableNames() As String = gclsDbVal.GetDbTableNames
        For i = 0 To sTableNames.Length - 1
            ' Each # in Like matches one digit, so "Val012s" is updated and "Val12s" is not.
            If sTableNames(i) Like "Val###s" Then
                ' Single quotes are doubled so that a code holding an apostrophe stays inside the
                ' SQL literal.
                gclsDbVal.Execute("UPDATE " & sTableNames(i) & " SET [Code]='" & Replace(sNewCode, "'", "''") & "' WHERE [Code]='" & Replace(sOldCode, "'", "''") & "';")
            End If
        Next i
        sSQL = "SELECT Code FROM PlantTable WHERE NOT ISNULL([Code])"
        Using Table As DataTable = gclsDbVal.EditTable(sSQL)
            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    For j As Integer = 0 To Table.Rows.Count - 1
                        ' Only the first ";" segment is compared, so an old code that appears
                        ' later in the entry is left alone.
                        One = Split(ThatsNull(Table.Rows(j).Item(0)), ";")
                        If One(0) = sOldCode Then
                            ' Mid keeps everything after the old prefix, including the separator.
                            ' With old "A01" and new "B02", "A01;X" becomes "B02;X".
                            Table.Rows(j).Item(0) = sNewCode & Mid(ThatsNull(Table.Rows(j).Item(0)), Len(sOldCode) + 1)
                        End If
                    Next j
                End If
            End If
            ' This runs after the loop even when the table was Nothing or had no rows.
            gclsDbVal.EditTableUpdate()
        End Using

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical, "UpdateDbValCode")
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Turns the IME on only for the free-text columns cName, cStand, cUnit and Memo, and only
    ''' while the grid allows editing. It is off everywhere else, so code and number cells take
    ''' direct input.
    ''' </summary>
    Private Sub ListIMECont(ByRef lCol As Integer)
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid

        On Error Resume Next

        g = gridList
        If Not g.AllowEditing Then
            g.ImeMode = Windows.Forms.ImeMode.Off
        Else
            Select Case g.Cols(lCol).Name
                Case "cName", "cStand", "cUnit", "Memo"
                    g.ImeMode = Windows.Forms.ImeMode.[On]
                Case Else
                    g.ImeMode = Windows.Forms.ImeMode.Off
            End Select
        End If
        g = Nothing

        If Err.Number Then Err.Clear()
    End Sub

#End Region

#Region "gridList01 Event"
    ''' <summary>
    ''' Stores the cName width in a separate field for the pack kind and for all other kinds, so
    ''' each layout keeps its own name-column width.
    ''' </summary>
    Private Sub gridList_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridList.AfterResizeColumn
        On Error Resume Next

        If e.Col >= 0 Then
            If ThatsNull(gridList.Cols(e.Col).Name) = "cName" Then
                Select Case geCriKind
                    Case genumCriKind.ePack
                        mlColWidthNamePack = gridList.Cols(e.Col).Width
                    Case Else
                        mlColWidthNameNormal = gridList.Cols(e.Col).Width
                End Select
            End If
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Decides per cell whether editing is allowed. Hidden rows, zero-height rows and cells whose
    ''' displayed back colour equals glGridColorNotEditable (compared as an OLE colour integer) are
    ''' locked.
    ''' </summary>
    Private Sub gridList_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles gridList.AfterRowColChange
        On Error Resume Next

        With gridList
            If e.NewRange.r1 >= .Rows.Fixed Then
                If Not .Rows(e.NewRange.r1).Visible Or .Rows(e.NewRange.r1).Height = 0 Then
                    .AllowEditing = False
                ElseIf System.Drawing.ColorTranslator.ToOle(.GetCellRange(e.NewRange.r1, e.NewRange.c1).StyleDisplay.BackColor) = glGridColorNotEditable Then
                    .AllowEditing = False
                Else
                    .AllowEditing = True
                    ' On the trailing new-line row the cursor is moved to cName, where input
                    ' starts.
                    If e.NewRange.r1 = .Rows.Count - 1 Then
                        .Col = .Cols("cName").Index
                    End If
                End If
            End If
        End With

        ' ListIMECont reads AllowEditing, so it has to run after AllowEditing has been set above.
        ListIMECont(e.NewRange.c1)

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Restores the trailing new-line row that BeforeSort removed, renumbers the rows and keeps the
    ''' cursor out of the fixed header rows.
    ''' </summary>
    Private Sub gridList_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles gridList.AfterSort
        On Error Resume Next

        With gridList
            .Rows.Count += 1
            GridRowNumber()

            If .Row < .Rows.Fixed Then .Row = .Rows.Fixed
        End With

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Drops the trailing new-line row so that it is not sorted in among the data rows.
    ''' </summary>
    Private Sub gridList_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles gridList.BeforeSort
        On Error Resume Next

        With gridList
            If .Rows.Count > .Rows.Fixed Then
                ' A sort on HC or HCDisplay cancels the grid's own sort and instead sorts
                ' ascending by HC. A click on HCDisplay therefore orders rows by the HC values.
                If e.Col <> .Cols("HC").Index And e.Col <> .Cols("HCDisplay").Index Then
                    .Rows.Count -= 1
                Else
                    e.Order = SortFlags.None
                    .BeginUpdate()
                    .Rows.Count -= 1
                    .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, .Cols("HC").Index)

                    .EndUpdate()
                End If
            Else
                ' With only header rows there is nothing to sort, so the sort is cancelled.
                e.Order = SortFlags.None
            End If
        End With

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Closing the combo dropdown commits the chosen value at once, without waiting for the user to
    ''' leave the cell.
    ''' </summary>
    Private Sub gridList_ComboCloseUp(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridList.ComboCloseUp
        On Error Resume Next

        gridList.FinishEditing()
    End Sub

#Region "gridList_StartEdit"
    ''' <summary>
    ''' Blocks edits that would break the rules for codes. When the grid has only header rows, every
    ''' edit is cancelled.
    ''' </summary>
    Private Sub gridList_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles gridList.StartEdit
        On Error Resume Next

        If gridList.Rows.Count = gridList.Rows.Fixed Then
            e.Cancel = True
        Else
            ' An edit on the new-line row is allowed only if a free code exists for the current
            ' kind. The code is requested here only to test availability.
            If e.Row = gridList.Rows.Count - 1 Then
                '最後Line
                Dim sNewCode As String
                Select Case geCriKind
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        sNewCode = GetNewCodeWood()
                    Case genumCriKind.eWoodStand
                        sNewCode = GetNewCodeWoodSub()
                    Case Else
                        sNewCode = GetNewCodeCri()
                End Select
                ' A generator that failed with an error returns Nothing, and Nothing equals "" in
                ' VB, so an error also shows the "location is full" message.
                If sNewCode = "" Then
                    MsgBox("この場所は満杯になりました。" & vbCrLf & "他の場所を指定してください。", MsgBoxStyle.Exclamation, "確認メッセージ")
                    e.Cancel = True
                End If
            Else
                With gridList
                    If e.Row < .Rows.Fixed Then
                        e.Cancel = True
                    End If

                    ' The Index and IndexUser cells are locked on rows whose code has 11
                    ' characters and whose cStand contains "⇒".
                    If Len(.Item(e.Row, "Code")) = 11 And InStr(ThatsNull(.Item(e.Row, "cStand")), "⇒") > 0 And (e.Col = .Cols("Index").Index Or e.Col = .Cols("IndexUser").Index) Then
                        e.Cancel = True
                    End If
                    If gbStaffMode = False Then
                        Select Case .Cols(e.Col).Name
                            Case "Code", "ChangeCode"       'V161117
                                e.Cancel = True
                        End Select
                    End If
                End With
            End If
            ' The value before the edit is recorded even when the edit was cancelled above.
            msBeforeEdit = ThatsNull(gridList.Item(e.Row, e.Col))

            If Err.Number Then
                If gbStaffMode Then MsgBox(Err.Description, vbCritical, "gridList_BeforeEdit")
                Err.Clear()
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Ignores header rows and the Code column. It finishes any open edit, then opens the add
    ''' routine for the new-line row or the edit routine for a data row.
    ''' </summary>
    Private Sub gridList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles gridList.DoubleClick
        Dim lRow As Integer, lCol As Integer

        On Error Resume Next

        With gridList
            lRow = .MouseRow
            lCol = .MouseCol
            If Not lRow < .Rows.Fixed Then
                If lCol <> .Cols("Code").Index Then
                    .FinishEditing()
                    ' Once the mouse is inside the data rows, the current Row is used. Otherwise 0
                    ' is stored, which the lRow > 0 test below treats as nothing to edit.
                    If lRow >= .Rows.Fixed And lRow <= .Rows.Count - 1 Then
                        lRow = .Row
                    Else
                        lRow = 0
                    End If

                    If lRow = .Rows.Count - 1 Then
                        LineAddInput()
                    Else
                        If lRow > 0 Then
                            LineEdit(lRow)
                        End If
                    End If
                End If
            End If
        End With

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical, "gridList_DblClick")
            Err.Clear()
        End If
    End Sub
#End Region

#Region "単点"
    ''' <summary>
    ''' Builds the next free code under a 7-character prefix, taken from the group grid on the first
    ''' data row or from the row above. It starts at suffix 1 and steps past codes in WoodySub
    ''' (HC&gt;0, in ascending order) until it reaches a gap.
    ''' </summary>
    Friend Function GetNewCodeWoodSub() As String
        On Error GoTo PROC_ERR

        Dim sCode As String
        Dim lLenSub As Integer, lLenCodeAll As Integer

        If gbStaffMode Then
            lLenCodeAll = 11
        Else
            lLenCodeAll = 12
        End If
        lLenSub = 7

        If gridList.Row = gridList.Rows.Fixed Then
            sCode = gridGroup1.Item(gridGroup1.Row, 0)
        Else
            sCode = ThatsNull(gridList.Item(gridList.Row - 1, "Code"))
        End If

        sCode = Strings.Left(sCode, lLenSub)
        ' With prefix "1234567" and length 11, Right("0000000000001", 4) gives "0001", so the
        ' first candidate is "12345670001".
        Dim sNewCode As String = sCode & Strings.Right("0000000000001", lLenCodeAll - lLenSub)
        Dim sSql As String = "SELECT Code FROM WoodySub WHERE Len(Code)=" & lLenCodeAll & " AND Left(Code," & lLenSub & ")='" & Replace(sCode, "'", "''") & "' AND HC>0 ORDER BY Code;"
        Using Table As DataTable = gclsDbCri.DataTable(sSql)
            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    For i As Integer = 0 To Table.Rows.Count - 1
                        ' The rows are sorted, so the first row that does not match the candidate
                        ' is a gap. If 0001 and 0002 exist, the result is 0003.
                        If ThatsNull(Table.Rows(i).Item(0)) = sNewCode Then
                            ' Decimal keeps every digit of a long code. Left-padding and then
                            ' Right restore leading zeros, so "01234560001" becomes "01234560002".
                            sNewCode = Strings.Right(New String("0", lLenCodeAll) & (CDec(sNewCode) + 1D), lLenCodeAll)
                        Else
                            Exit For
                        End If
                    Next
                End If
            End If
        End Using

        Return sNewCode

' This label is reached only on an error. The function then returns Nothing.
PROC_ERR:
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "GetNewCodeWoodSub")
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Works like GetNewCodeWoodSub, but with a 6-character prefix and no HC filter. The
    ''' construction kind uses 15-character codes in Woody_KB; other kinds use Woody with 11 or 12
    ''' characters.
    ''' </summary>
    Friend Function GetNewCodeWood(Optional ByRef sStartCode As String = "") As String
        On Error GoTo PROC_ERR

        Dim sCode As String
        Dim lLenSub As Integer, lLenCodeAll As Integer
        Dim sTableBase As String

        Select Case geCriKind
            Case genumCriKind.eWoodKensetu
                lLenCodeAll = 15
                sTableBase = "Woody_KB"
            Case Else
                If gbStaffMode Then
                    lLenCodeAll = 11
                Else
                    lLenCodeAll = 12
                End If
                sTableBase = "Woody"
        End Select
        lLenSub = 6


        ' With no start code, the prefix comes from the first data row's own Code, or from the
        ' group grid when that Code is blank. Otherwise it comes from the row above.
        If sStartCode = "" Then
            If gridList.Row = gridList.Rows.Fixed Then
                If Not ThatsNull(gridList.Item(gridList.Row, "Code")) = "" Then
                    sCode = ThatsNull(gridList.Item(gridList.Row, "Code"))
                Else
                    sCode = gridGroup1.Item(gridGroup1.Row, 0)
                End If
            Else
                sCode = ThatsNull(gridList.Item(gridList.Row - 1, "Code"))
            End If
        Else
            Select Case sStartCode
                Case "1425"
                    sCode = sStartCode & "01"
                Case Else
                    sCode = sStartCode
            End Select
        End If

        ' The prefix is padded with zeros or cut to 6 characters. "12" becomes "120000", and the
        ' start code "1425" becomes "142501".
        sCode = Strings.Left(sCode & New String("0", lLenSub), lLenSub) ' sCodeは6桁
        Dim sNewCode As String = sCode & Strings.Right("0000000000001", lLenCodeAll - lLenSub)
        Dim sSql As String = "SELECT Code FROM " & sTableBase & " WHERE Len(Code)=" & lLenCodeAll & " AND Left(Code," & lLenSub & ")='" & Replace(sCode, "'", "''") & "' ORDER BY Code;"
        Using Table As DataTable = gclsDbCri.DataTable(sSql)
            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    For i As Integer = 0 To Table.Rows.Count - 1

                        If ThatsNull(Table.Rows(i).Item(0)) = sNewCode Then
                            sNewCode = Strings.Right(New String("0", lLenCodeAll) & (CDec(sNewCode) + 1D), lLenCodeAll)
                        Else
                            Exit For
                        End If
                    Next
                End If
            End If
        End Using

        Return sNewCode

PROC_ERR:
        If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "GetNewCodeWood")
        Err.Clear()
    End Function

    ''' <summary>
    ''' Returns one more than the highest code of length lLen in the half-open range [sStrt, sEND).
    ''' It returns "" when the result would not fit that range.
    ''' </summary>
    Friend Function GetNewCodeCri(Optional ByRef sStrt As String = "", Optional ByRef sEND As String = "") As String
        On Error Resume Next

        Dim sNewCode As String
        Dim lLen As Integer
        Dim sTableBase As String

        Select Case geCriKind
            Case genumCriKind.eSizaiKensetu
                lLen = 15
                sTableBase = "Cri_KB"
            Case Else
                If gbStaffMode Then
                    lLen = 11
                Else
                    lLen = 12
                End If
                sTableBase = "Cri"
        End Select


        ' The parameters are ByRef, so range bounds taken from gridGroup3 are written back to the
        ' caller's variables.
        If sStrt = "" Then sStrt = ThatsNull(gridGroup3.Item(gridGroup3.Row, 1))
        If sEND = "" Then sEND = ThatsNull(gridGroup3.Item(gridGroup3.Row, 2))
        '最大Code
        Dim sSql As String = "SELECT MAX([Code]) FROM " & sTableBase & " WHERE Code>=" & AddSingleQuote(sStrt) & " AND Code<" & AddSingleQuote(sEND) & " AND LEN([Code])=" & lLen
        Using Table As DataTable = gclsDbCri.DataTable(sSql)
            If Not Table Is Nothing AndAlso Table.Rows.Count > 0 Then
                If IsDBNull(Table.Rows(0).Item(0)) Then
                    ' When no code exists in the range, the base is sStrt padded with zeros. With
                    ' sStrt "1001" and length 11, the first code is "10010000001".
                    sNewCode = sStrt & New String("0", lLen - Len(sStrt))
                Else
                    sNewCode = ThatsNull(Table.Rows(0).Item(0))
                End If
            Else
                sNewCode = sStrt & New String("0", lLen - Len(sStrt))
            End If
        End Using

        sNewCode = CStr(CDec(sNewCode) + 1D)
        ' If the sum has more digits than lLen, the padding call raises an error, which is
        ' skipped. The length check below then blanks the result.
        sNewCode = New String("0", lLen - Len(sNewCode)) & sNewCode

        If Not Len(sNewCode) = lLen Then sNewCode = ""
        If sNewCode < sStrt Then sNewCode = ""
        ' These are string comparisons. With sEND "1002", the code "10019999999"+1 = "10020000000"
        ' is not below "1002", so the range counts as full.
        If Not sNewCode < sEND Then sNewCode = ""

        GetNewCodeCri = sNewCode

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "GetNewCodeCri")
            Err.Clear()
        End If
    End Function
#End Region

#Region "上位routine"
    ''' <summary>
    ''' Does nothing while the cursor is on the new-line row. Otherwise it picks the edit routine by
    ''' kind, grouped the same way as in StartEdit.
    ''' </summary>
    Friend Sub LineEdit(ByVal Row As Integer)
        On Error Resume Next

        If gridList.Row = gridList.Rows.Count - 1 Then Exit Sub
        Select Case geCriKind
            Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                LineEditWood(Row)

            Case genumCriKind.eWoodStand
                LineEditWoodStand(Row)

            Case Else
                LineEditCri(Row)
        End Select

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, vbCritical, "LineEdit")
            Err.Clear()
        End If
    End Sub

#End Region

End Class
