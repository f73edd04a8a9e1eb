<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
        MyBase.New()

        '    この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
	End Sub

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
    Friend WithEvents cboTopValIndex As System.Windows.Forms.ComboBox
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents gridSmlValIndex As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmdIndexAdd1 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexEdit1 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexDelete1 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexAdd2 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexEdit2 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexDelete2 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexAdd3 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexEdit3 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexDelete3 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexUpper1 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexUpper2 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexUpper3 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexLower1 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexLower2 As System.Windows.Forms.Button
    Friend WithEvents cmdIndexLower3 As System.Windows.Forms.Button
#End Region

    Private mbBorderMove As Boolean
    Private msBoforeText As String
    Private msClip As String
    Private mnOldTable As Integer
    Private mbCboLoading As Boolean
    Private mlTipCol As Integer = -1
    Private Const mnUSER As Integer = 160
    Private mtListInd(100) As mtypListInd
    Private mbMenuRightClickClose As Boolean = False
    Private msBeforeFindWord As String = ""
    Private dtCheckHaveMan As System.Data.DataTable
    Private dlgFilterTemp As dlgFilter
End Class
