' Fills the price list grid from the range that the selected small index row defines, and moves
' the whole chain of index selections to a given index and code. ReadValList reads rows between
' that row's start and end codes from one Val table, renumbers SortOrder where it finds
' duplicates, and colours cells using MB_ValHaveMan and IsPackageVal. SetGridRowSearchCode steps
' through the super combo, the top combo, then the big, middle and small index grids, and finally
' the list row, and stops at the first level it cannot match. MB_ValHaveMan keeps one table's code
' list in the form fields mnOldTable and dtCheckHaveMan between calls. The remaining handlers cap
' the length of index edits and help the right-click menu close under Mono.
Imports C1.Win.C1FlexGrid
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "変数定義"
#End Region
#Region "プロシージャ"
    ''' <summary>
    ''' Rebuilds gridValList from nothing on each call. It takes the code range from the current row
    ''' of gridSmlValIndex, so that grid must already point at the wanted row; nTopCode and nSmlID
    ''' are not read.
    ''' </summary>
    Private Sub ReadValList(ByRef nTopCode As Integer, ByRef nSmlID As Integer)
        ''********************************************************************************************************************
        ''　　機能： Val_Indから代価一覧として読み込む
        ''  引き数： nTopCode  I,Long  : Val_Indのトップコード
        ''**                       nSmlID    I,Long  : Val_Indのボタン区分
        ''　　復帰値：
        ''********************************************************************************************************************
        On Error Resume Next
        Dim sStartCode As String
        Dim sEndCode As String
        Dim sOutline As String
        Dim nRows As Integer
        Dim bPrintOK As Boolean, bSortOK As Boolean
        With gridValList
            .BeginUpdate()
            '初期化
            .Rows.Count = .Rows.Fixed
            ' The start code is inclusive and the end code exclusive in the query below. If either
            ' is empty, the list stays empty and only the row heights are reset.
            sStartCode = ThatsNull(gridSmlValIndex.Item(gridSmlValIndex.Row, 1))
            sEndCode = ThatsNull(gridSmlValIndex.Item(gridSmlValIndex.Row, 2))
            If Len(sStartCode) > 0 And Len(sEndCode) > 0 Then
                Me.lblCaution.Visible = False
                Dim sTBL As String
                ' The table comes from the first two characters of the start code plus "0", so a
                ' start code of "1234" reads table Val120.
                sTBL = "Val" & Microsoft.VisualBasic.Left(sStartCode, 2) & "0"
                ' bSortOK decides whether column 12 is filled and whether the renumbering step
                ' below runs.
                bSortOK = gclsDbVal.IsExistDbField(sTBL, "SortOrder")
                Dim sSQL As String
                sSQL = "SELECT * FROM " & sTBL & " WHERE [Code] >= '" & Replace(sStartCode, "'", "''") & "' AND [Code] < '" & Replace(sEndCode, "'", "''") & "' "
                If gclsDbVal.IsExistDbField(sTBL, "SortOrder") Then
                    sSQL &= "ORDER BY SortOrder,Code;"
                Else
                    sSQL &= "ORDER BY Code;"
                End If
                Using dt1 As DataTable = gclsDbVal.DataTable(sSQL)
                    If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                        ' nRows is raised before each AddItem, so the first row added lands at
                        ' index 2, just after the two header rows that are sized near the end.
                        nRows = 1
                        For I As Integer = 0 To dt1.Rows.Count - 1
                            sOutline = ThatsNull(dt1.Rows(I).Item("Outline"))
                            ' Outside staff mode, rows whose Outline is "基本形" or whose vStand
                            ' contains "⇒" are skipped. Staff mode lists every row.
                            If gbStaffMode Then
                                bPrintOK = True
                            Else
                                If sOutline <> "基本形" And InStr(ThatsNull(dt1.Rows(I).Item("vStand")), "⇒") = 0 Then
                                    bPrintOK = True
                                Else
                                    bPrintOK = False
                                End If
                            End If
                            If bPrintOK Then
                                nRows += 1
                                .AddItem("")
                                If sOutline = "特殊代価" Then
                                    .Item(nRows, 0) = "特"
                                End If
                                .Item(nRows, 1) = dt1.Rows(I).Item("Code")
                                .Item(nRows, 2) = ThatsNull(dt1.Rows(I).Item("vName"))
                                ' The two standard texts are joined with a line break, which is
                                ' why data rows are later made twice as tall as the header.
                                .Item(nRows, 3) = ThatsNull(dt1.Rows(I).Item("vStand")) & vbCrLf & ThatsNull(dt1.Rows(I).Item("vStand2"))
                                .Item(nRows, 4) = ThatsNull(dt1.Rows(I).Item("vUnit"))
                                ' A blank or null price leaves the cell empty. Otherwise "#,###"
                                ' groups the digits, so 1234567 shows as "1,234,567".
                                If ThatsNull(dt1.Rows(I).Item("ValPrice1")) <> "" Then
                                    .Item(nRows, 5) = Format(ThatsNullNum(dt1.Rows(I).Item("ValPrice1"), 0), "#,###")
                                End If
                                If ThatsNull(dt1.Rows(I).Item("ValPrice2")) <> "" Then
                                    .Item(nRows, 6) = Format(ThatsNullNum(dt1.Rows(I).Item("ValPrice2"), 0), "#,###")
                                End If
                                .Item(nRows, 7) = ThatsNull(dt1.Rows(I).Item("JPer"))
                                .Item(nRows, 8) = ThatsNull(dt1.Rows(I).Item("UserCode"))
                                .Item(nRows, 9) = ConvertReferenceDisplay(ThatsNull(dt1.Rows(I).Item("Reference")))
                                .Item(nRows, 10) = ThatsNull(dt1.Rows(I).Item("Search1"))
                                .Item(nRows, 11) = ThatsNull(dt1.Rows(I).Item("Search2"))
                                If bSortOK Then
                                    .Item(nRows, 12) = ThatsNull(dt1.Rows(I).Item("SortOrder"))
                                End If
                            End If
                        Next
                    End If
                End Using
                If bSortOK Then
                    Dim nOrder As Integer
                    ' The rows arrive ordered by SortOrder, so any duplicate value sits next to
                    ' its twin, and comparing neighbours is enough. Nulls compare as 0. If no pair
                    ' matches, the loop ends with nRows equal to Rows.Count.
                    For nRows = .Rows.Fixed + 1 To .Rows.Count - 1
                        If ThatsNullNum(.Item(nRows, 12), 0) = ThatsNullNum(.Item(nRows - 1, 12), 0) Then Exit For
                    Next
                    ' Values 0,0,0 match at the first pair, so the rows are renumbered 1,2,3.
                    ' Values 1,2,3 never match, so nothing is written.
                    If nRows <= .Rows.Count - 1 Then
                        nOrder = 1
                        For nRows = .Rows.Fixed To .Rows.Count - 1
                            .Item(nRows, 12) = nOrder
                            ' Each new number is written back by Code. Only the rows shown in the
                            ' grid are numbered, in their displayed order.
                            Call gclsDbVal.Execute("UPDATE " & sTBL & " SET [SortOrder]=" & ThatsNull(.Item(nRows, 12)) & " WHERE Code='" & Replace(ThatsNull(.Item(nRows, 1)), "'", "''") & "'")
                            nOrder += 1
                        Next
                    End If
                End If
            End If
            '編成(行の高さの設定)
            Dim lngHeight As Double
            ' The header row's displayed height is the unit. Every row gets twice that, then rows
            ' 0 and 1 go back to one unit.
            lngHeight = .Rows(0).HeightDisplay
            For nRows = 0 To .Rows.Count - 1
                .Rows(nRows).Height = CInt(lngHeight * 2)
            Next
            .Rows(0).Height = CInt(lngHeight)
            .Rows(1).Height = CInt(lngHeight)
            If .Rows.Count > .Rows.Fixed Then
                '単価2が「特殊代価」の場合ブログレー
                .Select(.Rows.Fixed, 5)
                For nRows = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNull(.Item(nRows, 0)) = "特" Then
                        Call SetGridForeColorOLE(gridValList, nRows, 5, glHiddenColor)
                        Call SetGridBackColorOLE(gridValList, nRows, 5, glHiddenColor)
                        Call SetGridForeColorOLE(gridValList, nRows, 6, glHiddenColor)
                        Call SetGridBackColorOLE(gridValList, nRows, 6, glHiddenColor)
                    Else
                        ' Column 7 takes the hidden colour when MB_ValHaveMan finds no entry for
                        ' the code.
                        If Not MB_ValHaveMan(CShort(cboTopValIndex.Tag), ThatsNull(.Item(nRows, 1))) Then
                            Call SetGridForeColorOLE(gridValList, nRows, 7, glHiddenColor)
                            Call SetGridBackColorOLE(gridValList, nRows, 7, glHiddenColor)
                        End If
                    End If
                    ' This test runs for every row, including "特" rows, and also blanks column 7.
                    If IsPackageVal(ThatsNull(.Item(nRows, 1))) Then
                        Call SetGridForeColorOLE(gridValList, nRows, 7, glHiddenColor)
                        Call SetGridBackColorOLE(gridValList, nRows, 7, glHiddenColor)
                    End If
                Next
            End If
            Call .EndUpdate()
        End With
        ' Because of Resume Next, EndUpdate is still reached after a failure, and only the last
        ' error is shown.
        If Err.Number Then
            Call MsgBox(Err.Description, MsgBoxStyle.Critical, "エラーメッセージ")
        End If
    End Sub
    ''' <summary>
    ''' Each step runs only if the one before it succeeded, and it leaves every control it changed
    ''' in place even if a later step fails. Setting each combo or grid row is what lets the next
    ''' level below offer the right entries to search.
    ''' </summary>
    Friend Sub SetGridRowSearchCode(ByRef nValInd As Integer, ByRef sCode As String)
        On Error Resume Next
        Dim I As Integer
        Dim bFind As Boolean
        Dim nID As Integer
        ' An ItemData of -1 in the super combo skips the parent lookup completely.
        Dim nSuperValIndex As Integer = CType(cboSuperTopValIndex.Items(cboSuperTopValIndex.SelectedIndex), classComboBoxItem).ItemData
        If nSuperValIndex = -1 Then
            bFind = True
        Else
            Dim nParentValIndex As Integer
            Dim sSQL As String
            ' The parent index is read from Val_IndD or from Val_Ind, depending on geOyaType.
            If geOyaType = eOyaType.eValloc Then
                sSQL = "SELECT [Val_Index] FROM Val_IndD WHERE [Code]='" & nValInd & "';"
            Else
                sSQL = "SELECT [Val_Index] FROM Val_Ind WHERE [Code]='" & nValInd & "';"
            End If
            bFind = False
            Using dt1 As DataTable = gclsDbVal.DataTable(sSQL)
                If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                    nParentValIndex = dt1.Rows(0).Item("Val_Index")
                    bFind = True
                End If
                If bFind Then
                    ' If the parent of nValInd differs from the current super selection, the combo
                    ' item with that parent is selected. If no item matches, the whole search
                    ' stops here.
                    If nSuperValIndex <> CInt(dt1.Rows(0).Item("Val_Index")) Then
                        bFind = False
                        For I = 0 To cboSuperTopValIndex.Items.Count - 1
                            If CType(cboSuperTopValIndex.Items(I), classComboBoxItem).ItemData = nParentValIndex Then
                                cboSuperTopValIndex.SelectedIndex = I
                                bFind = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End Using
        End If
        If bFind Then
            ' cboTopValIndex.Tag holds the index currently shown. The combo is searched only when
            ' it differs from nValInd.
            If CDbl(cboTopValIndex.Tag) <> nValInd Then
                bFind = False
                For I = 0 To cboTopValIndex.Items.Count - 1
                    If CType(cboTopValIndex.Items(I), classComboBoxItem).ItemData = nValInd Then
                        cboTopValIndex.SelectedIndex = I
                        bFind = True
                        Exit For
                    End If
                Next
            End If
        End If
        If bFind Then
            bFind = False
            Dim sSQL As String
            ' This finds the small index entry whose range holds sCode, using StrtCode <= sCode <
            ' EndCode, in the Val{n}_Ind table of the selected top index.
            sSQL = "SELECT [ID] FROM Val" & CType(cboTopValIndex.Items(cboTopValIndex.SelectedIndex), classComboBoxItem).ItemData & "_Ind WHERE [StrtCode]<='" & Replace(sCode, "'", "''") & "' AND [EndCode]>'" & Replace(sCode, "'", "''") & "';"
            Using dt1 As DataTable = gclsDbVal.DataTable(sSQL)
                If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                    nID = dt1.Rows(0).Item("id")
                    bFind = True
                End If
            End Using
        End If
        If bFind Then
            bFind = False
            With gridBigValIndex
                For I = 1 To .Rows.Count - 1
                    ' The big index row is keyed by the ID rounded down to ten thousands, plus 1.
                    ' For nID 1020305 it is 1020001, the middle key below is 1020301, and the
                    ' small key is 1020305 itself.
                    If ThatsNullInt(.Item(I, 0)) = Int(nID / 10000) * 10000 + 1 Then
                        bFind = True
                        .Row = 0
                        .Row = I
                        .TopRow = I
                        Exit For
                    End If
                Next
            End With
        End If
        If bFind Then
            bFind = False
            With gridMdlValIndex
                For I = 1 To .Rows.Count - 1
                    If ThatsNullInt(.Item(I, 0)) = Int(nID / 100) * 100 + 1 Then
                        bFind = True
                        .Row = 0
                        .Row = I
                        .TopRow = I
                        Exit For
                    End If
                Next
            End With
        End If
        If bFind Then
            bFind = False
            With gridSmlValIndex
                For I = 1 To .Rows.Count - 1
                    If ThatsNullInt(.Item(I, 0)) = nID Then
                        bFind = True
                        .Row = 0
                        .Row = I
                        .TopRow = I
                        Exit For
                    End If
                Next
            End With
        End If
        If bFind Then
            With gridValList
                ' The search starts at 2 to skip the two header rows. It needs an exact text match
                ' of the code and does not reset the row first.
                For I = 2 To .Rows.Count - 1
                    If ThatsNull(.Item(I, 1)) = sCode Then
                        .Row = I
                        .TopRow = I
                        Exit For
                    End If
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Returns True when sValCode appears in the ValCode column of the matching Val{n}s table. Any
    ''' error returns False.
    ''' </summary>
    Private Function MB_ValHaveMan(ByRef nTable As Integer, ByRef sValCode As String) As Boolean
        On Error GoTo ExitError
        Dim bRet As Boolean = False
        Dim I As Integer
        ' The argument passed in is replaced by the code's first three characters as a number.
        ' Leading zeros are lost, so "0123…" gives 12 and table Val12s. Callers that pass an
        ' expression such as CShort(...) keep their own value.
        nTable = CShort(Microsoft.VisualBasic.Left(sValCode, 3))
        ' The table is queried again only when the number changes. In ReadValList, neighbouring
        ' codes usually share it, so most calls reuse dtCheckHaveMan.
        If mnOldTable <> nTable Then
            mnOldTable = nTable
            Dim sSQL As String
            ' Only rows whose Code is 10 to 12 characters long and falls between '8101000000'
            ' (inclusive) and '8299000000' (exclusive) are kept.
            sSQL = "SELECT [ValCode] FROM Val" & nTable & "s WHERE LEN([Code])>9 AND LEN([Code])<13 AND [Code]>='8101000000' AND [Code]<'8299000000';"
            dtCheckHaveMan = gclsDbVal.DataTable(sSQL)
        End If
        If dtCheckHaveMan IsNot Nothing AndAlso dtCheckHaveMan.Rows.Count > 0 Then
            bRet = False
            For I = 0 To dtCheckHaveMan.Rows.Count - 1
                If ThatsNull(dtCheckHaveMan.Rows(I).Item(0)) = sValCode Then
                    bRet = True
                    Exit For
                End If
            Next
        End If
        Return bRet
