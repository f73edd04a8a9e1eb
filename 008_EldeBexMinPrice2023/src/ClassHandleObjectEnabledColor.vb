' Records the colors of controls on a Windows Forms form, and later switches groups of those
' controls between an enabled look and a grayed, disabled look, including C1FlexGrid styles. Init
' walks the whole control tree once. It sorts each control with GetObjectType and stores its
' colors in two parallel arrays under a key that includes the parent's name. SetEnabledChild then
' finds the controls whose Parent is a given container and grays them on disable. On enable it
' restores the stored colors, or uses system colors when no entry exists, so Init should run while
' controls still show their normal colors.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic

Friend Class ClassHandleObjectEnabledColor
    ''' <summary>
    ''' Categories from GetObjectType that decide how a control is treated. eDoNothing controls are
    ''' neither recolored nor toggled, but their children are still searched.
    ''' </summary>
    Private Enum menumObjectType
        eCheckBox
        eCombo
        eFrame
        eLabel
        eText
        eVSGrid
        eImageList
        eCommandButton
        eOption
        eDTPicker
        eUpDown
        eTreeView
        ''' <summary>
        ''' A control only gets this category when it matches none of the listed types and its
        ''' lowercased name starts with "lbl", because every real Label is classed as eLabel first.
        ''' </summary>
        eLabelA '●ラベル追加(ラベル[コントロール名]のラベルオブジェクトを選択した場合の処理を追加する為)
        eListBox '●ＬＩＳＴＢＯＸコントロールを追加②
        eNumericUpDown
        eDoNothing
    End Enum

    ''' <summary>
    ''' Row indexes into mcolorObjectColorProperty. eEnd is only a count, so rows run from 0 to eEnd
    ''' - 1, which gives 13 rows, eBackColor through eTextStyleFixed. Plain controls fill only the
    ''' eBackColor and eForeColor rows.
    ''' </summary>
    Private Enum menumObjectColorProperty
        eBackColor
        eBackColorBkg
        eBackColorFixed
        eBackColorSel
        eBackColorAlternate
        eBackColorFrozen
        eForeColor
        eForeColorFixed
        eForeColorSel
        eGridColor
        eGridColorFixed
        eTextStyle
        eTextStyleFixed
        eEnd
    End Enum

    ''' <summary>
    ''' Keys of the saved entries, where index i matches column i of mcolorObjectColorProperty.
    ''' Plain controls use ParentName.ControlName and grids use FormName.GridName, so a lookup must
    ''' build its key the same way the save did.
    ''' </summary>
    Private msObjectName() As String
    ''' <summary>
    ''' Saved colors and text effects, one column per key, with colors and TextEffectEnum values
    ''' boxed together as Object. The key index is the last dimension because ReDim Preserve can
    ''' only grow the last dimension.
    ''' </summary>
    Private mcolorObjectColorProperty(,) As Object

    ''' <summary>
    ''' Enables or disables each handled control whose Parent is ctrParent, scanning from the form's
    ''' top-level controls. Unhandled controls, including Panel and PictureBox, are left as they
    ''' are, but their children are searched through SetEnabledChildFindControls. Example: GroupBox
    ''' g holds Panel p, which holds TextBox t. Calling this for g leaves t unchanged, because
    ''' t.Parent is p.
    ''' </summary>
    Public Sub SetEnabledChild(ByRef frmTarget As System.Windows.Forms.Form, ByRef ctrParent As Object, ByVal bEnabled As Boolean)

        ' Late-bound errors are skipped statement by statement. This includes exceptions that
        ' escape SetEnabledChildFindControls, which has no handler of its own, so such an
        ' exception ends that subtree's search.
        On Error Resume Next

        Dim declaredCtrTarget As Object
        Dim bResult As Boolean

        For Each declaredCtrTarget In frmTarget.Controls

            bResult = False
            If GetObjectType(declaredCtrTarget) <> menumObjectType.eDoNothing Then

                ' The container itself is never changed, only what it holds.
                If declaredCtrTarget IsNot ctrParent Then
                    If declaredCtrTarget.Parent Is ctrParent Then
                        Select Case GetObjectType(declaredCtrTarget)
                            Case menumObjectType.eFrame

                                ' Scans the whole form again with the GroupBox as the parent, so
                                ' that pass matches the GroupBox's direct children.
                                SetEnabledChild(frmTarget, declaredCtrTarget, bEnabled)
                                declaredCtrTarget.Enabled = bEnabled

                                bResult = True

                            Case menumObjectType.eCombo, menumObjectType.eText, menumObjectType.eOption, menumObjectType.eListBox, menumObjectType.eNumericUpDown        '●2008/05/20()     16:23ＬＩＳＴＢＯＸコントロールを追加、NumericUpDownコントロール③

                                ' SetEnabledControl already sets Enabled, so the next line repeats
                                ' it.
                                SetEnabledControl(declaredCtrTarget, bEnabled)
                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True

                            ' These types keep their colors, and only Enabled changes.
                            Case menumObjectType.eCheckBox, menumObjectType.eCommandButton, menumObjectType.eDTPicker, menumObjectType.eUpDown, menumObjectType.eTreeView   '●DateTimePickerコントロールを追加①

                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True

                            ' A label gets no Enabled assignment here; if it is recolored,
                            ' SetEnabledControl sets Enabled as part of that.
                            Case menumObjectType.eLabel
                                '●凸コントロールにしたら色変更
                                If (declaredCtrTarget.Appearance = 1) Then
                                    SetEnabledControl(declaredCtrTarget, bEnabled)
                                    bResult = True
                                End If

                            Case menumObjectType.eVSGrid

                                SetEnabledGrid(declaredCtrTarget, bEnabled)
                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True

                        End Select
                    End If
                End If
            End If
            ' Anything not handled, whether a skipped type, a control under another parent or the
            ' container itself, is searched through its own children for deeper matches.
            If (bResult = False) And (declaredCtrTarget.Controls.Count > 0) Then
                SetEnabledChildFindControls(declaredCtrTarget, ctrParent, bEnabled)
            End If
        Next

        ' Clears any skipped error so Err reads zero when control returns to the caller.
        If Err.Number <> 0 Then Err.Clear()


    End Sub

    ''' <summary>
    ''' Uses the same matching as SetEnabledChild but scans only objTarget's own Controls instead of
    ''' the whole form. ctrParent is passed down unchanged, so at any depth only controls whose
    ''' Parent is ctrParent are changed.
    ''' </summary>
    Private Sub SetEnabledChildFindControls(ByRef objTarget As Object, ByRef ctrParent As Object, ByVal bEnabled As Boolean)

        Dim declaredCtrTarget As Object
        Dim bResult As Boolean

        For Each declaredCtrTarget In objTarget.Controls
            bResult = False
            If GetObjectType(declaredCtrTarget) <> menumObjectType.eDoNothing Then
                If declaredCtrTarget IsNot ctrParent Then
                    If declaredCtrTarget.Parent Is ctrParent Then
                        Select Case GetObjectType(declaredCtrTarget)
                            Case menumObjectType.eFrame
                                ' For a GroupBox the scan goes into its own Controls with the
                                ' GroupBox as the parent, instead of rescanning the form.
                                SetEnabledChildFindControls(declaredCtrTarget, declaredCtrTarget, bEnabled)
                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True

                            Case menumObjectType.eCombo, menumObjectType.eText, menumObjectType.eOption, menumObjectType.eListBox, menumObjectType.eNumericUpDown
                                SetEnabledControl(declaredCtrTarget, bEnabled)
                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True

                            Case menumObjectType.eCheckBox, menumObjectType.eCommandButton, menumObjectType.eDTPicker, menumObjectType.eUpDown, menumObjectType.eTreeView
                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True

                            Case menumObjectType.eLabel
                                ' Only labels drawn Flat or Standard are recolored and toggled;
                                ' Popup and System labels are left as they are.
                                If (CType(declaredCtrTarget, Label).FlatStyle = FlatStyle.Flat) Or (CType(declaredCtrTarget, Label).FlatStyle = FlatStyle.Standard) Then
                                    SetEnabledControl(declaredCtrTarget, bEnabled)
                                    bResult = True
                                End If

                            Case menumObjectType.eVSGrid
                                SetEnabledGrid(declaredCtrTarget, bEnabled)
                                declaredCtrTarget.Enabled = bEnabled
                                bResult = True
                        End Select
                    End If
                End If
            End If
            If (bResult = False) And (declaredCtrTarget.Controls.Count > 0) Then
                SetEnabledChildFindControls(declaredCtrTarget, ctrParent, bEnabled)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Disabling always writes a Control background and GrayText foreground, then clears Enabled.
    ''' Enabling first tries to restore saved colors. LoadColorProperty returns True when it found
    ''' an entry, so bResult is True exactly when nothing was restored and defaults must be written.
    ''' </summary>
    Public Sub SetEnabledControl(ByRef objTarget As Object, ByVal bEnabled As Boolean)

        On Error Resume Next

        Dim bResult As Boolean
        Dim objApp As Object
        objApp = objTarget

        If bEnabled = True Then
            Select Case GetObjectType(objTarget)
                Case menumObjectType.eLabel
                    bResult = Not (LoadColorProperty(objTarget))
                Case menumObjectType.eText
                    bResult = Not (LoadColorProperty(objTarget))
                Case menumObjectType.eCombo
                    bResult = Not (LoadColorProperty(objTarget))
                Case menumObjectType.eOption
                    bResult = Not (LoadColorProperty(objTarget))
                Case menumObjectType.eLabelA
                    bResult = Not (LoadColorProperty(objTarget))
                Case menumObjectType.eListBox
                    bResult = Not (LoadColorProperty(objTarget))
                Case Else
                    bResult = True
            End Select

            ' Types with no saved entry, and types not listed above such as NumericUpDown, get
            ' Control/ControlText, except that text boxes, list boxes and NumericUpDown get the
            ' Window background.
            If bResult = True Then
                Select Case GetObjectType(objTarget)
                    Case menumObjectType.eText, menumObjectType.eListBox, menumObjectType.eNumericUpDown
                        objApp.BackColor = System.Drawing.SystemColors.Window 'SystemColorConstants.vbWindowBackground
                    Case Else
                        objApp.BackColor = System.Drawing.SystemColors.Control 'SystemColorConstants.vbWindowBackground
                End Select
                objApp.ForeColor = System.Drawing.SystemColors.ControlText     'SystemColorConstants.vbWindowText
            End If

            objApp.Enabled = True
        Else
            objApp.BackColor = System.Drawing.SystemColors.Control     'SystemColorConstants.vbButtonFace
            objApp.ForeColor = System.Drawing.SystemColors.GrayText     'SystemColorConstants.vbGrayText
            objApp.Enabled = False
        End If

        objApp = Nothing


        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Recolors a C1FlexGrid through its Styles rather than through control colors. BeginUpdate and
    ''' EndUpdate bracket the changes so the grid repaints once at the end. Enabling restores the
    ''' styles saved under FormName.GridName when that entry exists. Disabling grays every style and
    ''' gives the text an Inset effect.
    ''' </summary>
    Public Sub SetEnabledGrid(ByRef gridTarget As C1FlexGrid, ByVal bEnabled As Boolean)

        On Error Resume Next

        Dim objApp As C1FlexGrid

        objApp = gridTarget
        '
        objApp.BeginUpdate()
        If bEnabled = True Then
            ' False means there is no saved entry, for example when the grid was already disabled
            ' when Init ran.
            If LoadGridColorProperty(gridTarget) = False Then
                objApp.Styles.Normal.BackColor = System.Drawing.SystemColors.Window         ' SystemColorConstants.vbWindowBackground
                objApp.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.Window      ' SystemColorConstants.vbWindowBackground
                objApp.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control         ' SystemColorConstants.vbButtonFace
                objApp.Styles.Highlight.BackColor = System.Drawing.SystemColors.Highlight   ' SystemColorConstants.vbHighlight
                objApp.Styles.Alternate.BackColor = System.Drawing.SystemColors.Window      ' SystemColorConstants.vbWindowBackground
                objApp.Styles.Frozen.BackColor = System.Drawing.SystemColors.Window         ' SystemColorConstants.vbWindowBackground

                objApp.Styles.Normal.ForeColor = System.Drawing.SystemColors.WindowText     ' SystemColorConstants.vbWindowText
                objApp.Styles.Fixed.ForeColor = System.Drawing.SystemColors.WindowText      'SystemColorConstants.vbWindowText
                objApp.Styles.Highlight.ForeColor = System.Drawing.SystemColors.HighlightText    'SystemColorConstants.vbHighlightText

                objApp.Styles.Normal.Border.Color = System.Drawing.SystemColors.Control         'SystemColorConstants.vbButtonFace
                objApp.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Window           'SystemColorConstants.vbWindowBackground

                objApp.Styles.Normal.TextEffect = TextEffectEnum.Flat
                objApp.Styles.Fixed.TextEffect = TextEffectEnum.Flat
            End If
            objApp.Enabled = True
        Else
            objApp.Styles.Normal.BackColor = System.Drawing.SystemColors.Control        ' SystemColorConstants.vbButtonFace
            objApp.Styles.EmptyArea.BackColor = System.Drawing.SystemColors.Control     ' SystemColorConstants.vbButtonFace
            objApp.Styles.Fixed.BackColor = System.Drawing.SystemColors.Control         ' SystemColorConstants.vbButtonFace
            objApp.Styles.Highlight.BackColor = System.Drawing.SystemColors.Control     ' SystemColorConstants.vbButtonFace
            objApp.Styles.Alternate.BackColor = System.Drawing.SystemColors.Control     ' SystemColorConstants.vbButtonFace
            objApp.Styles.Frozen.BackColor = System.Drawing.SystemColors.Control        ' SystemColorConstants.vbButtonFace

            objApp.Styles.Normal.ForeColor = System.Drawing.SystemColors.GrayText       ' SystemColorConstants.vbGrayText
            objApp.Styles.Fixed.ForeColor = System.Drawing.SystemColors.GrayText        ' SystemColorConstants.vbGrayText
            objApp.Styles.Highlight.ForeColor = System.Drawing.SystemColors.GrayText    ' SystemColorConstants.vbGrayText

            objApp.Styles.Normal.Border.Color = System.Drawing.SystemColors.Control     ' SystemColorConstants.vbButtonFace
            objApp.Styles.Fixed.Border.Color = System.Drawing.SystemColors.Control      ' SystemColorConstants.vbButtonFace

            objApp.Styles.Normal.TextEffect = TextEffectEnum.Inset
            objApp.Styles.Fixed.TextEffect = TextEffectEnum.Inset
            objApp.Enabled = False
        End If
        objApp.EndUpdate()
        objApp = Nothing

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Stores all 13 style values of a grid under FormName.GridName. A grid that is disabled at
    ''' save time gets no entry, so it never records a grayed look as its normal one. When it is
    ''' enabled later, SetEnabledGrid falls back to its defaults.
    ''' </summary>
    Private Sub SaveGridColorProperty(ByRef gridTarget As C1FlexGrid)

        On Error Resume Next

        If gridTarget.Enabled = False Then Exit Sub
        Dim i As Integer
        Dim sObject As String

        sObject = gridTarget.FindForm.Name & "." & gridTarget.Name

        ' Linear search for an existing key. With no match the loop ends at i = UBound + 1, which
        ' is where the new entry goes. Example: with slots 0 to 2 and no match, i is 3, both
        ' arrays grow to index 3 and the key is written there. A key that is already present is
        ' overwritten in place.
        For i = 0 To UBound(msObjectName)
            If msObjectName(i) = sObject Then Exit For
        Next i

        If i > UBound(msObjectName) Then
            ReDim Preserve msObjectName(i)
            ReDim Preserve mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, i)
            msObjectName(i) = sObject
        End If

        Dim objApp As C1FlexGrid
        objApp = gridTarget
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i) = objApp.Styles.Normal.BackColor
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColorBkg, i) = objApp.Styles.EmptyArea.BackColor
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFixed, i) = objApp.Styles.Fixed.BackColor
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColorSel, i) = objApp.Styles.Highlight.BackColor
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColorAlternate, i) = objApp.Styles.Alternate.BackColor
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFrozen, i) = objApp.Styles.Frozen.BackColor

        mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i) = objApp.Styles.Normal.ForeColor
        mcolorObjectColorProperty(menumObjectColorProperty.eForeColorFixed, i) = objApp.Styles.Fixed.ForeColor
        mcolorObjectColorProperty(menumObjectColorProperty.eForeColorSel, i) = objApp.Styles.Highlight.ForeColor

        mcolorObjectColorProperty(menumObjectColorProperty.eGridColor, i) = objApp.Styles.Normal.Border.Color
        mcolorObjectColorProperty(menumObjectColorProperty.eGridColorFixed, i) = objApp.Styles.Fixed.Border.Color
        ' TextEffect is stored as its enum value and cast back to TextEffectEnum on load.
        mcolorObjectColorProperty(menumObjectColorProperty.eTextStyle, i) = objApp.Styles.Normal.TextEffect
        mcolorObjectColorProperty(menumObjectColorProperty.eTextStyleFixed, i) = objApp.Styles.Fixed.TextEffect
        objApp = Nothing

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Writes a grid's saved styles back and returns True, or returns False and changes nothing
    ''' when no key matches. Errors during the writes are skipped, so a partial restore still
    ''' returns True.
    ''' </summary>
    Private Function LoadGridColorProperty(ByRef gridTarget As C1FlexGrid) As Boolean

        On Error Resume Next

        Dim i As Integer
        Dim sObject As String
        sObject = gridTarget.FindForm.Name & "." & gridTarget.Name

        For i = 0 To UBound(msObjectName)
            If msObjectName(i) = sObject Then Exit For
        Next i

        If i <= UBound(msObjectName) Then

            Dim objApp As C1FlexGrid
            objApp = gridTarget
            objApp.Styles.Normal.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i)
            objApp.Styles.EmptyArea.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorBkg, i)
            objApp.Styles.Fixed.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFixed, i)
            objApp.Styles.Highlight.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorSel, i)
            objApp.Styles.Alternate.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorAlternate, i)
            objApp.Styles.Frozen.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColorFrozen, i)

            objApp.Styles.Normal.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i)
            objApp.Styles.Fixed.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColorFixed, i)
            objApp.Styles.Highlight.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColorSel, i)

            objApp.Styles.Normal.Border.Color = mcolorObjectColorProperty(menumObjectColorProperty.eGridColor, i)
            objApp.Styles.Fixed.Border.Color = mcolorObjectColorProperty(menumObjectColorProperty.eGridColorFixed, i)

            objApp.Styles.Normal.TextEffect = CType(mcolorObjectColorProperty(menumObjectColorProperty.eTextStyle, i), TextEffectEnum)
            objApp.Styles.Fixed.TextEffect = CType(mcolorObjectColorProperty(menumObjectColorProperty.eTextStyleFixed, i), TextEffectEnum)
            objApp = Nothing

            LoadGridColorProperty = True
        Else
            LoadGridColorProperty = False
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Saves only BackColor and ForeColor under ParentName.ControlName. There is no Enabled check,
    ''' so a control already disabled at Init keeps whatever colors it shows then.
    ''' </summary>
    Private Sub SaveColorProperty(ByRef objTarget As Object)

        On Error Resume Next

        Dim i As Integer
        Dim sObject As String

        sObject = objTarget.Parent.Name & "." & objTarget.Name
        If IsArray(objTarget) Then sObject = sObject & "." & objTarget.Index

        For i = 0 To UBound(msObjectName)
            If msObjectName(i) = sObject Then Exit For
        Next i

        If i > UBound(msObjectName) Then
            ReDim Preserve msObjectName(i)
            ReDim Preserve mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, i)
            msObjectName(i) = sObject
        End If

        Dim objApp As Object
        objApp = objTarget
        mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i) = objApp.BackColor
        mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i) = objApp.ForeColor
        objApp = Nothing

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Builds the same ParentName.ControlName key as the save. If the control has since moved to
    ''' another parent, the lookup misses and the caller writes defaults.
    ''' </summary>
    Private Function LoadColorProperty(ByRef objTarget As Object) As Boolean

        On Error Resume Next

        Dim i As Integer

        Dim sObject As String

        sObject = objTarget.Parent.Name & "." & objTarget.Name
        If IsArray(objTarget) Then sObject = sObject & "." & objTarget.Index

        For i = 0 To UBound(msObjectName)
            If msObjectName(i) = sObject Then Exit For
        Next i

        ' An i past UBound means the search ran through every key without a match.
        If i <= UBound(msObjectName) Then

            Dim objApp As Object
            objApp = objTarget
            objApp.BackColor = mcolorObjectColorProperty(menumObjectColorProperty.eBackColor, i)
            objApp.ForeColor = mcolorObjectColorProperty(menumObjectColorProperty.eForeColor, i)
            objApp = Nothing

            LoadColorProperty = True
        Else
            LoadColorProperty = False
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Discards all entries saved earlier by resizing both arrays back to one slot. It then saves
    ''' colors for every control nested under objParent.
    ''' </summary>
    Public Sub Init(ByRef objParent As Object)

        On Error Resume Next

        Dim objTarget As Object

        ReDim msObjectName(0)
        ReDim mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, 0)

        ' Only the direct Controls are iterated here; Init2 descends further.
        For Each objTarget In objParent.Controls
            Call Init2(objTarget)
        Next objTarget

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Saves colors according to type, then recurses into every child collection, including those
    ''' of GroupBox, ImageList and skipped types. NumericUpDown gets no entry, so SetEnabledControl
    ''' always gives it Window and ControlText when enabling. With no handler here, an error ends
    ''' the current subtree and is skipped in Init.
    ''' </summary>
    Private Sub Init2(ByRef objTarget As Object)

        Select Case GetObjectType(objTarget)
            Case menumObjectType.eLabel
                Call SaveColorProperty(objTarget)
            Case menumObjectType.eText
                Call SaveColorProperty(objTarget)
            Case menumObjectType.eCombo
                Call SaveColorProperty(objTarget)
            Case menumObjectType.eOption
                Call SaveColorProperty(objTarget)
            Case menumObjectType.eFrame
            Case menumObjectType.eVSGrid
                Call SaveGridColorProperty(objTarget)
            Case menumObjectType.eImageList
            Case menumObjectType.eLabelA
                Call SaveColorProperty(objTarget)
            Case menumObjectType.eListBox
                Call SaveColorProperty(objTarget)
        End Select

        If objTarget.Controls.Count > 0 Then
            Dim mctrObj As Object
            For Each mctrObj In objTarget.Controls
                Call Init2(mctrObj)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Classifies by runtime type first and falls back to the first three letters of the lowercased
    ''' name only when no listed type matches. The order matters: a control of an unlisted type
    ''' named "optX" counts as an option button, while a real TreeView is eTreeView even though
    ''' "tre" names are skipped. If the name is empty and no type matches, nothing is assigned, so
    ''' the result stays at the enum default eCheckBox.
    ''' </summary>
    Private Function GetObjectType(ByRef objTarget As Object) As menumObjectType

        On Error Resume Next

        Dim sLocal As String
        ' An object with no Name raises here; the error is skipped, and sLocal stays Nothing,
        ' which Len treats as zero length.
        sLocal = LCase(objTarget.Name)

        If TypeOf objTarget Is GroupBox Then
            GetObjectType = menumObjectType.eFrame
        ElseIf TypeOf objTarget Is Label Then
            GetObjectType = menumObjectType.eLabel
        ElseIf TypeOf objTarget Is TextBox Then
            GetObjectType = menumObjectType.eText
        ElseIf TypeOf objTarget Is ComboBox Then
            GetObjectType = menumObjectType.eCombo
        ElseIf TypeOf objTarget Is CheckBox Then
            GetObjectType = menumObjectType.eCheckBox
        ElseIf TypeOf objTarget Is Button Then
            GetObjectType = menumObjectType.eCommandButton
        ElseIf TypeOf objTarget Is RadioButton Then
            GetObjectType = menumObjectType.eOption
        ElseIf TypeOf objTarget Is Panel Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf TypeOf objTarget Is PictureBox Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf TypeOf objTarget Is TreeView Then      'TreeViewコントロールを追加 20080319
            GetObjectType = menumObjectType.eTreeView

        ElseIf TypeOf objTarget Is ListBox Then      'LISTBOXコントロールを追加 20080319
            GetObjectType = menumObjectType.eListBox

        ElseIf TypeOf objTarget Is NumericUpDown Then
            GetObjectType = menumObjectType.eNumericUpDown

        ElseIf TypeOf objTarget Is ImageList Then
            GetObjectType = menumObjectType.eDoNothing

        ElseIf TypeOf objTarget Is DateTimePicker Then 'DateTimePickerコントロールを追加①
            GetObjectType = menumObjectType.eDTPicker
        ElseIf TypeOf objTarget Is C1FlexGrid Then
            GetObjectType = menumObjectType.eVSGrid
        ElseIf VB.Left(sLocal, 3) = "dlg" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "vst" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "vsi" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "web" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "lin" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "tre" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "lbl" Then
            GetObjectType = menumObjectType.eLabelA
        ElseIf VB.Left(sLocal, 3) = "mnu" Then
            GetObjectType = menumObjectType.eDoNothing
        ElseIf VB.Left(sLocal, 3) = "opt" Then
            GetObjectType = menumObjectType.eOption
        Else
            If Len(sLocal) > 0 Then
                GetObjectType = menumObjectType.eDoNothing
            End If
        End If

        If Err.Number <> 0 Then Err.Clear()

    End Function

    ''' <summary>
    ''' Gives both arrays one slot so the UBound calls in the lookups work before Init has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ReDim msObjectName(0)
        ReDim mcolorObjectColorProperty(menumObjectColorProperty.eEnd - 1, 0)
    End Sub

End Class
