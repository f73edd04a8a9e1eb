Partial Class FormIntoCri
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで必要です。"
	Private WithEvents ButtonOK As System.Windows.Forms.Button
	Private WithEvents ButtonCancel As System.Windows.Forms.Button
	Private WithEvents picCriSplit As System.Windows.Forms.PictureBox
	Private WithEvents gridCriGroup1 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriGroup2 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriList As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriGroup0 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents gridCriGroup3 As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents fra0 As System.Windows.Forms.Panel
	Private WithEvents tabPage0 As System.Windows.Forms.TabPage
	Private WithEvents optMade4 As System.Windows.Forms.RadioButton
	Private WithEvents optMade3 As System.Windows.Forms.RadioButton
	Private WithEvents optMade2 As System.Windows.Forms.RadioButton
	Private WithEvents optMade1 As System.Windows.Forms.RadioButton
	Private WithEvents optMade0 As System.Windows.Forms.RadioButton
	Private WithEvents fraMade As System.Windows.Forms.GroupBox
	Private WithEvents gridMade As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents fra1 As System.Windows.Forms.Panel
	Private WithEvents tabPage1 As System.Windows.Forms.TabPage
	Private WithEvents cboCase As System.Windows.Forms.ComboBox
	Private WithEvents cboFind1 As System.Windows.Forms.ComboBox
	Private WithEvents cmdFind1 As System.Windows.Forms.Button
	Private WithEvents cboFind0 As System.Windows.Forms.ComboBox
	Private WithEvents cmdFind0 As System.Windows.Forms.Button
	Private WithEvents gridFind As C1.Win.C1FlexGrid.C1FlexGrid
	Private WithEvents lblHelp As System.Windows.Forms.Label
	Private WithEvents fra2 As System.Windows.Forms.Panel
	Private WithEvents tabPage2 As System.Windows.Forms.TabPage
	Private WithEvents tabPage As System.Windows.Forms.TabControl
    Private WithEvents lblKenCode As System.Windows.Forms.Label
    Private WithEvents cmdCriChangeViewKB As System.Windows.Forms.Button
    Private WithEvents MenuCriChangeViewKBItem17 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem18 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem19 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem20 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem21 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem22 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem23 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem24 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem25 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem26 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuCriChangeViewKBItem27 As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
