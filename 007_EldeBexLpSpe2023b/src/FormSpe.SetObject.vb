' Applies one property value, chosen by eProperty, to a form control or to the form itself. Option
' Strict Off lets the single Object parameter take any control type through late binding. Some
' branches also read per-control settings from the mcCtr table for nCtrNo by column index. The
' lists work in pairs: eItem and eGridItem fill a grid, option box or combo box and store an item
' number with each entry, and eNo later selects the entry whose stored number matches, so eNo only
' works after those lists are filled. Calling eItem with bClear true starts a new list, and later
' calls append to it.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class FormSpe
	Inherits System.Windows.Forms.Form
#Region "メソッド群"
	''==========================================================================================
	Private Sub SetObject(ByVal nCtrNo As Integer, ByVal obj As Object, ByVal eProperty As genmProperty, ByVal nItemCnt As Integer, ByVal bClear As Boolean, ByVal vValue As Object, ByVal vOldValue As Object)
		' Records this call, with its control number and property, in the shared gsProcName before
		' any property is applied.
		gsProcName = "formSpe.SetObject(" & nCtrNo & ",obj," & eProperty & ")"
		
        Dim L As Integer
        Dim sTmp As String
        Dim aData() As String

		With obj
            Select Case eProperty
                Case genmProperty.eText
                    ' When the flag in column 8 of the control's settings is true, the text is
                    ' rounded using the setting in column 7 before it is shown.
                    Dim obj1 As Object = mcCtr(nCtrNo, 8).TrueValue
                    If GetToBln(obj1) Then
                        vValue = ProcRoundValue(CStr(vValue), mcCtr(nCtrNo, 7).TrueValue)
                    End If

                    Dim sCtrName As String = GetControlName(obj.Name)

                    ' 2CボックスでのTextは実行しない
                    If sCtrName = "cboList" Or sCtrName = "UserOpts" Then Exit Sub
                    .Text = vValue

                Case genmProperty.eNo
                    If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then '*** SPLGRID ***
                        With CType(obj, C1.Win.C1FlexGrid.C1FlexGrid)
                            ' Searches the non-fixed rows for the one whose column 2 equals
                            ' vValue. Column 2 holds the item number written by the eItem branch,
                            ' and the first match becomes the current row.
                            For L = .Rows.Fixed To .Rows.Count - 1
                                If .Item(L, 2) = CInt(vValue) Then
                                    .Row = L
                                    Exit For
                                End If
                            Next L
                        End With
                    ElseIf TypeOf obj Is System.Windows.Forms.ComboBox Then 
                        With CType(obj, System.Windows.Forms.ComboBox)
                            For L = 0 To .Items.Count - 1
                                ' A null vValue is compared as 0. Each item's ItemData is matched
                                ' against it, and the first match is selected.
                                If .Items(L).ItemData = ThatsNullNum(vValue, 0) Then
                                    .SelectedIndex = L
                                    Exit For
                                End If
                            Next L
                        End With
                    ElseIf TypeOf obj Is userOptionBox Then 
                        With CType(obj, userOptionBox)
                            ' Matches against the ItemData values stored by the eItem branch
                            ' through ItemData(ListCount - 1).
                            For L = 0 To obj.ListCount - 1
                                If obj.ItemData(L) = CInt(vValue) Then
                                    obj.ListIndex = L
                                    Exit For
                                End If
                            Next L
                        End With
                    Else
                        With CType(obj, System.Windows.Forms.ComboBox)
                            For L = 0 To obj.Item.Count - 1
                                If obj.ItemData(L) = CInt(vValue) Then
                                    obj.ListIndex = L
                                    Exit For
                                End If
                            Next L
                        End With
                    End If

                Case genmProperty.eListIndex
                    ' Standard list controls take the index through SelectedIndex. Any other
                    ' object is assumed to expose ListIndex, which is resolved at run time.
                    If TypeOf obj Is ListControl Then obj.SelectedIndex = vValue Else obj.ListIndex = vValue

                Case genmProperty.eCaption
                    '** キャプション設定 **'
                    If obj Is Me Then
                        '** 機能名称表示 **'
                        If gbStaffMode Then
                            ' Only the form's own caption gets the staff-mode suffix. Captions of
                            ' other controls are shown unchanged.
                            obj.Text = vValue & " - スタッフモード"
                        Else
                            obj.Text = vValue
                        End If
                    Else
                        obj.Text = vValue
                    End If

                Case genmProperty.eValue
                    .Checked = vValue

                Case genmProperty.eTitle
                    .Text = vValue

                Case genmProperty.eTitleBold
                    .FontBold = vValue

                Case genmProperty.eHead
                    '** ヘッダー **'
                    '*****         文字があるとき、ヘッダーコントロール表示 *****
                    .Text = vValue
                    ' The header stays hidden whenever its text is empty, whatever the flag in
                    ' column 11 says. With text, it shows only if that flag is true.
                    obj.Visible = (Len(vValue) > 0) And GetToBln(mcCtr(nCtrNo, 11).TrueValue)

                Case genmProperty.eHip
                    '** 単位 **'
                    .Text = vValue

                Case genmProperty.eInfo1
                    '** 説明Ｉ **'
                    .Text = vValue

                Case genmProperty.eLocked
                    obj.ReadOnly = vValue

                Case genmProperty.eVisible
                    '### SUBF ###
                    If mbResizeFinish Then
                        ' Nothing happens until mbResizeFinish is set, and then only when the
                        ' visible state differs from vOldValue, so ProcSlidTop runs once per real
                        ' change.
                        If GetToBln(vValue) <> GetToBln(vOldValue) Then
                            ProcSlidTop(nCtrNo, GetToBln(vValue))
                            vOldValue = vValue
                        End If
                    End If

                Case genmProperty.eEnabled
                    If TypeOf obj Is System.Windows.Forms.GroupBox Then
                        ' Group boxes and panels pass the state to ProcFrameEnabled instead of
                        ' setting Enabled directly.
                        ProcFrameEnabled(obj, CBool(vValue))
                    ElseIf TypeOf obj Is System.Windows.Forms.Panel Then
                        ProcFrameEnabled(obj, CBool(vValue))
                    Else
                        '** 可 **'
                        If obj.Parent Is Nothing OrElse Not (obj.Parent.Enabled OrElse (obj.Parent.Enabled = False AndAlso vValue = False)) Then
                            Exit Sub
                        End If

                        obj.Enabled = vValue

                        If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then '*** SPLGRID ***
                            SetGridEnabledColor(obj, CBool(vValue))
                        End If
                        ' The same enabled state is copied to the header, title, unit and first
                        ' description controls tied to this control number.
                        obj = GetCtrNo2Object(nCtrNo, genmProperty.eHead)
                        obj.Enabled = vValue
                        obj = GetCtrNo2Object(nCtrNo, genmProperty.eTitle)
                        obj.Enabled = vValue
                        obj = GetCtrNo2Object(nCtrNo, genmProperty.eHip)
                        obj.Enabled = vValue
                        obj = GetCtrNo2Object(nCtrNo, genmProperty.eInfo1)
                        obj.Enabled = vValue
                    End If

                Case genmProperty.eEditable
                    ' Tests bit value 4 of vValue. For example, 6 And 4 gives 4, which is
                    ' non-zero, so every row from 1 on gets the editable marker in column 0.
                    If vValue And 4 Then
                        '** 行ごと編集 chg 98/4/30
                        '** fix 00/4/17
                        If obj.Rows.Count > 1 Then '*** SPLGRID ***
                            For L = 1 To obj.Rows.Count - 1 '*** SPLGRID ***
                                obj.item(L, 0) = ThatsNullNum(genumGridCriEditable.eTrue, 0).ToString '*** SPLGRID ***
                            Next L
                        End If
                    End If
                    ' The grid colour follows the flag in column 19 of the control's settings, not
                    ' vValue.
                    SetGridEnabledColor(obj, GetToBln(mcCtr(nCtrNo, 19).TrueValue))

                Case genmProperty.eItem
                    '** 項目[Add]
                    '*** SPLGRID ***
                    If TypeOf obj Is C1.Win.C1FlexGrid.C1FlexGrid Then '*** SPLGRID ***
                        With CType(obj, C1.Win.C1FlexGrid.C1FlexGrid) '*** SPLGRID ***
                            If bClear Then
                                ' Clearing removes only the data rows and keeps the fixed header
                                ' rows.
                                .Rows.Count = .Rows.Fixed
                            End If
                            ' Appends one row with the item text in column 1 and nItemCnt in
                            ' column 2, which is the column the eNo branch searches.
                            .Rows.Count += 1
                            .Item(.Rows.Count - 1, 1) = vValue
                            .Item(.Rows.Count - 1, 2) = nItemCnt
                        End With '*** SPLGRID ***
                    ElseIf TypeOf obj Is userOptionBox Then
                        If bClear Then
                            obj.Clear()
                        End If
                        obj.AddItem(vValue)
                        obj.ItemData(obj.ListCount - 1) = nItemCnt
                    Else
                        If bClear Then
                            obj.Items.Clear()
                        End If
                        ' Each combo entry wraps the text together with nItemCnt so that eNo can
                        ' find it again by number.
                        obj.Items.Add(New ClassComboBoxItem(vValue, nItemCnt))
                    End If

                Case genmProperty.eInfo2
                    If Len(vValue) <> 0 Then
                        ' A non-empty description underlines the control and switches to the Help
                        ' cursor. An empty one restores regular style and the default cursor.
                        obj.Font = New System.Drawing.Font(ThatsNull(obj.Font.Name), ThatsNullCur(obj.Font.Size, 0), System.Drawing.FontStyle.Underline)
                        obj.Cursor.Current = System.Windows.Forms.Cursors.Help
                    Else
                        obj.Font = New System.Drawing.Font(ThatsNull(obj.Font.Name), ThatsNullCur(obj.Font.Size, 0), System.Drawing.FontStyle.Regular)
                        obj.Cursor.Current = System.Windows.Forms.Cursors.Default
                    End If

                Case genmProperty.eLimit
                    If CBool(vValue) = True Then
                        obj.ForeColor = System.Drawing.SystemColors.ControlText
                    Else
                        ' A false vValue shows the text in gcolorWordRed. A true value restores
                        ' the normal system text colour.
                        obj.ForeColor = gcolorWordRed
                    End If
                Case genmProperty.eMaxBytes
                    ' コントロールに入力制限する文字数を設定する。文字数は半角でカウントする。
                    SetControlnputMaxLength(CType(obj, System.Windows.Forms.Control), CInt(vValue))

                Case genmProperty.eGridItem
                    Dim obj2 As C1.Win.C1FlexGrid.C1FlexGrid = CType(obj, C1.Win.C1FlexGrid.C1FlexGrid)
                    If bClear Then
                        obj2.Rows.Count = obj2.Rows.Fixed
                    End If
                    ' A non-zero bit value 4 in column 24 of the settings causes each added row to
                    ' start with the editable marker in column 0. For example, a setting of 4 or 5
                    ' sets it, while 0 or 3 leaves column 0 empty.
                    If (ThatsNullInt(mcCtr(nCtrNo, 24).TrueValue, 0) And 4) <> 0 Then
                        sTmp = ThatsNullNum(genumGridCriEditable.eTrue, 0).ToString
                    Else
                        sTmp = ""
                    End If

                    If Not vValue Is Nothing Then
                        ' The detail string is split on gsSep into records of six fields each. At
                        ' least one full record, index 5 or higher, is needed before anything is
                        ' added.
                        aData = Split(GetCriDetail(CStr(vValue), True), gsSep)
                        If UBound(aData) >= 5 Then
                            For L = 0 To UBound(aData) Step 6
                                ' The prefix test is case-insensitive because the field is
                                ' upper-cased only for the comparison.
                                If aData(L + 1).ToUpper.StartsWith("NEWCODE;") = False Then
                                    ' Ordinary records are added only when their second field has
                                    ' length 10, 11, 12 or 14. Records with any other length are
                                    ' dropped silently.
                                    Select Case Len(aData(L + 1))
                                        Case 10, 11, 12, 14
                                            ' An empty first field is stored as "0".
                                            If Len(aData(L)) = 0 Then aData(L) = "0"
                                            ' The row holds the editable marker, then fields one
                                            ' to five, then the sixth field formatted as a number.
                                            obj2.AddItem(sTmp & vbTab & aData(L) & vbTab & aData(L + 1) & vbTab & aData(L + 2) & vbTab & aData(L + 3) & vbTab & aData(L + 4) & vbTab & GetNumFormat(aData(L + 5)))

                                    End Select
                                Else
                                    ' プリンタ選択は22とする。
                                    Dim iCallBackFuncNo As Integer = 22
                                    ' Keeps the text after the prefix. For example, "newcode;ABC"
                                    ' gives "ABC", because the prefix length is the same in either
                                    ' case.
                                    Dim sScript = aData(L + 1).Substring("NEWCODE;".Length)
                                    obj2.AddItem(iCallBackFuncNo.ToString & vbTab & aData(L) & vbTab & sScript & vbTab & aData(L + 2) & vbTab & aData(L + 3) & vbTab & aData(L + 4) & vbTab & "0")
                                    ' Marks the row as user input through UserData. Its last
                                    ' column is fixed at "0" rather than a formatted value.
                                    obj2.Rows(obj2.Rows.Count - 1).UserData = genumGridCriEditable.eIsUserInput
                                End If
                            Next L
                        End If
                    End If
                    SetGridEnabledColor(obj2, GetToBln(mcCtr(nCtrNo, 19).TrueValue))
                Case genmProperty.ecCode
                    ' リスト内にコード値が存在する場合、その行にカーソルをあてる
                    If obj.Rows.Count > 1 Then
                        For L = 1 To obj.Rows.Count - 1
                            If obj.TextMatrix(L, 1) = vValue Then
                                Exit For
                            End If
                        Next L
                        ' When no row's column 1 matches, the loop ends with L one past the last
                        ' row. Row 1 then receives the code in the CODE column and becomes the
                        ' target.
                        If L > obj.Rows.Count - 1 Then
                            L = 1
                            obj.TextMatrix(L, obj.ColIndex("CODE")) = vValue
                        End If
                        ' Moving to row 0 first means the final assignment always changes the
                        ' current row, even when L was already current.
                        obj.Row = 0
                        obj.Row = L
                        ' 表示領域内にある場合はスクロールしない
                        If obj.RowIsVisible(L) = False Then
                            ' Scrolls only when the row is off screen. The target row is then
                            ' placed at the top.
                            obj.TopRow = L
                        End If
                    End If

                Case genmProperty.eCName, genmProperty.ecStand, genmProperty.eCUnit, genmProperty.eCPrice
                    If obj.Rows.Count > 1 Then
                        If eProperty = genmProperty.eCPrice Then
                            ' The target column is the NAME column index plus this property's
                            ' distance from eCName in the enumeration. Only the price value is
                            ' formatted as a number.
                            obj.TextMatrix(obj.Row, obj.ColIndex("NAME") + eProperty - genmProperty.eCName) = GetNumFormat(vValue)
                        Else
                            obj.TextMatrix(obj.Row, obj.ColIndex("NAME") + eProperty - genmProperty.eCName) = vValue
                        End If
                    End If

                Case genmProperty.eNumOnly
                    '### 67 8/9 半角入力
                    If TypeOf obj Is System.Windows.Forms.ComboBox Or TypeOf obj Is System.Windows.Forms.TextBox Then
                        If vValue Then
                            ' Numeric-only combo boxes and text boxes turn the IME off. Otherwise
                            ' IME handling is left to the system.
                            obj.IMEMode = System.Windows.Forms.ImeMode.Off
                        Else
                            obj.IMEMode = System.Windows.Forms.ImeMode.NoControl
                        End If
                    End If

                Case genmProperty.eHeadBold
                    ' Acts only when the requested state differs from vOldValue. This matters
                    ' because the bold style moves the control up by 30 and the regular style
                    ' moves it back, so repeated calls would otherwise keep shifting it.
                    If GetToBln(vOldValue) <> vValue Then
                        If vValue Then
                            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                            .BackColor = System.Drawing.SystemColors.WindowText
                            .ForeColor = System.Drawing.SystemColors.HighlightText
                            With CType(obj.Font, System.Drawing.Font)
                                obj.Font = New System.Drawing.Font(.Name, .Size, System.Drawing.FontStyle.Bold)
                            End With
                            .Top -= 30
                        Else
                            .BorderStyle = System.Windows.Forms.BorderStyle.None
                            .BackColor = System.Drawing.SystemColors.Control
                            .ForeColor = System.Drawing.SystemColors.WindowText
                            With CType(obj.Font, System.Drawing.Font)
                                obj.Font = New System.Drawing.Font(.Name, .Size, System.Drawing.FontStyle.Regular)
                            End With
                            .Top += 30
                            .Autosize = True
                        End If
                    End If

                ' No action is taken for the rounding and line-count properties.
                Case genmProperty.eRound

                Case genmProperty.eLines

            End Select
        End With
		
	End Sub
#End Region
End Class
