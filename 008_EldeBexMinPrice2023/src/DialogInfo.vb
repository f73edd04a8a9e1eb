' A modal dialog that edits one record's order, name, price, calculation method, error-adjustment
' mode and both-price flag. The caller sets the properties before showing the form. Load copies
' them into the controls, and OK validates the input and writes it back into the fields. OK also
' records the order text in a ten-slot recent list held in DB settings. It also stores the tax
' rate both in the global gcSyouhizei and in the SetOption table. The radio-button handlers keep
' the adjust-error options and the both-price checkbox enabled only in valid combinations, and OK
' reads the checkbox through that enabled state.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Friend Class DialogInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backing values exchanged with the caller; Load reads them into the controls, and
    ''' ButtonOK_Click overwrites them only after every validation check passes.
    ''' </summary>
    Private msOrder As String
    Private msName As String
    Private mcPrice As Decimal
    Private meConstCalcMethod As genumConstCalcMethod
    Private meAdjustError As genumAdjustError
    Private mbCalcBothPrice As Boolean
    ''' <summary>
    ''' Becomes True only through the Cancel button; Load and a successful OK both set it False.
    ''' </summary>
    Private mbCancel As Boolean

    ''' <summary>
    ''' Every accessor below wraps a plain field read or write in On Error Resume Next, so none of
    ''' them raises to the caller.
    ''' </summary>
    Friend Property ConstOrder() As String
        Get
            On Error Resume Next
            ConstOrder = msOrder
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msOrder = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Friend Property ConstName() As String
        Get
            On Error Resume Next
            ConstName = msName
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As String)
            On Error Resume Next
            msName = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Friend Property ConstPrice() As Decimal
        Get
            On Error Resume Next
            ConstPrice = mcPrice
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Decimal)
            On Error Resume Next
            mcPrice = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Friend Property ConstCalcMethod() As genumConstCalcMethod
        Get
            On Error Resume Next
            ConstCalcMethod = meConstCalcMethod
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As genumConstCalcMethod)
            On Error Resume Next
            meConstCalcMethod = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Friend Property AdjustError() As genumAdjustError
        Get
            On Error Resume Next
            AdjustError = meAdjustError
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As genumAdjustError)
            On Error Resume Next
            meAdjustError = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Friend Property CalcBothPrice() As Boolean
        Get
            On Error Resume Next
            CalcBothPrice = mbCalcBothPrice
            If Err.Number <> 0 Then Err.Clear()
        End Get
        Set(ByVal Value As Boolean)
            On Error Resume Next
            mbCalcBothPrice = Value
            If Err.Number <> 0 Then Err.Clear()
        End Set
    End Property

    Friend ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next
            Cancel = mbCancel
            If Err.Number <> 0 Then Err.Clear()
        End Get
    End Property

    ''' <summary>
    ''' Setting DialogResult closes a form shown with ShowDialog, and the caller reads Cancel
    ''' afterwards.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        mbCancel = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Each failed check shows a message, focuses the offending box and returns before any field or
    ''' DialogResult changes, so the dialog stays open with the previous values intact.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        If IsNumeric(txtPrice.Text) = False Then
            MsgBox("予定価格を再設定してください", , "確認メッセージ")
            txtPrice.Focus()
            Exit Sub
        End If

        ' A zero result from ThatsNullNum is checked before negatives, so zero gets the "enter a
        ' price" message and a value such as -500 gets the "no negative values" message.
        If ThatsNullNum(txtPrice.Text, 0) = 0 Then
            MsgBox("予定価格を入力してください", , "確認メッセージ")
            txtPrice.Focus()
            Exit Sub
        ElseIf ThatsNullNum(txtPrice.Text, 0) <= 0 Then
            MsgBox("予定価格にマイナスの値は設定できません", , "確認メッセージ")
            txtPrice.Focus()
            Exit Sub
        End If

        If IsNumeric(txtTax.Text) = False Then
            MsgBox("消費税率を設定してください", , "確認メッセージ")
            txtTax.Focus()
            Exit Sub
        End If

        msOrder = cboOrder.Text
        msName = txtName.Text
        mcPrice = ThatsNullNum(txtPrice.Text, 0)
        ' If none of the three method buttons is checked, meConstCalcMethod keeps whatever value
        ' it had on entry.
        If _optMethod_0.Checked = True Then
            meConstCalcMethod = genumConstCalcMethod.e直接工事費
        ElseIf _optMethod_1.Checked = True Then
            meConstCalcMethod = genumConstCalcMethod.e予定価格税抜
        ElseIf _optMethod_2.Checked = True Then
            meConstCalcMethod = genumConstCalcMethod.e予定価格税込
        End If

        If optAdjustErrorNone.Checked = True Then
            meAdjustError = genumAdjustError.eNone
        ElseIf optAdjustErrorPricePlus.Checked = True Then
            meAdjustError = genumAdjustError.eLowerPricePlus
        ElseIf optAdjustErrorPriceMinus.Checked = True Then
            meAdjustError = genumAdjustError.eUpperPriceMinus
        End If

        ' The checkbox counts only while it is enabled; a disabled box yields False even if it
        ' still shows a check.
        If chkCalcBothPrice.Enabled = True Then
            mbCalcBothPrice = chkCalcBothPrice.Checked
        Else
            mbCalcBothPrice = False
        End If

        Call SaveOrderList()

        ' The tax rate is stored in the global and also persisted to the Result column of the
        ' SetOption row with ID 7.
        gcSyouhizei = ThatsNullNum(txtTax.Text, 0)
        Dim sql As String = "UPDATE SetOption SET Result=" & ThatsNull(gcSyouhizei) & _
                            " WHERE [ID]=7"
        gclsDbSet.Execute(sql)

        mbCancel = False
        ' DialogResult is set last, so the dialog closes only after all fields and settings have
        ' been written.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Point the help provider at MinPrice.chm under the application path before filling the
    ''' controls from the fields.
    ''' </summary>
    Private Sub dlgInfo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        hlp.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, ThatsNullNum(genumHelpContextID.IDH_1, 0).ToString)

        Call LoadOrderList()
        cboOrder.Text = msOrder
        txtName.Text = msName
        txtPrice.Text = TenChaun(mcPrice)

        ' A caller that leaves the method at eNone gets the second button (e予定価格税抜) preselected.
        If meConstCalcMethod = genumConstCalcMethod.eNone Then
            _optMethod_1.Checked = True
        Else
            Select Case meConstCalcMethod
                Case genumConstCalcMethod.e直接工事費
                    _optMethod_0.Checked = True
                Case genumConstCalcMethod.e予定価格税抜
                    _optMethod_1.Checked = True
                Case genumConstCalcMethod.e予定価格税込
                    _optMethod_2.Checked = True
            End Select
        End If

        ' A value matching no case leaves the adjust-error buttons in their designer state.
        Select Case meAdjustError
            Case genumAdjustError.eNone
                optAdjustErrorNone.Checked = True
            Case genumAdjustError.eLowerPricePlus
                optAdjustErrorPricePlus.Checked = True
            Case genumAdjustError.eUpperPriceMinus
                optAdjustErrorPriceMinus.Checked = True
        End Select

        ' The checkbox's enabled state is not set here; it follows from the CheckedChanged
        ' handlers, which fire when the radio assignments above change state.
        chkCalcBothPrice.Checked = mbCalcBothPrice

        txtTax.Text = gcSyouhizei.ToString

        mbCancel = False
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The handler runs for the button being unchecked as well as the one being checked, so only
    ''' the newly checked sender acts. Choosing _optMethod_0 disables the whole adjust-error group.
    ''' Choosing either other method re-enables it, and the checkbox state is then recomputed.
    ''' </summary>
    Private Sub optMethod_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        _optMethod_0.CheckedChanged, _optMethod_1.CheckedChanged, _optMethod_2.CheckedChanged

        On Error Resume Next
        Dim optSender As RadioButton = TryCast(sender, RadioButton)

        If optSender.Checked Then
            Me.fraAdjustError.Enabled = Not _optMethod_0.Checked
            Me.optAdjustErrorNone.Enabled = Not _optMethod_0.Checked
            Me.optAdjustErrorPricePlus.Enabled = Not _optMethod_0.Checked
            Me.optAdjustErrorPriceMinus.Enabled = Not _optMethod_0.Checked

            SetEnabeledCalcBothPrice()

        End If
        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry means typing replaces the existing name.
    ''' </summary>
    Private Sub TextName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.Enter
        On Error Resume Next

        txtName.SelectionStart = 0
        txtName.SelectionLength = Len(txtName.Text)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The price box is passed to SetCommaText on every change, including the assignment made
    ''' during Load.
    ''' </summary>
    Private Sub TextPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrice.TextChanged
        On Error Resume Next

        Call SetCommaText(txtPrice)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry means typing replaces the existing price.
    ''' </summary>
    Private Sub TextPrice_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrice.Enter
        On Error Resume Next

        txtPrice.SelectionStart = 0
        txtPrice.SelectionLength = Len(txtPrice.Text)

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Maintains a most-recent-first list in settings slots 0–9. All ten slots are read first, the
    ''' current text goes into slot 0, and the old non-empty entries that differ from it move down
    ''' in order. For example, choosing B with [A,B,C] stored gives [B,A,C]. Choosing X with A–J
    ''' stored gives X followed by A–I, and J is dropped.
    ''' </summary>
    Private Sub SaveOrderList()
        On Error Resume Next

        Dim wasOrderList(9) As String
        Dim wlngCnt As Integer
        Dim wlngCnt2 As Integer

        ' An empty order leaves the stored list untouched.
        If cboOrder.Text = "" Then Exit Sub

        For wlngCnt = 0 To 9
            wasOrderList(wlngCnt) = GetDBSettingStrValue(GEnumSettingType.eControl, "制限価格sOrderList" & wlngCnt.ToString, False, "")
        Next
        Call SaveDBSetting(GEnumSettingType.eControl, "制限価格sOrderList0", cboOrder.Text, -999999999D, False)

        wlngCnt2 = 1
        For wlngCnt = 0 To 9
            If wasOrderList(wlngCnt) <> "" Then
                If wasOrderList(wlngCnt) <> cboOrder.Text Then
                    Call SaveDBSetting(GEnumSettingType.eControl, "制限価格sOrderList" & wlngCnt2.ToString, wasOrderList(wlngCnt), -999999999D, False)
                    wlngCnt2 = wlngCnt2 + 1
                    ' Slot 9 is the last one, so copying stops once it has been filled.
                    If wlngCnt2 > 9 Then Exit Sub
                End If
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from slots 0–9 in order, skipping empty slots, so the most recent order
    ''' appears first.
    ''' </summary>
    Private Sub LoadOrderList()
        On Error Resume Next

        Dim wsOrder As String
        Dim wlngCnt As Integer

        cboOrder.Items.Clear()

        For wlngCnt = 0 To 9
            wsOrder = GetDBSettingStrValue(GEnumSettingType.eControl, "制限価格sOrderList" & FormatToString(wlngCnt), False, "")
            If wsOrder <> "" Then
                cboOrder.Items.Add(wsOrder)
            End If
        Next

        If Err.Number <> 0 Then Err.Clear()

    End Sub

    ''' <summary>
    ''' Any change among the three adjust-error buttons recomputes whether the both-price checkbox
    ''' is available.
    ''' </summary>
    Private Sub optAdjustErrorNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        optAdjustErrorNone.CheckedChanged, optAdjustErrorPriceMinus.CheckedChanged, optAdjustErrorPricePlus.CheckedChanged

        On Error Resume Next

        Call SetEnabeledCalcBothPrice()

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' The checkbox is enabled only while the "none" adjustment button is both enabled and checked.
    ''' Selecting _optMethod_0, PricePlus or PriceMinus therefore disables it, and OK then stores
    ''' False.
    ''' </summary>
    Private Sub SetEnabeledCalcBothPrice()
        On Error Resume Next

        If optAdjustErrorNone.Enabled = True Then
            chkCalcBothPrice.Enabled = optAdjustErrorNone.Checked
        Else
            chkCalcBothPrice.Enabled = False
        End If

        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
