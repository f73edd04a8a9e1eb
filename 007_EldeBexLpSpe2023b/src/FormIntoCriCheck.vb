' Shows one price record in a modal dialog and lets the user either keep it or replace its price
' with one typed in under the current unit. The caller sets CriDetail (separator-joined code,
' name, spec, unit and price) and CurrentUnit before the form loads, because Load passes both to
' InitGrid. InitGrid fills a read-only GridCriSelected and an editable GridCriEdited with the same
' code, name and spec. The radio buttons enable one grid and grey out the other, and the grid
' event handlers limit editing to the PRICE cell of GridCriEdited and validate it. On OK with
' RadioEdited checked, CriDetail is rebuilt with an EDITED; prefix, and the caller reads it back.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid

Friend Class FormIntoCriCheck

    ' 単価データ変更理由　20110629  '単価データと単位データの変更適用に分離。単位が全国版などから地域版に変わった時単価が有効なものかどうかユーザー判断に任せる。
    ' ----- Member related with Grid --------------
    Private msCriDetail As String '内容
    ''' <summary>
    ''' Unit text put into the two label placeholders and into the UNIT cell of GridCriEdited; it
    ''' must be set before Load runs.
    ''' </summary>
    Private msCurrentUnit As String
    ''' <summary>
    ''' Cell text captured in GridCri_StartEdit, so that GridCri_AfterEdit can tell whether the edit
    ''' changed anything.
    ''' </summary>
    Private msBeforeText As String


    ''' <summary>
    ''' Input and output of the dialog. It is read by InitGrid on Load and is replaced in
    ''' ButtonOK_Click only when RadioEdited is chosen; otherwise the caller gets back what it set.
    ''' </summary>
    Public Property CriDetail() As String
        Get
            CriDetail = msCriDetail
        End Get
        Set(ByVal Value As String)
            msCriDetail = Value
        End Set
    End Property




    Public WriteOnly Property CurrentUnit() As String
        Set(ByVal Value As String)
            msCurrentUnit = Value
        End Set
    End Property


    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Any error in the steps below is skipped and then cleared, so OK still closes the dialog
        ' even if reading a grid cell fails; every handler in the form follows the same pattern.
        On Error Resume Next
        'Codeも整形する
        If RadioEdited.Checked Then
            Dim sCode As String
            sCode = CStr(GridCriEdited.Item(1, "CODE"))
            ' Forces the code to exactly 9 characters: "123" becomes "123000000", "12345678901"
            ' becomes "123456789", and an empty cell becomes "000000000".
            sCode = (sCode & "000000000").Substring(0, 9)
            ' Same field order as the split in InitGrid, but with the padded code and the edited
            ' grid's unit and price.
            msCriDetail = "EDITED;" & sCode & gsSep & _
                GridCriEdited.Item(1, "NAME") & gsSep & _
                GridCriEdited.Item(1, "STAND") & gsSep & _
                GridCriEdited.Item(1, "UNIT") & gsSep & _
                GridCriEdited.Item(1, "PRICE")
        End If

        ' Setting DialogResult on a form shown with ShowDialog closes it and returns this value to
        ' the caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        On Error Resume Next
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub FormIntoCriCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        InitGrid()
        ' Fills the full-width bracket placeholder in both label texts with the current unit, so
        ' that InitGrid must not be the only use of msCurrentUnit.
        LabelTitle.Text = LabelTitle.Text.Replace("「　」", "「" & msCurrentUnit & "」")
        LabelEdited.Text = LabelEdited.Text.Replace("「　」", "「" & msCurrentUnit & "」")
        ' Starts with the original record chosen, which enables GridCriSelected and greys out
        ' GridCriEdited through RadioSelected_CheckedChanged.
        RadioSelected.Checked = True
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    'グリッドの初期化。ヘッダーの設定など．
    Private Sub InitGrid()
        On Error Resume Next
        Dim gridCri As New C1FlexGrid
        Dim sCriSet() As String
        Const lRowsHeaderCri As Integer = 2
        Dim l_i As Integer

        gridCri.StartEditing()
        gridCri.FinishEditing(True)

        ' Only the first character of gsSep is used as the separator.
        sCriSet = msCriDetail.Split(CChar(gsSep))
        ' Resizes to exactly five fields (indices 0 to 4). Missing trailing fields become Nothing
        ' and extra fields are dropped, so the Item assignments below never go out of range.
        ReDim Preserve sCriSet(4)
        'msCriDetail = sName & gsSep & sStand() & gsSep & sUnit() & gsSep & sPrice
        For l_i = 1 To 2

            ' Choose returns GridCriSelected on the first pass and GridCriEdited on the second, so
            ' both grids get the same layout.
            gridCri = TryCast(Choose(l_i, GridCriSelected, GridCriEdited), C1FlexGrid)

            With gridCri
                .Rows.Count = lRowsHeaderCri
                .Cols.Count = 5
                ' One header row plus one data row, plus the border (outer height minus client
                ' height), so the grid shows both rows without scrolling.
                .Height = lRowsHeaderCri * gridCri.Rows(0).HeightDisplay + (gridCri.Height - gridCri.ClientSize.Height + 1) '行数に応じたフレックスの高さの再設定

                .Item(0, 0) = "Code"
                .Item(0, 1) = "名称"
                .Item(0, 2) = "規格"
                .Item(0, 3) = "単位"
                .Item(0, 4) = "単価"


                .Cols(0).TextAlign = TextAlignEnum.LeftCenter
                .Cols(1).TextAlign = TextAlignEnum.LeftCenter
                .Cols(2).TextAlign = TextAlignEnum.LeftCenter
                .Cols(3).TextAlign = TextAlignEnum.CenterCenter
                .Cols(4).TextAlign = TextAlignEnum.RightCenter
                SetGridAllColTextAlignFixed(.Cols, TextAlignEnum.CenterTop)

                .Cols(0).Visible = False
                .Cols(0).Width = 10
                .Cols(3).Width = 33
                .Cols(0).Name = "CODE"
                .Cols(1).Name = "NAME"
                .Cols(2).Name = "STAND"
                .Cols(3).Name = "UNIT"
                .Cols(4).Name = "PRICE"
                ' Code, name and spec are the same in both grids; only unit and price differ
                ' below.
                .Item(1, "CODE") = sCriSet(0)
                .Item(1, "NAME") = sCriSet(1)
                .Item(1, "STAND") = sCriSet(2)

                If l_i = 1 Then
                    .AllowEditing = False
                    .FocusRect = FocusRectEnum.None
                    .HighLight = HighLightEnum.Never
                    ' The read-only grid shows the record's own unit and formatted price.
                    .Item(1, "UNIT") = sCriSet(3)
                    .Item(1, "PRICE") = GetNumFormat(sCriSet(4))
                Else
                    .AllowEditing = True
                    .FocusRect = FocusRectEnum.Light
                    .HighLight = HighLightEnum.Always
                    ' The editable grid takes the current unit and starts the price at 0, for the
                    ' user to enter.
                    .Item(1, "UNIT") = msCurrentUnit
                    .Item(1, "PRICE") = "0"
                End If

                ' Colours the data row's visible columns 1 to 4 by record kind; see
                ' GetGridCriColor.
                SetGridForeColorOLE(gridCri, 1, 1, 1, .Cols.Count - 1, Me.GetGridCriColor(gridCri))

                '---マウスをドラッグしてもカラムの順序が変わらないようにする
                .AllowDragging = AllowDraggingEnum.None

                .Cols.MinSize = 10

                '最後の余っている部分を最終列で埋める
                .ExtendLastCol = True
                'フォーカスの動きを普通の動きにする
                .KeyActionEnter = KeyActionEnum.None
                .SelectionMode = SelectionModeEnum.Cell
                .ScrollBars = ScrollBars.None

                '---フォーカスとハイライト時のバックカラー、注釈色を設定する
                gcolorGridFocusBackColor = .Styles.Focus.BackColor
                gcolorGridFocusForeColor = .Styles.Focus.ForeColor
                gcolorGridHighlightBackColor = .Styles.Highlight.BackColor
                gcolorGridHighlightForeColor = .Styles.Highlight.ForeColor

                '3つの列の幅を設定する
                Dim lWidth As Double
                ' Name and spec share what is left after unit and price. For example, a client
                ' width of 400, a unit of 33 and a price of 100 leave Int(267 / 2) = 133 each,
                ' with a floor of 33.
                lWidth = gridCri.ClientSize.Width
                lWidth = lWidth - gridCri.Cols("UNIT").WidthDisplay
                lWidth = lWidth - gridCri.Cols("PRICE").WidthDisplay
                '名称と規格に割り当てる幅
                lWidth = Int(lWidth / 2)
                If lWidth < 33 Then
                    lWidth = 33
                End If
                gridCri.Cols("NAME").Width = lWidth
                gridCri.Cols("STAND").Width = lWidth

                ' Narrows PRICE by the scroll-bar width; ExtendLastCol then stretches this last
                ' column to fill any gap.
                gridCri.Cols("PRICE").Width = gridCri.Cols("PRICE").WidthDisplay - SystemInformation.VerticalScrollBarWidth


            End With
        Next

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    Private Sub GridCri_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridCriSelected.AfterEdit, GridCriEdited.AfterEdit
        On Error Resume Next
        Dim gridTarget As C1FlexGrid
        gridTarget = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        Dim afterText As String
        ' afterText is compared with msBeforeText, which was taken when editing began, so a commit
        ' that changes nothing is left alone.
        afterText = ThatsNull(gridTarget.Item(e.Row, e.Col))

        If msBeforeText <> afterText Then
            Select Case gridTarget.Cols(e.Col).Name
                Case "NAME", "STAND", "UNTI"
                    SetGridForeColorOLE(gridTarget, e.Row, 2, e.Row, 6, glColorHand)
                Case "PRICE"
                    ' Normalises the typed price back into display format; GridCri_ValidateEdit
                    ' has already rejected bad values by this point.
                    gridTarget.Item(e.Row, e.Col) = GetNumFormat(FormatToString(afterText))

            End Select
        End If

        HandleGridIME(gridTarget)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


    Private Sub GridCri_AfterRowColChange(ByVal eventSender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridCriSelected.AfterRowColChange, GridCriEdited.AfterRowColChange
        On Error Resume Next
        Dim gridTarget As C1FlexGrid
        gridTarget = CType(eventSender, C1.Win.C1FlexGrid.C1FlexGrid)

        HandleGridIME(gridTarget)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridCri_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCriSelected.Enter, GridCriEdited.Enter
        On Error Resume Next
        Dim gridTarget As C1FlexGrid
        gridTarget = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        HandleGridIME(gridTarget)
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Adds clipboard shortcuts. Ctrl+X sets both bCopy and bDelete; because the copy branch runs
    ''' before the delete branch, the cell text reaches the clipboard before the editor is cleared.
    ''' </summary>
    Private Sub GridCri_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridCriSelected.KeyDown, GridCriEdited.KeyDown
        On Error Resume Next
        Dim gridTarget As C1FlexGrid
        gridTarget = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        Dim bCopy As Boolean
        Dim bPaste As Boolean
        Dim bDelete As Boolean

        bCopy = False
        bPaste = False
        bDelete = False

        If e.KeyCode = System.Windows.Forms.Keys.C And (e.Control = True) Then
            bCopy = True
        End If
        If e.KeyCode = System.Windows.Forms.Keys.X And (e.Control = True) Then
            bCopy = True
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Insert And (e.Control = True) Then
            bCopy = True
        End If

        If e.KeyCode = System.Windows.Forms.Keys.V And (e.Control = True) Then
            bPaste = True
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Insert And (e.Shift = True) Then
            bPaste = True
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            bDelete = True
        End If
        If e.KeyCode = System.Windows.Forms.Keys.X And (e.Control = True) Then
            bDelete = True
        End If

        If bCopy Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(gridTarget.Clip)
        End If
        If bPaste Then
            If Len(My.Computer.Clipboard.GetText()) > 0 Then
                ' Only opens the editor when the clipboard holds text; the clipboard text is not
                ' written into the cell here.
                gridTarget.StartEditing()
            End If
        End If
        If bDelete Then
            gridTarget.StartEditing()
            ' Delete (or cut) opens the editor with empty text, so the blank value still goes
            ' through GridCri_ValidateEdit and GridCri_AfterEdit.
            gridTarget.Editor.Text = ""
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    'IME入力のための対応
    Private Sub HandleGridIME(ByVal gridTarget As C1FlexGrid)
        On Error Resume Next
        ' Both branches turn IME off, so every column takes direct input.
        Select Case gridTarget.Cols(gridTarget.Col).Name
            Case "PRICE"
                gridTarget.ImeMode = ImeMode.Off
            Case Else
                gridTarget.ImeMode = ImeMode.Off
        End Select
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridCri_StartEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles GridCriSelected.StartEdit, GridCriEdited.StartEdit
        On Error Resume Next
        Dim gridTarget As C1FlexGrid
        gridTarget = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        Select Case gridTarget.Cols(e.Col).Name
            Case "PRICE"
                ' Is and = have equal precedence and are read left to right, so this cancels
                ' unless the grid is GridCriEdited. PRICE is therefore editable only in the edited
                ' grid, and other columns never are.
                e.Cancel = (gridTarget Is GridCriEdited = False)
            Case Else
                e.Cancel = True
        End Select
        ' Recorded even when the edit is cancelled, from the grid's current cell rather than from
        ' e.
        msBeforeText = ThatsNull(gridTarget.Item(gridTarget.Row, gridTarget.Col))
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridCri_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles GridCriSelected.ValidateEdit, GridCriEdited.ValidateEdit
        On Error Resume Next
        Dim sMsg As String
        Dim gridCri As C1FlexGrid
        gridCri = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        sMsg = ""

        Dim Newtext As String

        Newtext = gridCri.Editor.Text

        Select Case gridCri.Cols(e.Col).Name
            Case "NAME"
                If Len(Trim(Newtext)) = 0 Then
                    sMsg = "名称を入力してください。"
                End If
                ' A length over 128 replaces the empty-name message, so only one message is shown.
                If GetLenB(Newtext) > 128 Then
                    sMsg = "名称が長すぎます。"
                End If
            Case "STAND"
                If GetLenB(Newtext) > 128 Then
                    sMsg = "規格が長すぎます。"
                End If
            Case "UNIT"
                If GetLenB(Newtext) > 8 Then
                    sMsg = "単位が長すぎます。"
                End If
            Case "PRICE"
                ' CheckGridPriceErr returns the error text, and an empty string means the price is
                ' accepted.
                sMsg = CheckGridPriceErr(Newtext)
        End Select

        '入力値が不正な場合はメッセージを表示して、入力値をキャンセルする
        If sMsg <> "" Then
            MsgBox(sMsg, MsgBoxStyle.Critical, "入力エラー")
            ' Rejects the typed value, so the cell keeps its earlier content.
            e.Cancel = True
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub RadioSelected_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioSelected.CheckedChanged
        On Error Resume Next
        ' Returns early while the grid has no column by this name, that is, before InitGrid has
        ' set up the columns.
        If GridCriSelected.Cols("Code") Is Nothing Then
            Exit Sub
        End If
        Dim rbCriSelected As RadioButton
        rbCriSelected = TryCast(sender, RadioButton)
        ' Only RadioSelected is handled. Choosing RadioEdited unchecks RadioSelected and runs this
        ' code with Checked false, so one handler sets both grids.
        If (rbCriSelected.Checked) Then

            Me.GridCriSelected.Enabled = True
            SetGridCriEnabledColor(Me.GridCriSelected, True)


            Me.GridCriEdited.Enabled = False
            SetGridCriEnabledColor(Me.GridCriEdited, False)
        Else
            GridCriSelected.Enabled = False
            SetGridCriEnabledColor(Me.GridCriSelected, False)


            Me.GridCriEdited.Enabled = True
            SetGridCriEnabledColor(Me.GridCriEdited, True)
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Enabled restores the normal header text and the record-kind colour on the data row. Disabled
    ''' greys out header and data cells across columns 1 to 4. Focus and highlight are turned on or
    ''' off only for GridCriEdited, because GridCriSelected never shows them.
    ''' </summary>
    Private Sub SetGridCriEnabledColor(ByRef gridCri As C1FlexGrid, ByVal bEnabled As Boolean)
        On Error Resume Next
        With gridCri
            If bEnabled Then
                SetGridForeColor(gridCri, 0, 1, 0, 4, SystemColors.ControlText)
                SetGridForeColorOLE(gridCri, 1, 1, 1, 4, Me.GetGridCriColor(gridCri))
                If gridCri Is GridCriEdited Then
                    .FocusRect = FocusRectEnum.Light
                    .HighLight = HighLightEnum.Always
                End If
            Else
                SetGridForeColor(gridCri, 0, 1, 1, 4, SystemColors.GrayText)
                If gridCri Is GridCriEdited Then
                    .FocusRect = FocusRectEnum.None
                    .HighLight = HighLightEnum.Never
                End If
            End If

        End With
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The edited grid is always coloured as hand-entered. The read-only grid picks a colour from
    ''' the length of its code: for example, an 11-character code whose spec contains "⇒" gets
    ''' glColorArrow and otherwise glColorLand. A 9-character code, as built in ButtonOK_Click,
    ''' falls to glColorHand.
    ''' </summary>
    Private Function GetGridCriColor(ByVal gridCri As C1FlexGrid) As Integer
        On Error Resume Next
        If gridCri Is GridCriEdited Then
            GetGridCriColor = glColorHand
        Else
            Select Case ThatsNull(gridCri.Item(1, "CODE")).Length
                Case 10
                    GetGridCriColor = glColorCri
                Case 11
                    If ThatsNull(gridCri.Item(1, "STAND")).IndexOf("⇒") > -1 Then
                        GetGridCriColor = glColorArrow
                    Else
                        GetGridCriColor = glColorLand
                    End If
                Case 12
                    GetGridCriColor = glColorUser
                Case 14
                    GetGridCriColor = glColorKen
                Case Else
                    GetGridCriColor = glColorHand
            End Select
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Function


End Class