' This is reached only through the error jump, because the normal path returns above it.
ExitError:
        MB_ValHaveMan = False
        Call Err.Clear()
    End Function
    ''' <summary>
    ''' True when the code's row has a nonzero PackageStandardPrice, or has a Special text that
    ''' starts with "P". It is False when the table, the field or the row is absent.
    ''' </summary>
    Private Function IsPackageVal(ByVal sValCode As String) As Boolean
        On Error Resume Next
        IsPackageVal = False
        ' The three characters are used as they stand, so "0123…" reads table Val012.
        ' MB_ValHaveMan would read Val12s for the same code.
        Dim sDbTable As String = "Val" & sValCode.Substring(0, 3)
        If gclsDbVal.IsExistTable(sDbTable) Then
            If gclsDbVal.IsExistDbField(sDbTable, "PackageStandardPrice") Then
                Using dt1 As DataTable = gclsDbVal.DataTable("SELECT Special, PackageStandardPrice FROM " & sDbTable & " WHERE Code='" & Replace(sValCode, "'", "''") & "';")
                    If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then
                        ' A null price counts as 0 and so falls through to the Special check.
                        If ThatsNullNum(dt1.Rows(0).Item("PackageStandardPrice"), 0) <> 0 Then
                            IsPackageVal = True
                        Else
                            If ThatsNull(dt1.Rows(0).Item("Special")).Length > 0 Then
                                If ThatsNull(dt1.Rows(0).Item("Special")).Substring(0, 1) = "P" Then
                                    IsPackageVal = True
                                End If
                            End If
                        End If
                    End If
                End Using
            End If
        End If
    End Function
