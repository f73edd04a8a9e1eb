' Declares more WithEvents controls for the FormExpCalc form and handles one check box event.
' Because the fields are WithEvents, methods of this class can attach to their events with Handles
' clauses. The one handler here enables ButtonRenewal whenever CheckExpDisp changes its check
' state, and it absorbs any error raised while doing so.
Option Explicit On
Option Strict On
Option Compare Binary

Imports C1.Win.C1FlexGrid

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form
#Enable Warning IDE1006 ' 命名スタイル

    ''' <summary>
    ''' LabelKouki and TextKouki use Dim, which gives a class field Private access, the same as the
    ''' other fields.
    ''' </summary>
    Dim WithEvents LabelKouki As System.Windows.Forms.Label
    Dim WithEvents TextKouki As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Most round controls come in matching sets with suffixes 0 and 1: Genba, Kyotu and Ippan each
    ''' have a Pos combo, a Kind combo and a label per suffix, while Total and Tyoku have only a
    ''' Kind combo per suffix.
    ''' </summary>
    Private WithEvents ComboGenbaRoundPos0 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundGenba0 As System.Windows.Forms.Label
    Private WithEvents ComboKyotuRoundPos0 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundKyotu0 As System.Windows.Forms.Label
    Private WithEvents ComboGenbaRoundPos1 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundGenba1 As System.Windows.Forms.Label
    Private WithEvents ComboKyotuRoundPos1 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundKyotu1 As System.Windows.Forms.Label
    Private WithEvents ComboGenbaRoundKind0 As System.Windows.Forms.ComboBox
    Private WithEvents ComboKyotuRoundKind0 As System.Windows.Forms.ComboBox
    Private WithEvents ComboTotalRoundKind0 As System.Windows.Forms.ComboBox
    Private WithEvents ComboTyokuRoundKind0 As System.Windows.Forms.ComboBox
    Private WithEvents ComboGenbaRoundKind1 As System.Windows.Forms.ComboBox
    Private WithEvents ComboKyotuRoundKind1 As System.Windows.Forms.ComboBox
    Private WithEvents ComboTyokuRoundKind1 As System.Windows.Forms.ComboBox
    Private WithEvents ComboTotalRoundKind1 As System.Windows.Forms.ComboBox
    Private WithEvents CheckHisaiRoumu As System.Windows.Forms.CheckBox
    Private WithEvents ButtonKeiyaku As System.Windows.Forms.Button
    Private WithEvents ComboIppanRoundKind0 As System.Windows.Forms.ComboBox
    Private WithEvents ComboIppanRoundPos0 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundIppan0 As System.Windows.Forms.Label
    Private WithEvents ComboIppanRoundKind1 As System.Windows.Forms.ComboBox
    Private WithEvents ComboIppanRoundPos1 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundIppan1 As System.Windows.Forms.Label
    ''' <summary>
    ''' CheckTotalRoundAdd0 and CheckTotalRoundAdd1 also follow the 0/1 suffix pairing.
    ''' </summary>
    Private WithEvents CheckTotalRoundAdd0 As System.Windows.Forms.CheckBox
    Private WithEvents CheckTotalRoundAdd1 As System.Windows.Forms.CheckBox
    Private WithEvents ComboDaitoshi As System.Windows.Forms.ComboBox
    Private WithEvents GroupAnything As System.Windows.Forms.GroupBox
    Private WithEvents GridAnything As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents CheckHoseiHoliday As CheckBox
    Private WithEvents ComboHisaiTiku As ComboBox
    Private WithEvents ComboHoseiHoliday As ComboBox
    Private WithEvents CheckHoseiIct As CheckBox
    Private WithEvents CheckAnything2 As CheckBox
    Private WithEvents CheckAnything1 As CheckBox
    Private WithEvents ComboHoseiHolidayType As ComboBox

    ''' <summary>
    ''' Fires on every change of check state, including a change made from code. Each time, it sets
    ''' ButtonRenewal.Enabled to True.
    ''' </summary>
    Private Sub CheckExpDisp_CheckStateChanged(sender As Object, e As EventArgs) Handles CheckExpDisp.CheckStateChanged
        ' With Resume Next, an error from setting Enabled does not escape; control moves on to the
        ' Err check.
        On Error Resume Next

        ButtonRenewal.Enabled = True
        ' Err.Number is nonzero only if the assignment failed, and the error is then cleared
        ' without any other action.
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
