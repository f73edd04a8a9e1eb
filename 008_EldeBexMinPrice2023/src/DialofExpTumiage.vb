' A modal dialog that edits three Decimal build-up amounts, which the field comments name as
' common temporary cost, site management cost and general management cost. The caller sets KPrice,
' GPrice and IPrice before showing it. Load writes them into the text boxes through TenChaun. OK
' parses the boxes back through ThatsNullNum. The caller then reads the properties and checks
' Cancel.
Option Strict Off
Option Explicit On
Friend Class DialofExpTumiage
    Inherits System.Windows.Forms.Form
    Public Property KPrice() As Decimal
        Get
            'On Error Resume Next

            KPrice = mcKPrice

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Decimal)
            'On Error Resume Next

            mcKPrice = Value

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Set
    End Property
    Public Property GPrice() As Decimal
        Get
            'On Error Resume Next

            GPrice = mcGPrice

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Decimal)
            'On Error Resume Next

            mcGPrice = Value

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Set
    End Property
    Public Property IPrice() As Decimal
        Get
            'On Error Resume Next

            IPrice = mcIPrice

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Get
        Set(ByVal Value As Decimal)
            'On Error Resume Next

            mcIPrice = Value

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Set
    End Property
    ''' <summary>
    ''' True after the Cancel button or after the user closes the window. False after OK, and also
    ''' reset on each Load.
    ''' </summary>
    Public ReadOnly Property Cancel() As Boolean
        Get
            'On Error Resume Next

            Cancel = mbCancel

            If Err.Number <> NO_ERR Then
                Err.Clear()
            End If
        End Get
    End Property

    '-----  機能：キャンセルボタン
    Private mbCancel As Boolean
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'On Error Resume Next

        mbCancel = True
        ' Setting DialogResult on a modal form closes it, which makes ShowDialog return Cancel to
        ' the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub

    '-----  機能：ＯＫボタン
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'On Error Resume Next

        mcKPrice = ThatsNullNum(txtKPrice.Text)
        ' The fields are overwritten only here, so Cancel or a window close leaves the values the
        ' caller originally set.
        mcGPrice = ThatsNullNum(txtGPrice.Text)
        mcIPrice = ThatsNullNum(txtIPrice.Text)
        mbCancel = False

        ' Because DialogResult is already OK when FormClosing runs, that handler leaves mbCancel
        ' False.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub
    Private Sub DialogTumiage_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A non-None DialogResult is mapped to CloseReason.None so no case matches. For example,
        ' closing from the title bar leaves DialogResult as None with UserClosing, which marks the
        ' dialog cancelled; after OK the reason becomes None and mbCancel is left untouched.
        Select Case If(Me.DialogResult = DialogResult.None, e.CloseReason, CloseReason.None)
            Case System.Windows.Forms.CloseReason.UserClosing
                mbCancel = True
        End Select
    End Sub

    Private Sub DialogTumiage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'On Error Resume Next

        '-----  HELPコマンドの設定
        hlp.HelpNamespace = gsAppPath & "Help\MinPrice.chm"
        ' The help file path is built from gsAppPath, and the topic is looked up by the
        ' HL_TAIKEI_TUMIAGE id as text.
        hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        hlp.SetHelpKeyword(Me, CStr(HL_TAIKEI_TUMIAGE))

        '-----  初期値の設定
        txtKPrice.Text = TenChaun(ThatsNull(mcKPrice))
        ' Assigning Text here also fires each box's TextChanged handler, so SetCommaText runs on
        ' the initial values too.
        txtGPrice.Text = TenChaun(mcGPrice)
        txtIPrice.Text = TenChaun(ThatsNull(mcIPrice))
        ' Cleared on every Load so a reused form does not keep a cancel flag from an earlier
        ' showing.
        mbCancel = False

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Runs on every edit, so SetCommaText reformats the box after each keystroke as well as on
    ''' programmatic assignment.
    ''' </summary>
    Private Sub TextGPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGPrice.TextChanged
        'On Error Resume Next

        SetCommaText(txtGPrice)

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub

    '-----  機能：現場管理費を全選択
    Private Sub TextGPrice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGPrice.Enter
        'On Error Resume Next

        txtGPrice.SelectionStart = 0
        ' Selecting the whole text on entry lets typing replace the old amount instead of
        ' appending to it.
        txtGPrice.SelectionLength = Len(txtGPrice.Text)

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub

    Private Sub TextIPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIPrice.TextChanged
        'On Error Resume Next

        SetCommaText(txtIPrice)

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub

    '-----  機能：一般管理費を全選択
    Private Sub TextIPrice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIPrice.Enter
        'On Error Resume Next

        txtIPrice.SelectionStart = 0
        ' Same select-all-on-entry behaviour as the other two amount boxes.
        txtIPrice.SelectionLength = Len(txtIPrice.Text)

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub
    Private Sub TextKPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKPrice.TextChanged
        'On Error Resume Next

        SetCommaText(txtKPrice)

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub

    '-----  機能：共通仮設費を全選択
    Private Sub TextKPrice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKPrice.Enter
        'On Error Resume Next

        txtKPrice.SelectionStart = 0
        ' Same select-all-on-entry behaviour as the other two amount boxes.
        txtKPrice.SelectionLength = Len(txtKPrice.Text)

        If Err.Number <> NO_ERR Then
            Err.Clear()
        End If
    End Sub

    ' 共通仮設費積上分
    Private mcKPrice As Decimal

    ' 現場管理費積上分
    Private mcGPrice As Decimal

    ' 一般管理費積上分
    Private mcIPrice As Decimal

End Class
