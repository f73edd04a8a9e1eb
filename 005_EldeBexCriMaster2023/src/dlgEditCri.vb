' Shows a modal dialog for one price-master record: a name, a specification, a unit, a variable
' number of price slots, an optional prefecture code and a memo. Callers set the properties
' (CriKind, TikuName, KenInfo and the values), call ShowAdd or ShowEdit, and then read the values
' and Cancel back. On load, InitGrid builds a four-column FlexGrid and tags every price cell with
' its msText index, and cmdOK_Click uses those tags to write the edited values back. Cells painted
' with the captured fixed-row back color act as read-only labels. The move, edit-start and
' row/column-change handlers compare each cell against that color to keep the cursor and the
' editor off those cells.
Option Strict Off
Option Explicit On

Friend Class dlgEditCri
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Chooses how many price slots the grid shows and where their labels come from: 10 named slots
    ''' for eNormal and eKensetu, the TikuName pieces for ePref, and 3 for ePack.
    ''' </summary>
    Private Enum menumCriKind
        eNormal = 1
        ePref = 2
        ePack = 3
        eKensetu = 4
    End Enum
    ''' <summary>
    ''' Decides only the window title set in dlgEditCri_Load.
    ''' </summary>
    Private Enum menumStyle
        eAdd = 1
        eEdit = 2
    End Enum
    ''' <summary>
    ''' Starts as eNormal, so a dialog shown with ShowEdit before CriKind is set lays out the
    ''' ten-slot grid.
    ''' </summary>
    Dim meCriKind As menumCriKind = menumCriKind.eNormal
    Dim meStyle As menumStyle
    Dim msCode As String
    ''' <summary>
    ''' Holds slot 0 for the name, 1 for the specification and 2 for the unit, and from 3 upward the
    ''' prices. Price(i) reads slot i + 3, so the starting size gives price indexes 0 to 10.
    ''' </summary>
    Dim msText(13) As String
    Dim msChangeCode As String
    ''' <summary>
    ''' Holds the upper bound of msTiku, not the piece count. InitGrid uses it as the number of
    ''' price slots for ePref.
    ''' </summary>
    Dim mlPriceCount As Integer
    ''' <summary>
    ''' Holds the price labels for the ePref and ePack layouts, in display order.
    ''' </summary>
    Dim msTiku() As String
    Dim msKenCode As String
    ''' <summary>
    ''' Holds the path handed to dlgInfoKen. When it is empty, the info button stays hidden.
    ''' </summary>
    Dim msKenInfo As String
    Dim msMemo As String
    ''' <summary>
    ''' Becomes True on the Cancel button or on a user close without a result, and False after a
    ''' successful OK. Clear also resets it.
    ''' </summary>
    Dim mbCancel As Boolean

    ''' <summary>
    ''' Holds the OLE form of the grid's fixed-style back color. Any cell painted with this color is
    ''' treated as a read-only label everywhere in the grid handlers.
    ''' </summary>
    Dim mlColorButtonShadow As Integer
    Friend Property Code() As String
        Get
            On Error Resume Next
            Code = msCode
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msCode = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property cName() As String
        Get
            On Error Resume Next
            ' The getters return the stored text with CR-LF pairs and tabs removed by
            ' EraseNoNeedWord, while the setters store the value unchanged.
            cName = EraseNoNeedWord(msText(0))
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msText(0) = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property cStand() As String
        Get
            On Error Resume Next
            cStand = EraseNoNeedWord(msText(1))
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msText(1) = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property cUnit() As String
        Get
            On Error Resume Next
            cUnit = EraseNoNeedWord(msText(2))
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msText(2) = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the default Price property, so Item(i) and dlg(i) reach the same
    ''' slot.
    ''' </summary>
    Friend Property Item(ByVal Index As Integer) As String
        Get
            Return Price(Index)
        End Get
        Set(ByVal Value As String)
            Price(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps price index i to msText(i + 3), which keeps the name, specification and unit slots out
    ''' of the price range.
    ''' </summary>
    Default Friend Property Price(ByVal Index As Integer) As String
        Get
            On Error Resume Next
            ' Returns "0" for an index past the end of the array rather than raising. For example,
            ' with 14 slots Index 10 reads msText(13), while Index 11 returns "0".
            If UBound(msText) >= Index + 3 Then
                Price = EraseNoNeedWord(msText(Index + 3))
            Else
                Price = "0"
            End If
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            ' Grows the array on demand and keeps the existing text. The new slots between the old
            ' end and the target stay Nothing until Clear or a later set fills them.
            If UBound(msText) < Index + 3 Then
                ReDim Preserve msText(Index + 3)
            End If
            msText(Index + 3) = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored, returned and reset by Clear here; the grid neither shows nor edits it.
    ''' </summary>
    Friend Property ChangeCode() As String
        Get
            On Error Resume Next
            ChangeCode = msChangeCode
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msChangeCode = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    ''' <summary>
    ''' Takes a plain Integer that is converted to menumCriKind, so callers pass 1 to 4. Option
    ''' Strict Off allows the implicit conversion.
    ''' </summary>
    Friend WriteOnly Property CriKind() As Integer
        Set(ByVal Value As Integer)
            On Error Resume Next
            meCriKind = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property
    Friend WriteOnly Property TikuName() As String
        Set(ByVal Value As String)
            On Error Resume Next
            ' Split on ";" gives the labels. For "A;B;C", msTiku holds three pieces and
            ' mlPriceCount becomes 2.
            msTiku = Split(Value, ";")
            mlPriceCount = UBound(msTiku)
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property KenCode() As String
        Get
            On Error Resume Next
            KenCode = msKenCode
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msKenCode = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property
    Friend WriteOnly Property KenInfo() As String
        Set(ByVal Value As String)
            On Error Resume Next
            msKenInfo = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend Property Memo() As String
        Get
            On Error Resume Next
            Memo = EraseNoNeedWord(msMemo)
            If Err.Number Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msMemo = Value
            If Err.Number Then Err.Clear()
        End Set
    End Property

    Friend ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            Cancel = mbCancel
            If Err.Number Then Err.Clear()
        End Get
    End Property

    ''' <summary>
    ''' Forces the eNormal layout, so CriKind must be set after this call has no effect; an add
    ''' dialog always shows the ten standard price names.
    ''' </summary>
    Friend Sub ShowAdd()
        On Error Resume Next
        meCriKind = menumCriKind.eNormal
        meStyle = menumStyle.eAdd
        Me.ShowDialog()
        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Keeps whatever CriKind was last set, so callers set CriKind and TikuName before this call.
    ''' </summary>
    Friend Sub ShowEdit()
        On Error Resume Next
        meStyle = menumStyle.eEdit
        Me.ShowDialog()
        If Err.Number Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Resets the values but not the kind, the labels or msKenInfo, so a reused dialog keeps its
    ''' layout settings.
    ''' </summary>
    Friend Sub Clear()
        On Error Resume Next

        Dim lBD As Integer

        msText(0) = ""
        msText(1) = ""
        msText(2) = ""
        ' Runs to the current upper bound, so slots added by the Price setter are also reset to
        ' "0".
        For lBD = 3 To UBound(msText)
            msText(lBD) = "0"
        Next lBD

        msChangeCode = ""
        msKenCode = ""
        msMemo = ""

        mbCancel = False

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdKenInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdKenInfo.Click
        On Error Resume Next

        ' Opens the prefecture information dialog on the path given through KenInfo.
        Using oForm As New dlgInfoKen
            oForm.SetPath(msKenInfo)
            oForm.ShowDialog()
            oForm.Dispose()
        End Using

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub dlgEditCri_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Reads the color before InitGrid runs, because InitGrid builds the BackColorShadow style
        ' from this value.
        mlColorButtonShadow = ColorTranslator.ToOle(grid.Styles.Fixed.BackColor)

        Select Case meStyle
            Case menumStyle.eAdd
                Me.Text = "単価の追加"

            Case menumStyle.eEdit
                Me.Text = "単価の編集"
        End Select

        InitGrid()

        ' Shows the button only for the ePref layout when KenInfo supplied a non-empty path.
        ' Comparison binds tighter than And here.
        cmdKenInfo.Visible = meCriKind = menumCriKind.ePref And Len(msKenInfo) > 0

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        Dim lCol As Integer
        Dim sErr As String = ""
        With grid
            ' Checks the name cell first and the memo cell only when the name passes, so at most
            ' one message appears per click.
            sErr = CheckNameError(ThatsNull(.Item(0, 1)), False, 128)
            If Len(sErr) = 0 Then sErr = CheckNameError(ThatsNull(.Item(.Rows.Count - 1, 1)), True, 255)
            If Len(sErr) > 0 Then
                MsgBox(sErr, MsgBoxStyle.Critical, "入力エラー")
                ' cmdOK carries no DialogResult (Mono starts closing the moment one is set), so
                ' the dialog stays open and the input can be corrected.
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            Else
                mbCancel = False

                ' Copies the raw grid text. The stripping by EraseNoNeedWord happens later, when
                ' the properties are read.
                msText(0) = ThatsNull(.Item(0, 1))
                msText(1) = ThatsNull(.Item(1, 1))
                msText(2) = ThatsNull(.Item(2, 1))

                msKenCode = ThatsNull(.Item(2, 3))

                ' Walks the price rows only, from 3 to the row before the memo. Each cell's
                ' UserData holds the msText index that InitGrid wrote, and the test for 3 or more
                ' keeps writes out of the name, specification and unit slots.
                For lCol = 3 To .Rows.Count - 2
                    If ThatsNullInt(.GetCellRange(lCol, 1).UserData) >= 3 Then
                        msText(ThatsNullInt(.GetCellRange(lCol, 1).UserData)) = FormatNumComma(.Item(lCol, 1))
                    End If
                    ' Reads the right-hand cell only when its GetCellCheck result differs from the
                    ' stored color value, and then still requires a tagged index.
                    If Not (.GetCellCheck(lCol, 3) = mlColorButtonShadow) Then
                        If ThatsNullInt(.GetCellRange(lCol, 3).UserData) >= 3 Then
                            msText(ThatsNullInt(.GetCellRange(lCol, 3).UserData)) = FormatNumComma(.Item(lCol, 3))
                        End If
                    End If
                Next lCol

                ' Stores the memo unstripped, like the other texts.
                msMemo = ThatsNull(.Item(.Rows.Count - 1, 1))

                ' Closes the modal loop started by ShowDialog. Any error raised while copying is
                ' then reported only in staff mode.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                If Err.Number Then
                    If gbStaffMode Then
                        MsgBox(Err.Description, MsgBoxStyle.Critical, "cmdOK_Click")
                    End If
                    Err.Clear()
                End If
            End If
        End With
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        ' Sets the flag before DialogResult so that FormClosing already sees a non-None result and
        ' leaves the flag alone.
        mbCancel = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub dlgEditCri_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next

        ' Treats a title-bar close or Alt+F4, which carry no DialogResult, as a cancel. An OK or
        ' Cancel click has already set a result and is not affected.
        If e.CloseReason = CloseReason.UserClosing AndAlso DialogResult = DialogResult.None Then
            mbCancel = True
        End If

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub InitGrid()
        On Error Resume Next

        Dim lBD As Integer
        Dim lCount As Integer
        Dim lCol As Integer
        Dim lCell As Integer
        Dim cRng As C1.Win.C1FlexGrid.CellRange
        Dim csNumber As C1.Win.C1FlexGrid.CellStyle = Nothing

        With grid
            ' Any other value leaves lCount at 0, which gives no price rows at all.
            Select Case meCriKind
                Case menumCriKind.eNormal, menumCriKind.eKensetu
                    lCount = 10
                Case menumCriKind.ePref
                    lCount = mlPriceCount
                Case menumCriKind.ePack
                    lCount = 3
            End Select

            ' Splits the prices into two label/value column pairs, so lCol is the number of price
            ' rows. For example, 10 slots give 5 rows and 3 slots give 2 rows.
            lCol = GetRoundUp(ThatsNullNum(lCount / 2), 0)

            .Cols.Count = 4
            ' Uses three fixed rows for the name, specification and unit, then the price rows,
            ' then one memo row. For 10 slots that is 9 rows.
            .Rows.Count = 3 + lCol + 1

            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            ' Spans the name, specification and memo values across columns 1 to 3.
            cRng = .GetCellRange(0, 1, 0, 3)
            .MergedRanges.Add(cRng)

            cRng = .GetCellRange(1, 1, 1, 3)
            .MergedRanges.Add(cRng)

            ' Leaves columns 2 and 3 of the unit row unmerged for ePref, so they can show the 県コード
            ' label and the editable code.
            If meCriKind <> menumCriKind.ePref Then
                cRng = .GetCellRange(2, 2, 2, 3)
                .MergedRanges.Add(cRng)
            End If

            cRng = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3)
            .MergedRanges.Add(cRng)


            .Styles.Normal.WordWrap = True

            .Item(0, 0) = "名称"
            .Item(1, 0) = "規格"
            .Item(2, 0) = "単位"
            .Item(.Rows.Count - 1, 0) = "メモ"


            ' This style is the read-only marker that CompareGridBackColor tests against
            ' mlColorButtonShadow.
            .Styles.Add("BackColorShadow")
            .Styles.Item("BackColorShadow").BackColor = ColorTranslator.FromOle(mlColorButtonShadow)

            Select Case meCriKind
                Case menumCriKind.eNormal, menumCriKind.eKensetu
                    .Item(2, 2) = "　"
                    cRng = .GetCellRange(2, 3)
                    cRng.Style = .Styles.Item("BackColorShadow")
                    ' Fills the left column first, then the right one. For example, with 3 slots
                    ' and lCol 2, slot 0 goes to (3,0), slot 1 to (4,0) and slot 2 to (3,2).
                    For lBD = 0 To lCount - 1
                        If lBD < lCol Then
                            lCell = 0
                        Else
                            lCell = 2
                        End If
                        .Item(3 + lBD Mod lCol, lCell) = gsPriceName(lBD)
                    Next lBD

                Case menumCriKind.ePref
                    .Item(2, 2) = "県コード"
                    For lBD = 0 To lCount - 1
                        If lBD < lCol Then
                            lCell = 0
                        Else
                            lCell = 2
                        End If
                        ' Takes the labels from msTiku, so TikuName must supply at least lCount
                        ' pieces.
                        .Item(3 + lBD Mod lCol, lCell) = msTiku(lBD)
                    Next lBD

                Case menumCriKind.ePack
                    .Item(2, 2) = "　"
                    cRng = .GetCellRange(2, 3)
                    cRng.Style = .Styles.Item("BackColorShadow")
                    For lBD = 0 To lCount - 1
                        If lBD < lCol Then
                            lCell = 0
                        Else
                            lCell = 2
                        End If
                        ' Also uses msTiku for its three labels, so ePack depends on TikuName too.
                        .Item(3 + lBD Mod lCol, lCell) = msTiku(lBD)
                    Next lBD
            End Select

            ' Shades the whole label column and column 2 from the unit row down to the last price
            ' row, which marks them all as non-editable.
            cRng = .GetCellRange(0, 0, .Rows.Count - 1, 0)
            cRng.Style = .Styles.Item("BackColorShadow")


            cRng = .GetCellRange(2, 2, .Rows.Count - 2, 2)
            cRng.Style = .Styles.Item("BackColorShadow")

            ' With an odd slot count, the bottom-right price pair has no slot. In the 3-slot
            ' example, (4,2) and (4,3) are shaded and blanked so the cursor skips them.
            If lCount Mod 2 = 1 Then
                cRng = .GetCellRange(.Rows.Count - 2, 2, .Rows.Count - 2, 3)
                cRng.Style = .Styles.Item("BackColorShadow")
                .Item(.Rows.Count - 2, 2) = "　"
            End If
            .Item(0, 1) = msText(0)
            .Item(1, 1) = msText(1)
            .Item(2, 1) = msText(2)
            If meCriKind = menumCriKind.ePref Then
                .Item(2, 3) = msKenCode
            End If

            ' Writes each value into the column to the right of its label, and records its msText
            ' index in UserData, which cmdOK_Click reads back.
            For lBD = 0 To lCount - 1
                If lBD < lCol Then
                    lCell = 1
                Else
                    lCell = 3
                End If
                .Item(3 + lBD Mod lCol, lCell) = FormatNumComma(msText(lBD + 3))
                cRng = .GetCellRange(3 + lBD Mod lCol, lCell)
                cRng.UserData = CStr(lBD + 3)
            Next lBD
            .Item(.Rows.Count - 1, 1) = msMemo


            cRng = .GetCellRange(0, 1, 1, 3)
            cRng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            cRng = .GetCellRange(2, 1)
            cRng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            cRng = .GetCellRange(3, 0, .Rows.Count - 1, 0)
            cRng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            cRng = .GetCellRange(3, 2, .Rows.Count - 1, 2)
            cRng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            cRng = .GetCellRange(.Rows.Count - 1, 1, .Rows.Count - 1, 3)
            cRng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter


            ' Doubles every row height to leave room for wrapped text.
            SetGridAllRowHeight(grid, .Rows.DefaultSize * 2)

            ' Sizes the grid to show every row without a scroll bar for up to 10 price rows. Past
            ' that it shows 13 rows and scrolls vertically, and the three frozen header rows stay
            ' in view in both cases.
            If lCol <= 10 Then
                .Height = .Rows.Count * .Rows.Item(0).Height + (.Height - .ClientSize.Height)
                .ScrollBars = ScrollBars.None
                SetGridAllColWidth(grid, Int(.ClientSize.Width / 4))
                .Rows.Frozen = 3
            Else
                .Height = 13 * .Rows.Item(0).Height + (.Height - .ClientSize.Height)
                .ScrollBars = ScrollBars.Vertical
                SetGridAllColWidth(grid, Int(.ClientSize.Width / 4))
                .Rows.Frozen = 3
            End If

            ' Fits the form around the grid, using the grid's top offset as an equal bottom
            ' margin.
            Me.Height = .Height + (Me.Height - Me.ClientRectangle.Height) + .Top * 2

            ' Puts the cursor on the name value cell.
            .Select(0, 1)
        End With

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub grid_AfterEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.AfterEdit
        On Error Resume Next
        With grid
            ' Re-formats with commas only in the price rows. The memo row is matched first, so it
            ' never reaches the test for row 3 or above.
            Select Case .Row
                Case .Rows.Count - 1

                Case Else
                    If .Row >= 3 Then
                        .Item(eventArgs.Row, eventArgs.Col) = FormatNumComma(.Item(eventArgs.Row, eventArgs.Col))
                    End If
            End Select
        End With
        ' Reapplies the IME mode and the editability of the current cell, since editing may leave
        ' the cursor on a new cell.
        grid_RowColChange(grid, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub grid_BeforeRowColChange(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RangeEventArgs) Handles grid.BeforeRowColChange
        On Error Resume Next

        Dim lBD As Integer

        With grid
            ' When the target cell is shaded, this scans in the direction of the move for the
            ' first unshaded cell, in the same column for a vertical move or the same row for a
            ' sideways one. It jumps there if one is found. For example, moving right from (3,1)
            ' skips label (3,2) and lands on (3,3).
            If Not eventArgs.NewRange.r1 < 0 Then
                If CompareGridBackColor(grid, eventArgs.NewRange.r1, eventArgs.NewRange.c1, mlColorButtonShadow) Then
                    If Not eventArgs.OldRange.r1 = eventArgs.NewRange.r1 Then
                        If eventArgs.OldRange.r1 > eventArgs.NewRange.r1 Then
                            For lBD = eventArgs.NewRange.r1 To 0 Step -1
                                If Not CompareGridBackColor(grid, lBD, eventArgs.NewRange.c1, mlColorButtonShadow) Then
                                    .Row = lBD
                                    Exit For
                                End If
                            Next lBD
                        Else
                            For lBD = eventArgs.NewRange.r1 To .Rows.Count - 1
                                If Not CompareGridBackColor(grid, lBD, eventArgs.NewRange.c1, mlColorButtonShadow) Then
                                    .Row = lBD
                                    Exit For
                                End If
                            Next lBD
                        End If
                    Else
                        If Not eventArgs.OldRange.c1 = eventArgs.NewRange.c1 Then
                            If eventArgs.OldRange.c1 > eventArgs.NewRange.c1 Then
                                For lBD = eventArgs.NewRange.c1 To 0 Step -1
                                    If Not CompareGridBackColor(grid, eventArgs.NewRange.r1, lBD, mlColorButtonShadow) Then
                                        .Col = lBD
                                        Exit For
                                    End If
                                Next lBD
                            Else
                                For lBD = eventArgs.NewRange.c1 To .Cols.Count - 1
                                    If Not CompareGridBackColor(grid, eventArgs.NewRange.r1, lBD, mlColorButtonShadow) Then
                                        .Col = lBD
                                        Exit For
                                    End If
                                Next lBD
                            End If
                        End If
                    End If
                    ' Always cancels the original move onto a shaded cell. If the scan found
                    ' nothing, as when moving left into label column 0, the cursor stays where it
                    ' was.
                    eventArgs.Cancel = True
                End If
            End If
        End With
        If Err.Number Then Err.Clear()

    End Sub

    Private Sub grid_ChangeEdit(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles grid.ChangeEdit
        Dim lCol As Integer
        With grid
            Select Case .Row
                Case 0, 1
                    lCol = 128
                Case 2
                    lCol = 12
                Case .Rows.Count - 1
                    lCol = 255
                Case Else
                    lCol = 10
            End Select
            ' Limits typing by Shift-JIS byte count, where a full-width character takes 2 bytes.
            ' The unit row's 12 bytes allow 6 full-width characters, and each price allows 10
            ' bytes. There is no On Error here, so an exception reaches the grid.
            If System.Text.Encoding.GetEncoding("Shift-JIS").GetByteCount(.Editor.Text) > lCol Then
                .Editor.Text = GetLeftB(.Editor.Text, lCol)
            End If
        End With
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub grid_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles grid.Enter
        On Error Resume Next
        grid_RowColChange(grid, New System.EventArgs())
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub grid_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles grid.KeyDown
        On Error Resume Next

        Dim sText As String

        With grid
            ' Delete clears by opening the editor with empty text. Ctrl+C copies non-empty text
            ' only, and Ctrl+V pastes.
            If .Row >= .Rows.Fixed And .Row <= .Rows.Count - 1 Then
                Select Case eventArgs.KeyCode
                    Case System.Windows.Forms.Keys.Delete
                        .StartEditing()
                        .Editor.Text = ""
                    Case System.Windows.Forms.Keys.C
                        If eventArgs.Control Then
                            If ThatsNull(.Item(.Row, .Col)) <> "" Then
                                My.Computer.Clipboard.SetText(ThatsNull(.Item(.Row, .Col)))
                            End If
                        End If
                    Case System.Windows.Forms.Keys.V
                        If eventArgs.Control Then
                            sText = My.Computer.Clipboard.GetText
                            ' Keeps only the text before the first tab, so a pasted spreadsheet
                            ' row fills just the current cell.
                            If InStr(1, sText, vbTab) > 0 Then
                                sText = Strings.Left(sText, InStr(1, sText, vbTab) - 1)
                            End If
                            If sText <> "" Then
                                .StartEditing()
                                .Editor.Text = sText
                            End If
                        End If
                    Case System.Windows.Forms.Keys.X
                        If eventArgs.Control Then
                            ' Builds Cut from the two branches above by calling this handler again
                            ' with synthetic Ctrl+C and Delete key events.
                            grid_KeyDown(grid, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C))
                            grid_KeyDown(grid, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Delete))
                        End If


                End Select
            End If
        End With
        If Err.Number Then
            If gbStaffMode Then
                MsgBox(Err.Description, MsgBoxStyle.Critical, "grid_KeyDown")
            End If
            Err.Clear()
        End If
    End Sub

    Private Sub grid_RowColChange(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles grid.RowColChange
        On Error Resume Next

        With grid
            ' Turns the IME on for the text rows and the memo, and off for the numeric price rows.
            Select Case .Row
                Case 0, 1
                    .ImeMode = Windows.Forms.ImeMode.[On]
                Case 2
                    .ImeMode = Windows.Forms.ImeMode.[On]
                Case .Rows.Count - 1
                    .ImeMode = Windows.Forms.ImeMode.[On]
                Case Else
                    .ImeMode = Windows.Forms.ImeMode.Off
            End Select
            ' Blocks editing on shaded cells. StartEdit applies the same test again for edits
            ' started by code.
            .AllowEditing = Not CompareGridBackColor(grid, .Row, .Col, mlColorButtonShadow)
        End With
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub grid_StartEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.StartEdit
        On Error Resume Next

        ' Vetoes any edit that starts on a shaded cell, including those started by StartEditing in
        ' grid_KeyDown.
        eventArgs.Cancel = CompareGridBackColor(grid, eventArgs.Row, eventArgs.Col, mlColorButtonShadow)

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub grid_ValidateEdit(ByVal eventSender As Object, ByVal eventArgs As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles grid.ValidateEdit
        On Error Resume Next

        Dim sErr As String = ""
        With grid
            ' Applies limits matching grid_ChangeEdit, except that the prefecture code in column 3
            ' is checked against 128. Price rows go through CheckPriceError instead.
            Select Case .Row
                Case 0
                    sErr = CheckNameError(.Editor.Text, True, 128)
                Case 1
                    sErr = CheckNameError(.Editor.Text, True, 128)
                Case 2
                    If eventArgs.Col = 1 Then
                        ' Replaces a blank unit with a full-width space before the check runs.
                        If Trim(.Editor.Text) = "" Then
                            .Editor.Text = "　"
                        End If
                        sErr = CheckNameError(.Editor.Text, True, 12)
                    ElseIf eventArgs.Col = 3 Then
                        sErr = CheckNameError(.Editor.Text, True, 128)
                    End If
                Case .Rows.Count - 1
                    sErr = CheckNameError(.Editor.Text, True, 255)
                Case Else
                    sErr = CheckPriceError(.Editor.Text)
            End Select
        End With
        If Len(sErr) > 0 Then
            MsgBox(sErr, MsgBoxStyle.Critical, "入力エラー")
            ' Cancelling keeps the editor open with the rejected text so it can be corrected.
            eventArgs.Cancel = True
        End If

        If Err.Number Then Err.Clear()
    End Sub

    Private Function EraseNoNeedWord(ByVal s As String) As String
        'XLSインポート時に余分な物を消す
        On Error Resume Next

        ' Removes only CR-LF pairs and tabs; a lone CR or LF stays in the text.
        Dim sBuf As String = Replace(s, vbCrLf, "")
        sBuf = Replace(sBuf, vbTab, "")

        EraseNoNeedWord = sBuf

        If Err.Number Then Err.Clear()
    End Function
End Class
