' Holds the designer-side half of a form: it releases the designer's component container when
' disposed, calls InitializeComponent from the constructor, and declares the private state the
' form keeps, such as paired combo-index arrays, checkbox flags and several structure-typed
' values.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call always runs, whether or not a container was ever created.
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Private meExpTemp As GEnumExpCalcMode

    Private Const mlEditBackColor As Integer = &HE0E0E0
    Private mbHideMode As Boolean = False

    ''' <summary>
    ''' Each array has an upper bound of 1, so it holds two entries, at indices 0 and 1.
    ''' </summary>
    Private mnComboTotalRoundPosIndex(1) As Integer
    Private mnComboTyokuRoundPosIndex(1) As Integer
    Private mnComboKyotuRoundPosIndex(1) As Integer
    Private mnComboGenbaRoundPosIndex(1) As Integer
    Private mnComboIppanRoundPosIndex(1) As Integer

    Private mnComboTotalRoundKindIndex(1) As Integer
    Private mnComboTyokuRoundKindIndex(1) As Integer
    Private mnComboKyotuRoundKindIndex(1) As Integer
    Private mnComboGenbaRoundKindIndex(1) As Integer
    Private mnComboIppanRoundKindIndex(1) As Integer

    Private mbCheckTotalRoundAdd(1) As Boolean

    Private mnComboDouroIjiIndex As Integer
    Private mnComboDaitoshiIndex As Integer
    Private mnComboHisaiTikuIndex As Integer

    Private mnComboHoseiHolidayIndex As Integer
    Private mnComboHoseiHolidayTypeIndex As Integer

    Private mbHosyoSeparateLine As Boolean
    Private mbHosyoRoundPos As Integer
    Private mnPlaceHoseiType As Integer

    Private mbDaitoshiAddGesui As Boolean

    Private mtSekouJiki As TypeSekouJiki
    Private mValue As TypemValue
    Private mudtKiki As TypeKiki

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
