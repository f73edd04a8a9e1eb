' A modal dialog that edits one Boolean: the caller sets AllPage before showing it, Load copies
' that value into opt1, and OK writes opt1's state back while Cancel only flags the Cancel
' property.
Option Strict Off
Option Explicit On

Friend Class dlgPrintPage
	Inherits System.Windows.Forms.Form

    Private mbAllPage As Boolean
    ''' <summary>
    ''' Starts False and only the Cancel button sets it True, so closing the form another way leaves
    ''' it unchanged.
    ''' </summary>
    Private mbCancel As Boolean

    Friend Property AllPage() As Boolean
        Get
            On Error Resume Next

            AllPage = mbAllPage

            If Err.Number Then
                Err.Clear()
            End If
        End Get

        Set(ByVal newValue As Boolean)
            On Error Resume Next

            mbAllPage = newValue

            If Err.Number Then
                Err.Clear()
            End If
        End Set
    End Property

    Friend ReadOnly Property Cancel() As Boolean
        Get
            On Error Resume Next

            Cancel = mbCancel

            If Err.Number Then
                Err.Clear()
            End If
        End Get
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        mbCancel = True
        ' Setting DialogResult closes a modally shown form and makes ShowDialog return Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        mbCancel = False
        ' Only OK writes opt1 back, so a cancelled dialog keeps the caller's AllPage value.
        mbAllPage = opt1.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub dlgPrintPage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Load runs when the form is first shown, so AllPage must be set before then to reach
        ' opt1.
        opt1.Checked = mbAllPage

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

End Class
