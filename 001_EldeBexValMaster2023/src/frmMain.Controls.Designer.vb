Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Private WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
        Private WithEvents mnuFileLine0 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuFilePrint As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuFilePrinter As System.Windows.Forms.ToolStripMenuItem
        Private WithEvents mnuFileLine1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuEditLineCut As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuEditLinePut As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuEditFind As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSep0 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuEditJPer As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuEditCalcPrice As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHelpVersion As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
        Private WithEvents cboSuperTopValIndex As System.Windows.Forms.ComboBox
        Private WithEvents _tlb_Button2 As System.Windows.Forms.ToolStripButton
        Private WithEvents _tlb_Button3 As System.Windows.Forms.ToolStripButton
        Private WithEvents _tlb_Button4 As System.Windows.Forms.ToolStripSeparator
        Private WithEvents _tlb_Button5 As System.Windows.Forms.ToolStripButton
        Private WithEvents _tlb_Button6 As System.Windows.Forms.ToolStripSeparator
        Private WithEvents _tlb_Button8 As System.Windows.Forms.ToolStripButton
        Private WithEvents _tlb_Button9 As System.Windows.Forms.ToolStripSeparator
        Private WithEvents tlb As System.Windows.Forms.ToolStrip
        Private WithEvents picSplitter As System.Windows.Forms.PictureBox
        Private WithEvents gridBigValIndex As C1.Win.C1FlexGrid.C1FlexGrid
        Private WithEvents lblCaution As System.Windows.Forms.Label
        Private WithEvents gridValList As C1.Win.C1FlexGrid.C1FlexGrid
        Private WithEvents gridMdlValIndex As C1.Win.C1FlexGrid.C1FlexGrid
        Private WithEvents lblBorder As System.Windows.Forms.Label
    Private WithEvents ils As System.Windows.Forms.ImageList
End Class
