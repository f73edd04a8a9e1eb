''' <summary>
''' A composite text-entry control built from three inner TextBoxes. In single-line mode txt0 and
''' txt1 sit side by side. In multi-line mode txt2 is shown alone. Each property setter stores its
''' value in a private field, pushes it onto the inner boxes and usually re-runs uTextBox_Resize,
''' which derives field sizes from a source size (or from the control's own size) and then resizes
''' the whole control around them. In design mode a hide button is placed at the right edge;
''' clicking it or pressing Escape changes Mode, which raises AfterModeChange, while edits in any
''' box are reported through Change with a field index. Every member runs under On Error Resume Next
''' and clears Err on exit, so errors never reach the caller.
''' </summary>
Friend Class UserTextBox
    ''' <summary>
    ''' Width reserved for cmdHide; uTextBox_Resize adds it to the control's total width only while
    ''' Mode is eDesign.
    ''' </summary>
    Private Const mlHideButtonWidth = 20
    Private mwFontSize As Single = 9
    Private mnAlignment As HorizontalAlignment
    Private mbFontBold As Boolean
    ''' <summary>
    ''' Two-slot arrays (indices 0 and 1) matching txt0 and txt1; txt2 has no slot here.
    ''' </summary>
    Private msText(1) As String
    Private mbTextEnabled(1) As Boolean
    Private msFontName As String
    Private mbTextVisible(1) As Boolean
    Private mbMultiLine As Boolean
    ''' <summary>
    ''' Re-entrancy guard: the SetBounds calls inside uTextBox_Resize raise Resize again, and this
    ''' flag makes that nested call return at once.
    ''' </summary>
    Private mbResizing As Boolean
    Private meMode As genumUserTextMode
    ''' <summary>
    ''' Zero means no source size was given, and uTextBox_Resize then falls back to the control's
    ''' own Width or Height.
    ''' </summary>
    Private mlSourceCtrWidth As Integer
    Private mlSourceCtrHeight As Integer
    ''' <summary>
    ''' Width the last layout added on top of the source width (the 4-pixel margin plus any button
    ''' or scroll bar). Subtracting it from Width recovers the source width when mlSourceCtrWidth is
    ''' zero.
    ''' </summary>
    Private mlAddedWidth As Integer
    ''' <summary>
    ''' Stored only for callers; nothing in this class reads it for layout or events.
    ''' </summary>
    Private mnMeIndex As Integer
    Private mnParentControlIndex As Integer

    Friend Event Change(Sender As Object, e As UserTextChangeEventArgs)

    Friend Event AfterModeChange(ByVal Sender As Object, ByVal e As UserTextAfterModeChangeEventArgs)

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent because it reads txt0.Font and sets visibility on the
        ' inner boxes, which must already exist.
        UserControl_Initialize()
    End Sub

    Friend Property Mode() As genumUserTextMode
        Get
            On Error Resume Next
            Mode = meMode
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As genumUserTextMode)
            On Error Resume Next
            Dim OldMode As genumUserTextMode

            ' Setting the current mode again does nothing, so AfterModeChange fires only on a real
            ' change.
            If meMode <> Value Then
                OldMode = meMode
                meMode = Value
                If meMode = genumUserTextMode.eDesign Then
                    ' The button is placed at the current Width, just past the visible edge; the
                    ' following resize widens the control by mlHideButtonWidth so the button falls
                    ' inside. For example, Width 104 with 4 added gives source 100, fields 104,
                    ' total 124, button spanning 104 to 124.
                    cmdHide.SetBounds(Width, 0, mlHideButtonWidth, ClientRectangle.Height)
                    cmdHide.Visible = True
                    uTextBox_Resize(Me, New System.EventArgs)
                Else
                    cmdHide.Visible = False
                    uTextBox_Resize(Me, New System.EventArgs)
                End If
                ' Raised after the layout has been redone, carrying both the previous and the new
                ' mode.
                RaiseEvent AfterModeChange(Me, New UserTextAfterModeChangeEventArgs(OldMode, meMode))
            End If
            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property MultiLine() As Boolean
        Get
            On Error Resume Next
            MultiLine = mbMultiLine
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbMultiLine = Value
            ' mbTextVisible is not updated here. After switching back to single-line, each field
            ' is shown only if its stored flag says so, matching the layout.
            txt0.Visible = mbTextVisible(0) AndAlso Not Value
            txt1.Visible = mbTextVisible(1) AndAlso Not Value
            ' txt2 is shown exactly when multi-line is on, regardless of the stored visibility
            ' flags.
            txt2.Visible = Value

            uTextBox_Resize(Me, New System.EventArgs)

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property

    ''' <summary>
    ''' Default property, so instance(0) addresses this. An index other than 0 or 1 reaches txt2
    ''' through Case Else; the store into the two-slot array raises an error that is skipped, so
    ''' only txt2.Visible changes and the getter returns False for that index.
    ''' </summary>
    Default Friend Property TextVisible(ByVal nIndex As Integer) As Boolean
        Get
            On Error Resume Next

            TextVisible = mbTextVisible(nIndex)
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next

            mbTextVisible(nIndex) = Value
            Select Case nIndex
                Case 0
                    txt0.Visible = Value
                Case 1
                    txt1.Visible = Value
                Case Else
                    txt2.Visible = Value
            End Select
            uTextBox_Resize(Me, New System.EventArgs)

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    ''' <summary>
    ''' A nonzero value fixes the base width of the fields and triggers an immediate relayout; zero
    ''' returns to using the control's own width.
    ''' </summary>
    Friend WriteOnly Property SourceCtrWidth() As Integer
        Set(ByVal Value As Integer)
            On Error Resume Next

            mlSourceCtrWidth = Value
            uTextBox_Resize(Me, New System.EventArgs)

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend WriteOnly Property SourceCtrHeight() As Integer
        Set(ByVal Value As Integer)
            On Error Resume Next

            mlSourceCtrHeight = Value
            uTextBox_Resize(Me, New System.EventArgs)

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property FontBold() As Boolean
        Get
            On Error Resume Next

            FontBold = mbFontBold
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            Dim myFont As Font

            ' All three font setters follow the same pattern: update one field, rebuild the font
            ' from all three fields through MakeFont, and assign that one Font instance to every
            ' box.
            mbFontBold = Value
            myFont = MakeFont()
            txt0.Font = myFont
            txt1.Font = myFont
            txt2.Font = myFont

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property FontName() As String
        Get
            On Error Resume Next

            FontName = msFontName
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            Dim myFont As Font

            msFontName = Value
            myFont = MakeFont()
            txt0.Font = myFont
            txt1.Font = myFont
            txt2.Font = myFont

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property Alignment() As HorizontalAlignment
        Get
            On Error Resume Next

            Alignment = mnAlignment
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As HorizontalAlignment)
            On Error Resume Next

            mnAlignment = Value
            txt0.TextAlign = Value
            txt1.TextAlign = Value
            txt2.TextAlign = Value
            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property FontSize() As Single
        Get
            On Error Resume Next

            FontSize = mwFontSize
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As Single)
            On Error Resume Next
            Dim myFont As Font

            mwFontSize = Value
            myFont = MakeFont()
            txt0.Font = myFont
            txt1.Font = myFont
            txt2.Font = myFont

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property Index() As Integer
        Get
            On Error Resume Next

            Index = mnMeIndex
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            mnMeIndex = Value

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property
    Friend Property ParentControlIndex() As Integer
        Get
            On Error Resume Next

            ParentControlIndex = mnParentControlIndex
            If (Err.Number <> 0) Then Err.Clear()

        End Get
        Set(ByVal Value As Integer)
            On Error Resume Next

            mnParentControlIndex = Value

            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property

    Friend Property Text(ByVal nIndex As Integer) As String
        Get
            On Error Resume Next
            ' In single-line mode the box is chosen by index (index 2 or above reads txt2). In
            ' multi-line mode txt2 is returned for every index, and that path skips ThatsNull.
            If mbMultiLine = False Then
                Select Case nIndex
                    Case 0
                        Text = ThatsNull(txt0.Text)
                    Case 1
                        Text = ThatsNull(txt1.Text)
                    Case Else
                        Text = ThatsNull(txt2.Text)
                End Select
            Else
                Text = txt2.Text
            End If
            If (Err.Number <> 0) Then Err.Clear()
        End Get

        Set(ByVal Value As String)
            On Error Resume Next
            Select Case nIndex
                Case 0
                    txt0.Text = Value
                Case 1
                    txt1.Text = Value
                Case Else
                    txt2.Text = Value
            End Select

            ' Text for field 0 is mirrored into txt2 so the multi-line box shows it. Both
            ' assignments raise TextChanged, so Change fires twice with index 0.
            If nIndex = 0 Then
                txt2.Text = Value
            End If
            If (Err.Number <> 0) Then Err.Clear()

        End Set
    End Property

    Friend Property TextEnabled(ByVal nIndex As Integer) As Boolean
        Get
            On Error Resume Next
            TextEnabled = mbTextEnabled(nIndex)
            If (Err.Number <> 0) Then Err.Clear()
        End Get

        Set(ByVal Value As Boolean)
            On Error Resume Next
            ' As with TextVisible, indices past 1 skip the array store and only set txt2.Enabled.
            mbTextEnabled(nIndex) = Value

            Select Case nIndex
                Case 0
                    txt0.Enabled = Value
                Case 1
                    txt1.Enabled = Value
                Case Else
                    txt2.Enabled = Value
            End Select

            If (Err.Number <> 0) Then Err.Clear()
        End Set
    End Property
    Private Sub cmdHide_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmdHide.Click

        On Error Resume Next

        ' Returns to eNone through the Mode property so the button is hidden, the layout shrinks
        ' and AfterModeChange is raised.
        Mode = genumUserTextMode.eNone

        If (Err.Number <> 0) Then Err.Clear()
    End Sub


    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                          Handles txt0.TextChanged, txt1.TextChanged, txt2.TextChanged
        On Error Resume Next
        Dim txt As TextBox
        Dim sText As String
        txt = TryCast(sender, TextBox)
        sText = ThatsNull(txt.Text)
        ' Equals on the sender finds which box fired. txt2 falls to the last branch and reports as
        ' field 0, matching the Text setter that mirrors field 0 into it.
        If txt.Equals(txt0) Then
            RaiseEvent Change(Me, New UserTextChangeEventArgs(0, sText))
        Else
            If txt.Equals(txt1) Then
                RaiseEvent Change(Me, New UserTextChangeEventArgs(1, sText))
            Else
                RaiseEvent Change(Me, New UserTextChangeEventArgs(0, sText))
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub txt_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
                  Handles txt0.Enter, txt1.Enter, txt2.Enter
        On Error Resume Next
        Dim txt As TextBox
        txt = TryCast(sender, TextBox)
        ' Selects the whole text on entry, so typing replaces the existing value.
        txt.BringToFront()
        txt.SelectionStart = 0
        txt.SelectionLength = ThatsNull(txt.Text).Length
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub UserControl_Initialize()
        On Error Resume Next
        mbTextVisible(0) = True     '// 初期表示は表示
        mbTextVisible(1) = True     '// 初期表示は表示
        txt0.Visible = True         '// 旧ユーザーコントロールのプロパティ初期値
        txt1.Visible = True         '// 旧ユーザーコントロールのプロパティ初期値
        txt2.Visible = False        '// 旧ユーザーコントロールのプロパティ初期値

        mbTextEnabled(0) = True
        mbTextEnabled(1) = True
        mbMultiLine = False         '// 旧ユーザーコントロールのプロパティ初期値
        msFontName = txt0.Font.Name '// 旧ユーザーコントロールのプロパティ初期値
        meMode = genumUserTextMode.eNone
        ' First layout, with no source size set, taken from the control's designer size.
        uTextBox_Resize(Me, New System.EventArgs)
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Wired to the control and all three boxes, so Escape works wherever focus is. Outside
    ''' eDesign, and for any key other than Escape, nothing happens.
    ''' </summary>
    Private Sub uTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, txt0.KeyDown, txt1.KeyDown, txt2.KeyDown
        On Error Resume Next

        If meMode = genumUserTextMode.eDesign Then
            Select Case e.KeyCode
                Case Keys.Escape
                    ' Setting eCancel goes through the Mode setter, which hides the button and
                    ' raises AfterModeChange with OldMode eDesign.
                    Mode = genumUserTextMode.eCancel
                Case Else
            End Select
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    Private Sub uTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        Dim lHeight As Integer
        Dim lWidth As Integer
        Dim lSourceWidth As Integer
        Dim lTxt0Width As Integer
        Dim lSourceHeight As Integer
        Dim lExtraWidth As Integer
        Dim lTotalWidth As Integer
        If mbResizing = True Then
            Exit Sub
        End If
        mbResizing = True
        ' When no source size has been set (zero), the control's own size is used (for the width,
        ' less what the previous layout added). Either way 4 is
        ' added: a source of 100 x 19 gives fields 104 wide and 23 high.
        If mlSourceCtrHeight = 0 Then
            lSourceHeight = Height()
        Else
            lSourceHeight = mlSourceCtrHeight
        End If
        ' A negative source height clamps to 0 and leaves lHeight at its default of 0.
        If lSourceHeight < 0 Then
            lSourceHeight = 0
        Else
            lHeight = lSourceHeight + 4
        End If
        If mlSourceCtrWidth = 0 Then lSourceWidth = Width - mlAddedWidth Else lSourceWidth = mlSourceCtrWidth
        If lSourceWidth < 0 Then lWidth = 0 Else lWidth = lSourceWidth + 4
        ' Extra width is added beyond the fields only for the hide button and, in multi-line mode,
        ' the vertical scroll bar.
        If meMode = genumUserTextMode.eDesign Then
            lExtraWidth = mlHideButtonWidth
        End If
        If mbMultiLine Then lExtraWidth = lExtraWidth + SystemInformation.VerticalScrollBarWidth   '// +縦スクロールバー
        lTotalWidth = lWidth + lExtraWidth
        ' In design mode, single-line, with source 100: lWidth 104, extra 20, total 124, added 24.
        ' A later resize with no source size gives 124 - 24 = 100, so the source width stays
        ' stable across repeated resizes.
        mlAddedWidth = lTotalWidth - lSourceWidth
        If mbMultiLine = True Then
            ' txt2 is made wider by the scroll bar width, which lExtraWidth also included, so
            ' lTotalWidth covers it.
            txt2.SetBounds(0, 0, lWidth + SystemInformation.VerticalScrollBarWidth, lHeight)
            SetBounds(Left, Top, lTotalWidth, txt2.Height)
        Else
            If mbTextVisible(0) = True Then
                ' With both fields visible, txt0 keeps its current width at the left and txt1
                ' takes the rest. For example, lWidth 104 and txt0 40 put txt1 at x 40 with width
                ' 64, clamped to 0 if txt0 is wider.
                If mbTextVisible(1) = True Then
                    lTxt0Width = txt0.Width
                    lWidth = lWidth - lTxt0Width
                    If lWidth < 0 Then lWidth = 0
                    txt0.Height = lHeight
                    txt1.SetBounds(lTxt0Width, 0, lWidth, lHeight)
                Else
                    txt0.SetBounds(0, 0, lWidth, lHeight)
                End If
                ' The control's height is taken from the inner box after sizing rather than from
                ' lHeight, so it follows whatever height the box actually settled on.
                SetBounds(Left, Top, lTotalWidth, txt0.Height)
            Else
                If mbTextVisible(1) = True Then
                    txt1.SetBounds(0, 0, lWidth, lHeight)
                End If
                ' When neither field is visible, no box is resized, but the height still comes
                ' from txt1.
                SetBounds(Left, Top, lTotalWidth, txt1.Height)
            End If
        End If
        mbResizing = False
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' Builds a new Font from the current name, size and bold flag; regular style whenever bold is
    ''' off.
    ''' </summary>
    Private Function MakeFont() As Font
        MakeFont = If(mbFontBold = True, New Font(msFontName, mwFontSize, System.Drawing.FontStyle.Bold),
                                         New Font(msFontName, mwFontSize, System.Drawing.FontStyle.Regular))
    End Function
End Class
''' <summary>
''' Only eDesign shows the hide button and adds its width. The control itself sets eNone (hide
''' button) and eCancel (Escape); the other values are set only through the Mode property.
''' </summary>
Friend Enum genumUserTextMode
    eNone = 0
    eDesign = 1
    eInput = 2
    eCancel = 3
End Enum

''' <summary>
''' Payload of AfterModeChange, holding the mode before and after the switch.
''' </summary>
Friend Class UserTextAfterModeChangeEventArgs
    Inherits System.EventArgs

    Friend OldMode As genumUserTextMode
    Friend NewMode As genumUserTextMode
    Friend Sub New(OldMode As genumUserTextMode, NewMode As genumUserTextMode)
        Me.OldMode = OldMode
        Me.NewMode = NewMode
    End Sub
End Class

''' <summary>
''' Payload of Change: nTextIndex is 0 for txt0 and txt2 and 1 for txt1, and sText is the box's text
''' after passing through ThatsNull.
''' </summary>
Friend Class UserTextChangeEventArgs
    Inherits System.EventArgs

    Friend nTextIndex As Integer
    Friend sText As String
    Friend Sub New(nTextIndex As Integer, sText As String)
        Me.nTextIndex = nTextIndex
        Me.sText = sText
    End Sub
End Class
