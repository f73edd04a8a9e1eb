' Stand-in for ComponentOne C1.Win.C1FlexGrid.C1FlexGrid: cell editing (TextBox/ComboBox editors, check boxes),
' keyboard navigation, mouse selection, column resizing, header sorting and node collapsing.
Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGrid

        Private _editor As Control
        Private _textEditor As TextBox
        Private _comboEditor As ComboBox
        Private _editRow As Integer = -1
        Private _editCol As Integer = -1
        Private _finishing As Boolean
        Private _keepFocus As Boolean
        Private _leaving As Boolean
        Private _openedText As String
        Private _mouseRow As Integer = -1
        Private _mouseCol As Integer = -1
        Private _selecting As Boolean
        Private _resizeCol As Integer = -1
        Private _resizeStartX As Integer
        Private _resizeStartW As Integer
        Private _sortCol As Integer = -1
        Private _sortOrder As SortFlags

        ''' <summary>The control editing the current cell (Nothing when not editing).</summary>
        <ComponentModel.Browsable(False)> Public Property Editor As Control
            Get
                Return _editor
            End Get
            Set(value As Control)
                _editor = value
            End Set
        End Property

        ''' <summary>The grid's own combo box editor.</summary>
        <ComponentModel.Browsable(False)> Public ReadOnly Property ComboBoxEditor As ComboBox
            Get
                EnsureEditors()
                Return _comboEditor
            End Get
        End Property

        <ComponentModel.Browsable(False)> Public ReadOnly Property IsEditing As Boolean
            Get
                Return _editor IsNot Nothing AndAlso _editRow >= 0
            End Get
        End Property

        <ComponentModel.Browsable(False)> Public ReadOnly Property MouseRow As Integer
            Get
                Return _mouseRow
            End Get
        End Property

        <ComponentModel.Browsable(False)> Public ReadOnly Property MouseCol As Integer
            Get
                Return _mouseCol
            End Get
        End Property

        Private Sub EnsureEditors()
            If _textEditor IsNot Nothing Then Return
            _textEditor = New EditorTextBox() With {.Visible = False, .BorderStyle = System.Windows.Forms.BorderStyle.None, .Multiline = False}
            _comboEditor = New EditorComboBox() With {.Visible = False}
            AddHandler _textEditor.KeyDown, AddressOf Editor_KeyDown
            AddHandler _comboEditor.KeyDown, AddressOf Editor_KeyDown
            AddHandler _textEditor.KeyPress, AddressOf Editor_KeyPress
            AddHandler _comboEditor.KeyPress, AddressOf Editor_KeyPress
            AddHandler _textEditor.TextChanged, Sub(s, e) If IsEditing Then OnChangeEdit(EventArgs.Empty)
            AddHandler _comboEditor.TextChanged, Sub(s, e) If IsEditing Then OnChangeEdit(EventArgs.Empty)
            AddHandler _comboEditor.SelectedIndexChanged, Sub(s, e) If IsEditing Then OnChangeEdit(EventArgs.Empty)
            AddHandler _comboEditor.DropDown, Sub(s, e) If IsEditing Then OnComboDropDown(New RowColEventArgs(_editRow, _editCol))
            AddHandler _comboEditor.DropDownClosed, Sub(s, e) If IsEditing Then OnComboCloseUp(New RowColEventArgs(_editRow, _editCol))
            AddHandler _textEditor.Validating, AddressOf Editor_Validating
            AddHandler _comboEditor.Validating, AddressOf Editor_Validating
            AddHandler _textEditor.LostFocus, AddressOf Editor_LostFocus
            AddHandler _comboEditor.LostFocus, AddressOf Editor_LostFocus
            Controls.Add(_textEditor)
            Controls.Add(_comboEditor)
        End Sub

        Friend Function ComboListOf(row As Integer, col As Integer) As String
            Dim s As CellStyle = GetCellStyle(row, col)
            If s IsNot Nothing AndAlso s.ComboList <> "" Then Return s.ComboList
            If row >= 0 AndAlso row < _rows.Count AndAlso _rows(row).ComboList <> "" Then Return _rows(row).ComboList
            If col >= 0 AndAlso col < _cols.Count AndAlso _cols(col).ComboList <> "" Then Return _cols(col).ComboList
            Return _comboList
        End Function

        Private Function ShowsButton(row As Integer, col As Integer) As Boolean
            If ComboListOf(row, col) = "" Then Return False
            If Not CanEdit(row, col) Then Return False
            Return _showButtons <> ShowButtonsEnum.WhenEditing AndAlso _showButtons <> ShowButtonsEnum.Never
        End Function

        Private Function CanEdit(row As Integer, col As Integer) As Boolean
            If Not _allowEditing OrElse Not Enabled Then Return False
            If row < _rows.Fixed OrElse col < _cols.Fixed OrElse row >= _rows.Count OrElse col >= _cols.Count Then Return False
            Return _cols(col).AllowEditing AndAlso _rows(row).AllowEditing
        End Function

        Public Function StartEditing() As Boolean
            Return OpenEditor(_row, _col, Nothing)
        End Function

        ''' <summary>Opens the editor: StartEdit (cancelable), then SetupEditor with the cell's text in place (the typed key instead when given).</summary>
        Private Function OpenEditor(row As Integer, col As Integer, key As Char?) As Boolean
            ToMergedOrigin(row, col)
            If IsEditing Then
                If row = _editRow AndAlso col = _editCol Then Return True
                If Not FinishEditing(False) Then Return False
            End If
            If row < 0 OrElse col < 0 OrElse Not CanEdit(row, col) Then Return False
            If row <> _row OrElse col <> _col Then [Select](row, col, True)
            If row <> _row OrElse col <> _col Then Return False
            Dim list As String
            If GetCellCheck(row, col) <> CheckEnum.None AndAlso GetDataDisplay(row, col) = "" Then
                ToggleCheck(row, col)
                Return False
            End If
            list = ComboListOf(row, col)
            If list = "..." Then
                OnCellButtonClick(New RowColEventArgs(row, col))
                Return False
            End If
            Dim ctl As Control = PrepareEditor(list)
            _editor = ctl
            _editRow = row : _editCol = col
            Dim e As New RowColEventArgs(row, col)
            OnStartEdit(e)
            If e.Cancel OrElse _editor Is Nothing Then
                _editor = Nothing : _editRow = -1 : _editCol = -1
                Return False
            End If
            ' StartEdit may have changed the list (and with it the kind of editor).
            Dim list2 As String = ComboListOf(row, col)
            If list2 <> list Then
                If list2 = "..." Then
                    _editor = Nothing : _editRow = -1 : _editCol = -1
                    OnCellButtonClick(New RowColEventArgs(row, col))
                    Return False
                End If
                Dim maxLen As Integer = _textEditor.MaxLength
                ctl = PrepareEditor(list2)
                If ctl Is _textEditor Then _textEditor.MaxLength = maxLen
                _editor = ctl
            End If
            Dim st As CellStyle = GetCellStyleDisplay(row, col)
            ' The editor takes the cell's look, with the Editor style's colours where that style sets them.
            ctl.Font = st.Font
            ctl.BackColor = If(_styles.Editor._backColor, st.BackColor)
            ctl.ForeColor = If(_styles.Editor._foreColor, st.ForeColor)
            Dim text As String = GetDataDisplay(row, col)
            If ctl Is _comboEditor Then
                Dim idx As Integer = _comboEditor.Items.IndexOf(text)
                If _comboEditor.DropDownStyle = ComboBoxStyle.DropDownList Then
                    _comboEditor.SelectedIndex = idx
                Else
                    ' An editable list starts, like a text cell, with the key typed.
                    _comboEditor.Text = If(key.HasValue, key.Value.ToString(), text)
                End If
            Else
                If key.HasValue Then text = key.Value.ToString()
                If _textEditor.MaxLength > 0 AndAlso text.Length > _textEditor.MaxLength Then text = text.Substring(0, _textEditor.MaxLength)
                _textEditor.Text = text
                If key.HasValue Then
                    _textEditor.SelectionStart = text.Length
                Else
                    _textEditor.SelectAll()
                End If
                Select Case st.TextAlign
                    Case TextAlignEnum.RightTop, TextAlignEnum.RightCenter, TextAlignEnum.RightBottom : _textEditor.TextAlign = HorizontalAlignment.Right
                    Case TextAlignEnum.CenterTop, TextAlignEnum.CenterCenter, TextAlignEnum.CenterBottom : _textEditor.TextAlign = HorizontalAlignment.Center
                    Case Else : _textEditor.TextAlign = HorizontalAlignment.Left
                End Select
            End If
            OnSetupEditor(New RowColEventArgs(row, col))
            If Not IsEditing Then Return False
            PositionEditor()
            ctl.Visible = True
            ctl.BringToFront()
            ctl.Focus()
            If key.HasValue AndAlso ctl Is _textEditor Then _textEditor.SelectionStart = _textEditor.Text.Length
            If key.HasValue AndAlso ctl Is _comboEditor AndAlso _comboEditor.DropDownStyle <> ComboBoxStyle.DropDownList Then _comboEditor.SelectionStart = _comboEditor.Text.Length
            _openedText = ctl.Text
            Invalidate()
            Return True
        End Function

        ''' <summary>A cell of a custom merged range stands for the range's top-left cell (the range is one cell).</summary>
        Private Sub ToMergedOrigin(ByRef row As Integer, ByRef col As Integer)
            If _allowMerging <> AllowMergingEnum.Custom OrElse row < _rows.Fixed OrElse col < _cols.Fixed OrElse _merged.IndexOf(row, col) < 0 Then Return
            Dim rg As CellRange = GetMergedRange(row, col)
            If rg.TopRow >= _rows.Fixed AndAlso rg.LeftCol >= _cols.Fixed Then row = rg.TopRow : col = rg.LeftCol
        End Sub

        ''' <summary>The editor for a combo list: a ComboBox for a list ("|a|b" editable), else the TextBox.</summary>
        Private Function PrepareEditor(list As String) As Control
            EnsureEditors()
            If list <> "" AndAlso list <> "|..." Then
                _comboEditor.Items.Clear()
                Dim items As String() = list.Split("|"c)
                For i As Integer = 0 To items.Length - 1
                    If i = 0 AndAlso items(i) = "" Then Continue For
                    If items(i) = "..." Then Continue For
                    _comboEditor.Items.Add(items(i))
                Next
                _comboEditor.DropDownStyle = If(list.StartsWith("|"), ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
                Return _comboEditor
            End If
            _textEditor.MaxLength = 32767
            Return _textEditor
        End Function

        Private Sub PositionEditor()
            If Not IsEditing Then Return
            Dim rect As Rectangle = GetCellRect(_editRow, _editCol)
            Dim rg As CellRange = GetMergedRange(_editRow, _editCol)
            If Not rg.IsSingleCell Then rect = Rectangle.Union(GetCellRect(rg.TopRow, rg.LeftCol), GetCellRect(rg.BottomRow, rg.RightCol))
            If _editor Is _textEditor Then
                Dim h As Integer = _textEditor.PreferredHeight
                _textEditor.SetBounds(rect.X + 2, rect.Y + Math.Max(0, (rect.Height - h) \ 2), Math.Max(1, rect.Width - 4), Math.Min(h, rect.Height))
            ElseIf _editor IsNot Nothing Then
                _editor.SetBounds(rect.X, rect.Y, Math.Max(1, rect.Width - 1), rect.Height)
            End If
        End Sub

        Public Function FinishEditing() As Boolean
            Return FinishEditing(False)
        End Function

        ''' <summary>Closes the editor. Unless cancelled: ValidateEdit (cancelable, the new text in Editor), the value stored, AfterEdit.</summary>
        Public Function FinishEditing(cancel As Boolean) As Boolean
            If Not IsEditing Then Return True
            If _finishing Then Return False
            _finishing = True
            Try
                Dim row As Integer = _editRow, col As Integer = _editCol
                Dim ctl As Control = _editor
                If Not cancel Then
                    Dim ve As New ValidateEditEventArgs(row, col)
                    OnValidateEdit(ve)
                    If ve.Cancel Then
                        If ctl IsNot Nothing AndAlso ctl.Visible Then ctl.Focus()
                        Return False
                    End If
                End If
                Dim newText As String = If(ctl IsNot Nothing, ctl.Text, Nothing)
                ' A list with nothing chosen keeps the cell's value.
                If ctl Is _comboEditor AndAlso _comboEditor.DropDownStyle = ComboBoxStyle.DropDownList AndAlso _comboEditor.SelectedIndex < 0 Then newText = GetDataDisplay(row, col)
                _editor = Nothing : _editRow = -1 : _editCol = -1
                Dim hadFocus As Boolean = ctl IsNot Nothing AndAlso ctl.Focused
                If ctl IsNot Nothing Then ctl.Visible = False
                If hadFocus AndAlso Not _leaving Then Focus()
                If Not cancel AndAlso row < _rows.Count AndAlso col < _cols.Count Then
                    If Not String.Equals(newText, GetDataDisplay(row, col)) OrElse GetData(row, col) Is Nothing Then
                        If newText = "" AndAlso GetData(row, col) Is Nothing Then
                        Else
                            SetData(row, col, newText)
                        End If
                    End If
                End If
                If Not cancel Then OnAfterEdit(New RowColEventArgs(row, col))
                Invalidate()
                Return True
            Finally
                _finishing = False
            End Try
        End Function

        ''' <summary>Commits the edit as the focus leaves the grid, before the control taking it handles its
        ''' click. False when ValidateEdit cancels: the editor keeps the focus for the rest of that click.</summary>
        Private Function CommitOnLeave() As Boolean
            ' Mono's TextBox takes the focus twice on one click: the second time keeps the first answer.
            If _keepFocus Then Return False
            _leaving = True
            Dim done As Boolean = FinishEditing(False)
            _leaving = False
            If Not done Then
                _keepFocus = True
                BeginInvoke(New MethodInvoker(Sub() _keepFocus = False))
            End If
            Return done
        End Function

        ' Focus moving to another control of the form: a cancelled ValidateEdit keeps it (the click is dropped).
        Private Sub Editor_Validating(sender As Object, e As ComponentModel.CancelEventArgs)
            If IsEditing AndAlso Not _finishing AndAlso Not CommitOnLeave() Then e.Cancel = True
        End Sub

        Private Sub Editor_LostFocus(sender As Object, e As EventArgs)
            If Not IsEditing OrElse _finishing Then Return
            If _editor Is _comboEditor AndAlso _comboEditor.DroppedDown Then Return
            If IsDisposed OrElse Disposing OrElse Not IsHandleCreated OrElse _editor.ContainsFocus Then Return
            If ContainsFocus Then
                ' Focus went to the grid itself: its own click/key handling finishes the edit first.
                BeginInvoke(New MethodInvoker(Sub()
                                                  If IsEditing AndAlso _editor IsNot Nothing AndAlso Not _editor.ContainsFocus Then FinishEditing(False)
                                              End Sub))
            ElseIf Not CommitOnLeave() AndAlso _editor IsNot Nothing Then
                ' Focus left without validation (a control with CausesValidation off, another window).
                _editor.Focus()
            End If
        End Sub

        Private Sub Editor_KeyPress(sender As Object, e As KeyPressEventArgs)
            If Not IsEditing Then Return
            If e.KeyChar = ControlChars.Cr OrElse e.KeyChar = ControlChars.Tab OrElse e.KeyChar = ChrW(27) Then e.Handled = True
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            If Not IsEditing Then Return
            Dim ke As New KeyEditEventArgs(_editRow, _editCol, e)
            OnKeyDownEdit(ke)
            If ke.Handled Then e.Handled = True : e.SuppressKeyPress = ke.SuppressKeyPress : Return
            Dim inCombo As Boolean = _editor Is _comboEditor
            Select Case e.KeyCode
                Case Keys.Escape
                    e.Handled = True : e.SuppressKeyPress = True
                    FinishEditing(True)
                Case Keys.Enter
                    e.Handled = True : e.SuppressKeyPress = True
                    If FinishEditing(False) Then MoveByKeyAction(_keyActionEnter, e.Shift)
                Case Keys.Tab
                    e.Handled = True : e.SuppressKeyPress = True
                    ' Tab always moves across within the grid here. The library takes this move
                    ' from its KeyActionTab property.
                    If FinishEditing(False) Then MoveByKeyAction(KeyActionEnum.MoveAcross, e.Shift)
                Case Keys.Up, Keys.Down
                    If inCombo Then Return
                    e.Handled = True : e.SuppressKeyPress = True
                    If FinishEditing(False) Then MoveCursor(If(e.KeyCode = Keys.Up, -1, 1), 0, False)
            End Select
        End Sub

        Private Sub ToggleCheck(row As Integer, col As Integer)
            If Not CanEdit(row, col) Then Return
            Dim cur As CheckEnum = GetCellCheck(row, col)
            Dim nxt As CheckEnum
            Select Case cur
                Case CheckEnum.Checked : nxt = CheckEnum.Unchecked
                Case CheckEnum.Unchecked : nxt = CheckEnum.Checked
                Case CheckEnum.Grayed : nxt = CheckEnum.Checked
                Case CheckEnum.TSChecked : nxt = CheckEnum.TSUnchecked
                Case CheckEnum.TSUnchecked : nxt = CheckEnum.TSGrayed
                Case CheckEnum.TSGrayed : nxt = CheckEnum.TSChecked
                Case Else : Return
            End Select
            Dim ve As New ValidateEditEventArgs(row, col, nxt)
            OnValidateEdit(ve)
            If ve.Cancel Then Return
            SetCellCheck(row, col, nxt)
            OnAfterEdit(New RowColEventArgs(row, col))
        End Sub

