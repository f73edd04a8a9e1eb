' Runs a dialog that encodes a mode choice and a rounding digit position into one integer. The
' caller writes the current value through OtherDataInt, Load decodes it into two option buttons
' and a position combo, and OK encodes the choice back into Result. The CheckedChanged handler
' enables the position controls only while opt2 is selected.
Imports System.Windows.Forms

Public Class DialogExpSettingKeiyaku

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

    Private Sub dlgExpSettingKeiyaku_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Values above -10 mean opt1 and values of -10 or less mean opt2, which matches the 0 or
        ' -10 base that OK adds.
        If mnOtherData > -10 Then
            Me.opt1.Checked = True
        Else
            Me.opt2.Checked = True
        End If

        With Me.cboPos
            .Items.Clear()
            .Items.Insert(0, New ClassComboBoxItem(" 10000の位", -5))
            .Items.Insert(1, New ClassComboBoxItem("  1000の位", -4))
            .Items.Insert(2, New ClassComboBoxItem("   100の位", -3))
            .Items.Insert(3, New ClassComboBoxItem("    10の位", -2))
            .Items.Insert(4, New ClassComboBoxItem("     1の位", -1))
            .Items.Insert(5, New ClassComboBoxItem("   0.1の位", 0))
        End With
        Me.cboPos.SelectedIndex = 2
        ' VB Mod keeps the sign, so -13 Mod 10 gives -3, and adding 5 gives index 2 (the 100
        ' position). Values whose index would fall outside 0 to 5 keep the default index 2.
        If ((mnOtherData Mod 10) + 5) >= 0 AndAlso ((mnOtherData Mod 10) + 5) <= 5 Then Me.cboPos.SelectedIndex = ((mnOtherData Mod 10) + 5)
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next

        If Me.opt1.Checked Then
            mnResult = 0
        Else
            mnResult = -10
        End If

        ' Adds the item's position code (-5 to 0) to the base. For example, opt2 with the 100 item
        ' gives -10 + -3 = -13, which Load decodes back to opt2 and index 2.
        mnResult += Me.cboPos.Items(Me.cboPos.SelectedIndex).ItemData

        Me.DialogResult = DialogResult.OK
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        ' OK only produces values from -15 to 0, so 2 cannot be mistaken for an OK result.
        mnResult = 2
        Me.DialogResult = DialogResult.Cancel
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub opt1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt1.CheckedChanged
        On Error Resume Next

        ' The handler also fires when opt1 becomes unchecked, so it covers both options. It fires
        ' as well when Load sets the options.
        Me.lbl.Enabled = Me.opt2.Checked
        Me.cboPos.Enabled = Me.opt2.Checked
        If Err.Number <> 0 Then Err.Clear()
    End Sub

End Class
