''' <summary>
''' A wait dialog that shows a progress caption and lets the user cancel. The caller updates
''' LabelCaption while working and polls UserCancel. The Cancel button sets that flag to True and
''' disables itself, so it can only be pressed once.
''' </summary>
Friend Class dlgWait

    '中止されたかどうか
    Private mbUserCancel As Boolean

    Friend Property UserCancel() As Boolean
        Get
            On Error Resume Next

            Dim bRet As Boolean = mbUserCancel

            If Err.Number Then

                Err.Clear()

            End If

            On Error GoTo 0

            Return bRet

        End Get
        Set(Value As Boolean)
            On Error Resume Next

            mbUserCancel = Value

            If Err.Number Then

                Err.Clear()

            End If

            On Error GoTo 0

        End Set
    End Property

    Friend Property LabelCaption() As String
        Get
            On Error Resume Next

            Dim sRet As String = lbl.Text

            If Err.Number Then
                Err.Clear()
            End If

            On Error GoTo 0

            Return sRet

        End Get
        Set(Value As String)

            On Error Resume Next

            lbl.Text = Value

            If Err.Number Then
                Err.Clear()
            End If

            On Error GoTo 0

        End Set
    End Property

    Private Sub cmdCancel_Click(sender As System.Object, eventArgs As System.EventArgs) Handles cmdCancel.Click

        On Error Resume Next

        mbUserCancel = True

        cmdCancel.Enabled = False

        If Err.Number Then
            Err.Clear()
        End If

        On Error GoTo 0

    End Sub

    Private Sub dlgWait_Load(sender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        ' Any caption assigned before the form first loads is replaced here by an empty string.
        lbl.Text = ""

        If Err.Number Then
            Err.Clear()
        End If

        On Error GoTo 0

    End Sub

End Class