#Region "keyboard"
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            Dim wasEditing As Boolean = IsEditing
            MyBase.OnKeyDown(e)
            ' A KeyDown handler that opened the editor: the key goes on to it (a paste lands in the editor),
            ' unless the handler put text there itself.
            If Not wasEditing AndAlso _editor Is _textEditor AndAlso IsEditing AndAlso _textEditor.Text = _openedText AndAlso
                (e.KeyData = (Keys.Control Or Keys.V) OrElse e.KeyData = (Keys.Shift Or Keys.Insert)) Then
                _textEditor.Paste()
                e.Handled = True : e.SuppressKeyPress = True
            End If
            If e.Handled OrElse IsEditing Then Return
            Dim ext As Boolean = e.Shift AndAlso _selectionMode <> SelectionModeEnum.Cell AndAlso _selectionMode <> SelectionModeEnum.Row AndAlso _selectionMode <> SelectionModeEnum.Column
            Select Case e.KeyCode
                Case Keys.Up : MoveCursor(-1, 0, ext) : e.Handled = True
                Case Keys.Down : MoveCursor(1, 0, ext) : e.Handled = True
                Case Keys.Left : MoveCursor(0, -1, ext) : e.Handled = True
                Case Keys.Right : MoveCursor(0, 1, ext) : e.Handled = True
                Case Keys.PageUp : MoveCursor(-Math.Max(1, BottomRow - TopRow), 0, ext) : e.Handled = True
                Case Keys.PageDown : MoveCursor(Math.Max(1, BottomRow - TopRow), 0, ext) : e.Handled = True
                Case Keys.Home
                    If e.Control Then MoveCursor(-_rows.Count, -_cols.Count, ext) Else MoveCursor(0, -_cols.Count, ext)
                    e.Handled = True
                Case Keys.End
                    If e.Control Then MoveCursor(_rows.Count, _cols.Count, ext) Else MoveCursor(0, _cols.Count, ext)
                    e.Handled = True
                Case Keys.Enter
                    MoveByKeyAction(_keyActionEnter, e.Shift) : e.Handled = True
                Case Keys.F2
                    OpenEditor(_row, _col, Nothing) : e.Handled = True
                Case Keys.Space
                    If _row >= 0 AndAlso _col >= 0 AndAlso GetCellCheck(_row, _col) <> CheckEnum.None Then ToggleCheck(_row, _col) : e.Handled = True : e.SuppressKeyPress = True
                Case Keys.Add, Keys.Subtract
                    If _row >= 0 AndAlso _row < _rows.Count AndAlso _rows(_row)._isNode Then
                        SetCollapsed(_row, e.KeyCode = Keys.Subtract) : e.Handled = True
                    End If
            End Select
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse IsEditing Then Return
            If Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c AndAlso _row >= 0 AndAlso _col >= 0 AndAlso GetCellCheck(_row, _col) <> CheckEnum.None Then Return
            If _row >= 0 AndAlso _col >= 0 AndAlso CanEdit(_row, _col) Then
                OpenEditor(_row, _col, e.KeyChar)
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Only MoveDown, MoveAcross and MoveAcrossOut move the cursor; any other action does
        ''' nothing here. In the library, an Edit action starts editing the cell.
        ''' </summary>
        Private Sub MoveByKeyAction(action As KeyActionEnum, back As Boolean)
            Select Case action
                Case KeyActionEnum.MoveDown
                    MoveCursor(If(back, -1, 1), 0, False)
                Case KeyActionEnum.MoveAcross, KeyActionEnum.MoveAcrossOut
                    Dim c As Integer = NextVisibleCol(_col, If(back, -1, 1))
                    If c = _col Then
                        Dim r As Integer = NextShownRow(_row, If(back, -1, 1))
                        If r <> _row Then
                            [Select](r, If(back, LastVisibleCol(), NextVisibleCol(_cols.Fixed - 1, 1)))
                        ElseIf action = KeyActionEnum.MoveAcrossOut Then
                            Parent?.SelectNextControl(Me, Not back, True, True, True)
                        End If
                    Else
                        [Select](_row, c)
                    End If
            End Select
        End Sub

        Private Function NextShownRow(from As Integer, delta As Integer) As Integer
            Dim r As Integer = from
            Dim stepN As Integer = Math.Sign(delta)
            Dim remaining As Integer = Math.Abs(delta)
            Dim result As Integer = from
            While remaining > 0
                r += stepN
                If r < _rows.Fixed OrElse r >= _rows.Count Then Exit While
                If RowIsShown(r) Then result = r : remaining -= 1
            End While
            Return result
        End Function

        Private Function NextVisibleCol(from As Integer, delta As Integer) As Integer
            Dim c As Integer = from
            Dim stepN As Integer = Math.Sign(delta)
            Dim remaining As Integer = Math.Abs(delta)
            Dim result As Integer = from
            While remaining > 0
                c += stepN
                If c < _cols.Fixed OrElse c >= _cols.Count Then Exit While
                If _cols(c).Visible Then result = c : remaining -= 1
            End While
            Return result
        End Function

        Private Sub MoveCursor(dRow As Integer, dCol As Integer, extend As Boolean)
            If _rows.Count <= _rows.Fixed OrElse _cols.Count <= _cols.Fixed Then Return
            Dim baseRow As Integer = If(extend, _rowSel, _row)
            Dim baseCol As Integer = If(extend, _colSel, _col)
            If baseRow < _rows.Fixed Then baseRow = _rows.Fixed - 1 : If dRow = 0 Then dRow = 1
            If baseCol < _cols.Fixed Then baseCol = _cols.Fixed - 1 : If dCol = 0 Then dCol = 1
            Dim r As Integer = If(dRow = 0, baseRow, NextShownRow(baseRow, dRow))
            Dim c As Integer = If(dCol = 0, baseCol, NextVisibleCol(baseCol, dCol))
            If r < _rows.Fixed OrElse c < _cols.Fixed Then Return
            If extend Then
                [Select](_row, _col, r, c, False)
                ShowCell(r, c)
            Else
                [Select](r, c)
            End If
        End Sub
