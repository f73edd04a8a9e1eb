' Runs a dialog that edits a two-bit flag value: the caller passes the flags in through
' OtherDataInt, Load shows bit 1 and bit 2 as two check boxes, and OK packs the boxes back into
' Result. Cancel leaves Result unchanged. Each handler skips errors with On Error Resume Next and
' clears them at the end.
Imports System.Windows.Forms

Public Class DialogExpSettingCalcMinPrice

    Private mnResult As Integer
    Private mnOtherData As Integer

    Friend WriteOnly Property OtherDataInt() As Integer
        Set(ByVal Value As Integer)
            mnOtherData = Value
        End Set
    End Property

    Friend ReadOnly Property Result() As Integer
        Get
            Return mnResult
        End Get
    End Property

    Private Sub DialogExpSettingCalcMinPrice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Each box tests its own bit, so other bits are ignored (for example, 3 checks both boxes
        ' and 2 checks only the second).
        Me.CheckExpMinPriceCalcSetting1.Checked = ((mnOtherData And 1) = 1)
        Me.CheckExpMinPriceCalcSetting2.Checked = ((mnOtherData And 2) = 2)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        ' Reset before packing so a second OK press cannot add on top of an earlier result.
        mnResult = 0
        If Me.CheckExpMinPriceCalcSetting1.Checked Then mnResult += 1
        If Me.CheckExpMinPriceCalcSetting2.Checked Then mnResult += 2
        Me.DialogResult = DialogResult.OK
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        Me.DialogResult = DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
