Partial Class FormMain
    Inherits System.Windows.Forms.Form

    Public WithEvents mnuViewBar2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuViewZoom0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuViewZoom1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuViewBar3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuViewCoverItems As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpVersion As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents fraInfo As System.Windows.Forms.Panel
    Public WithEvents optWorkMode0 As System.Windows.Forms.RadioButton
    Public WithEvents optWorkMode1 As System.Windows.Forms.RadioButton
    Public WithEvents optWorkMode2 As System.Windows.Forms.RadioButton
    Public WithEvents optWorkMode3 As System.Windows.Forms.RadioButton
    Public WithEvents cmdMovePage1 As System.Windows.Forms.Button
    Public WithEvents cboMovePage As System.Windows.Forms.ComboBox
    Public WithEvents cmdMovePage0 As System.Windows.Forms.Button
    Public WithEvents fraMovePage As System.Windows.Forms.Panel
    Public WithEvents picButton As System.Windows.Forms.Panel
    Public WithEvents ils As System.Windows.Forms.ImageList
    Public WithEvents tlbButton1 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlbButton3 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlbButton5 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton6 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton7 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlbButton8 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton9 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton10 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton11 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlbButton12 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton13 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton14 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton15 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton16 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton17 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlbButton18 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton19 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlbButton20 As System.Windows.Forms.ToolStripButton
    Public WithEvents tlbButton21 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents tlb As System.Windows.Forms.ToolStrip
End Class