#End Region

#Region "mouse"
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            _mouseRow = RowAt(e.Y) : _mouseCol = ColAt(e.X)
            If _headerCol >= 0 AndAlso e.Button = MouseButtons.Left Then
                If Not _draggingCol AndAlso Math.Abs(e.X - _headerDownX) > 4 AndAlso (_allowDragging And AllowDraggingEnum.Columns) <> 0 Then
                    _draggingCol = True
                    Cursor = Cursors.SizeWE
                End If
            ElseIf _resizeCol >= 0 Then
                _cols(_resizeCol).Width = Math.Max(1, _resizeStartW + e.X - _resizeStartX)
                PositionEditor()
            ElseIf _selecting AndAlso e.Button = MouseButtons.Left AndAlso _mouseRow >= _rows.Fixed AndAlso _mouseCol >= _cols.Fixed Then
                If _selectionMode <> SelectionModeEnum.Cell AndAlso _selectionMode <> SelectionModeEnum.Row AndAlso _selectionMode <> SelectionModeEnum.Column Then
                    [Select](_row, _col, _mouseRow, _mouseCol, False)
                End If
            Else
                Cursor = If(ResizeColAt(e.X, e.Y) >= 0, Cursors.VSplit, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
        End Sub

        ''' <summary>Column whose right edge in the header is under the point (for resizing), or -1.</summary>
        Private Function ResizeColAt(x As Integer, y As Integer) As Integer
            If (_allowResizing And AllowResizingEnum.Columns) = 0 Then Return -1
            Dim r As Integer = RowAt(y)
            If r < 0 OrElse r >= _rows.Fixed Then Return -1
            For c As Integer = 0 To _cols.Count - 1
                If Not _cols(c).Visible OrElse Not _cols(c).AllowResizing Then Continue For
                Dim rect As Rectangle = GetCellRect(r, c)
                If Math.Abs(x - rect.Right) <= 2 Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If Not Focused AndAlso Not ContainsFocus Then Focus()
            _mouseRow = RowAt(e.Y) : _mouseCol = ColAt(e.X)
            If e.Button = MouseButtons.Left Then
                Dim rc As Integer = ResizeColAt(e.X, e.Y)
                If rc >= 0 Then
                    If IsEditing Then FinishEditing(False)
                    _resizeCol = rc : _resizeStartX = e.X : _resizeStartW = _cols(rc).WidthDisplay
                    Capture = True
                Else
                    MouseSelect(e)
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Private Sub MouseSelect(e As MouseEventArgs)
            Dim r As Integer = _mouseRow, c As Integer = _mouseCol
            If r < 0 OrElse c < 0 Then
                If IsEditing Then FinishEditing(False)
                Return
            End If
            If IsEditing AndAlso Not FinishEditing(False) Then Return
            If r < _rows.Fixed Then
                ' Column header: a click sorts by the column, a drag moves it (on mouse up).
                If c >= _cols.Fixed Then
                    _headerCol = c : _headerDownX = e.X : _draggingCol = False
                    Capture = True
                End If
                Return
            End If
            If c < _cols.Fixed Then
                ' Row header: select the row.
                If _rows.Count > _rows.Fixed AndAlso _cols.Count > _cols.Fixed Then
                    [Select](r, Math.Max(_col, _cols.Fixed), r, _cols.Count - 1, True)
                End If
                Return
            End If
            ' Node button.
            If NodeButtonRect(r, c).Contains(e.Location) Then
                SetCollapsed(r, Not _rows(r)._collapsed)
                Return
            End If
            ToMergedOrigin(r, c)
            If _selectionMode = SelectionModeEnum.ListBox Then
                If (ModifierKeys And Keys.Control) <> 0 Then
                    _rows(r).Selected = Not _rows(r).Selected
                ElseIf (ModifierKeys And Keys.Shift) <> 0 AndAlso _row >= _rows.Fixed Then
                    For k As Integer = _rows.Fixed To _rows.Count - 1
                        _rows(k).Selected = k >= Math.Min(_row, r) AndAlso k <= Math.Max(_row, r)
                    Next
                Else
                    For k As Integer = _rows.Fixed To _rows.Count - 1
                        _rows(k).Selected = (k = r)
                    Next
                End If
            End If
            If (ModifierKeys And Keys.Shift) <> 0 AndAlso _row >= _rows.Fixed AndAlso _selectionMode <> SelectionModeEnum.Cell AndAlso _selectionMode <> SelectionModeEnum.Row Then
                [Select](_row, _col, r, c, True)
            Else
                [Select](r, c, True)
            End If
            If _row <> r OrElse _col <> c Then Return
            _selecting = True
            Capture = True
            ' Check box or button in the cell.
            If CheckBoxRect(r, c).Contains(e.Location) Then
                ToggleCheck(r, c)
            ElseIf ComboListOf(r, c) <> "" AndAlso CanEdit(r, c) Then
                Dim rect As Rectangle = GetCellRect(r, c)
                If e.X >= rect.Right - 18 OrElse _showButtons = ShowButtonsEnum.Always Then
                    If ComboListOf(r, c).EndsWith("...") Then
                        OnCellButtonClick(New RowColEventArgs(r, c))
                    ElseIf OpenEditor(r, c, Nothing) AndAlso _editor Is _comboEditor Then
                        _comboEditor.DroppedDown = True
                    End If
                End If
            End If
        End Sub

        Private _headerCol As Integer = -1
        Private _headerDownX As Integer
        Private _draggingCol As Boolean

        Private Sub HeaderMouseUp(e As MouseEventArgs)
            Dim c As Integer = _headerCol
            _headerCol = -1
            If _draggingCol Then
                _draggingCol = False
                Cursor = Cursors.Default
                Dim target As Integer = ColAt(e.X)
                If target >= _cols.Fixed AndAlso target <> c Then
                    _cols.Move(c, target)
                    If _col = c Then _col = target
                End If
                Return
            End If
            If c < _cols.Count AndAlso _allowSorting <> AllowSortingEnum.None AndAlso _cols(c).AllowSorting AndAlso _rows.Count > _rows.Fixed Then
                Dim order As SortFlags = If(_sortCol = c AndAlso _sortOrder = SortFlags.Ascending, SortFlags.Descending, SortFlags.Ascending)
                Dim se As New SortColEventArgs(c, order)
                OnBeforeSort(se)
                If Not se.Cancel Then
                    If Not se.Handled Then Sort(se.Order, c)
                    _sortCol = c : _sortOrder = se.Order
                    OnAfterSort(New SortColEventArgs(c, se.Order))
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If _headerCol >= 0 AndAlso e.Button = MouseButtons.Left Then HeaderMouseUp(e)
            If _resizeCol >= 0 Then
                Dim c As Integer = _resizeCol
                _resizeCol = -1
                Capture = False
                OnAfterResizeColumn(New RowColEventArgs(-1, c))
            End If
            _selecting = False
            Capture = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            Dim p As Point = PointToClient(MousePosition)
            Dim r As Integer = RowAt(p.Y), c As Integer = ColAt(p.X)
            If ResizeColAt(p.X, p.Y) >= 0 Then
                AutoSizeCol(ResizeColAt(p.X, p.Y))
                Return
            End If
            ToMergedOrigin(r, c)
            If r >= _rows.Fixed AndAlso c >= _cols.Fixed AndAlso r = _row AndAlso c = _col AndAlso Not IsEditing Then
                If _rows(r)._isNode AndAlso c = TreeColumn() AndAlso Not CanEdit(r, c) Then
                    SetCollapsed(r, Not _rows(r)._collapsed)
                ElseIf GetCellCheck(r, c) = CheckEnum.None Then
                    OpenEditor(r, c, Nothing)
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If _vScroll.Visible Then
                Dim stepY As Integer = _rows.DefaultSize * 3
                Dim maxY As Integer = Math.Max(0, _vScroll.Maximum - _vScroll.LargeChange + 1)
                SetScroll(_scrollX, Math.Max(0, Math.Min(maxY, _scrollY - Math.Sign(e.Delta) * stepY)))
            End If
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

        Private Sub SetCollapsed(row As Integer, collapsed As Boolean)
            _rows(row).Node.Collapsed = collapsed
        End Sub
#End Region

        ' The editors take Escape and Enter for themselves, so the form's CancelButton/AcceptButton don't fire while editing.
        Private Class EditorTextBox
            Inherits TextBox
            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Return IsEditKey(keyData) OrElse MyBase.IsInputKey(keyData)
            End Function
        End Class

        Private Class EditorComboBox
            Inherits ComboBox
            Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
                Return IsEditKey(keyData) OrElse MyBase.IsInputKey(keyData)
            End Function
        End Class

        Private Shared Function IsEditKey(keyData As Keys) As Boolean
            Return (keyData And Keys.KeyCode) = Keys.Escape OrElse (keyData And Keys.KeyCode) = Keys.Enter
        End Function

    End Class

End Namespace