#End Region
#Region "イベント"
    Private Sub gridBigValIndex_StartEdit(sender As Object, e As RowColEventArgs) Handles gridBigValIndex.StartEdit
        On Error Resume Next
        ' Index names are limited to 32 characters while editing. If the editor is not a TextBox,
        ' the cast error is cleared and the edit goes ahead unlimited.
        CType(Me.gridBigValIndex.Editor, TextBox).MaxLength = 32
        If Err.Number Then
            Call Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Same 32-character cap for the middle index grid.
    ''' </summary>
    Private Sub gridMdlValIndex_StartEdit(sender As Object, e As RowColEventArgs) Handles gridMdlValIndex.StartEdit
        On Error Resume Next
        CType(Me.gridMdlValIndex.Editor, TextBox).MaxLength = 32
        If Err.Number Then
            Call Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Same 32-character cap for the small index grid.
    ''' </summary>
    Private Sub gridSmlValIndex_StartEdit(sender As Object, e As RowColEventArgs) Handles gridSmlValIndex.StartEdit
        On Error Resume Next
        CType(Me.gridSmlValIndex.Editor, TextBox).MaxLength = 32
        If Err.Number Then
            Call Err.Clear()
        End If
    End Sub
#End Region
    Private Sub menuRightClick_Closing(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles menuRightClick.Closing
        On Error Resume Next
        ' Setting this flag is the signal that the menu has closed, read by whatever is waiting on
        ' mbMenuRightClickClose.
        mbMenuRightClickClose = True
        If Err.Number Then
            Call Err.Clear()
        End If
    End Sub
    Private Sub menuRightClick_KeyDown(sender As Object, e As KeyEventArgs) Handles menuRightClick.KeyDown
        ' &H100 is WM_KEYDOWN. The pressed key goes in wParam and lParam is zero, so the menu
        ' handles the key as if it had come through normal message processing.
        On Error Resume Next
        ' Mono's DoEvents (the wait loop in gridValList_MouseUp) hands keys to the menu but skips the dialog-key
        ' step in which it moves through its items (arrow keys), chooses one (Enter) or closes itself (Escape) and
        ' lets go of the keyboard (Close alone keeps that hold, and the next click in the main window then fails on
        ' the disposed menu), so that step is taken here.
        menuRightClick.PreProcessMessage(Message.Create(menuRightClick.Handle, &H100, New IntPtr(e.KeyCode), IntPtr.Zero))
        If Err.Number Then
            Call Err.Clear()
        End If
    End Sub
    Private Sub menuRightClick_MouseClick(sender As Object, e As MouseEventArgs) Handles menuRightClick.MouseClick
        On Error Resume Next
        ' Mono hides the menu on any but a left button's release over an item without closing it (no Closing, so
        ' the wait never ends, and it keeps the keyboard), so such a click, raised before that, closes it as Escape.
        If e.Button <> MouseButtons.Left Then menuRightClick_KeyDown(sender, New KeyEventArgs(Keys.Escape))
        If Err.Number Then
            Call Err.Clear()
        End If
    End Sub
End Class
