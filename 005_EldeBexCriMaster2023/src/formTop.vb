' Holds the designer-side part of an MDI child form: the buttons, filter check boxes, image list,
' panel and five C1FlexGrid grids it declares with events, plus private fields for row, drag,
' column-width and filter values. The constructor builds the controls, attaches the form to
' frmMain and shows frmMain; Dispose releases the component container.
Imports System.Environment
Imports System.Runtime.InteropServices
Imports C1.Win.C1FlexGrid
Imports [lib] = EldeBex.CriMaster2023.modLibraryDecl2023

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _cmdIndexAdd_3 As Button
    Friend WithEvents _cmdIndexEdit_3 As Button
    Friend WithEvents _cmdIndexDelete_3 As Button
    Friend WithEvents picSplit As PictureBox
    Friend WithEvents ils As ImageList
    Friend WithEvents chkFilter3Ken As CheckBox
    Friend WithEvents chkFilter2User As CheckBox
    Friend WithEvents chkFilter1Land As CheckBox
    Friend WithEvents chkFilter0Stan As CheckBox
    Friend WithEvents lblLine As Label
    Friend WithEvents lbl As Label
    Friend WithEvents pic As Panel
    ''' <summary>
    ''' Four group grids and one list grid; WithEvents lets Handles clauses attach to their events.
    ''' </summary>
    Friend WithEvents gridGroup0 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridGroup1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridGroup2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridGroup3 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents gridList As C1.Win.C1FlexGrid.C1FlexGrid

    ''' <summary>
    ''' These fields keep the VB defaults (False, 0, Nothing) until assigned; only
    ''' mbMenuRightClickClose has an explicit initializer.
    ''' </summary>
    Private mbNoneRowColChange As Boolean
    Private mbNoneGroupRowColChange As Boolean
    Private mnFilter As Integer
    Private msBeforeEdit As String
    Private mlDragMousePosX As Integer
    Private mlDragMousePosY As Integer
    Private mlDragRow As Integer
    Private mlDragSourceGrid As Integer
    Private mlDragSourceRow As Integer
    Private mlColWidthNameNormal As Integer
    Private mlColWidthNamePack As Integer
    Private mbMenuRightClickClose As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Reading My.Forms.frmMain creates its default instance on first use; setting MdiParent
        ' throws if that form is not an MDI container.
        MdiParent = My.Forms.frmMain
        My.Forms.frmMain.Show()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' The guard is needed because components may be Nothing.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
End Class
