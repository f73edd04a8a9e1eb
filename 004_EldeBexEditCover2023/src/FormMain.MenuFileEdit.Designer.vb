Partial Class FormMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Public WithEvents mnuFileStyle As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFilePrinterSetting As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFilePreview As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileBar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileReturn As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditUndo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditBar0 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuEditItemCopy As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditBar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuEditDel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditSpace3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuEditCenter As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineLRLeft As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineLRCenter As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineLRRight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineLR As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineTBTop As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineTBCenter As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineTBBottom As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditFormLineTB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalLREven As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalLRNone As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalLRWide As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalLRNarrow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalLR As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalTBEven As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalTBNone As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalTBWide As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalTBNarrow As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditIntervalTB As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditSizeWidth As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditSizeHeight As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditSizeBoth As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditSize As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditSpace2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuEditUCoverZOrder0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditUCoverZOrder1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditUCoverZOrder As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEditLock As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuViewTool As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuViewBar1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuViewOption As System.Windows.Forms.ToolStripMenuItem

End Class
