Partial Class FormExpCalc
    Inherits System.Windows.Forms.Form

    Private WithEvents GridOther As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents TextToolTip As System.Windows.Forms.TextBox
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Private WithEvents ButtonRenewal As System.Windows.Forms.Button
    Private WithEvents CheckExpDisp As System.Windows.Forms.CheckBox
    Private WithEvents ButtonHosei As System.Windows.Forms.Button
    Private WithEvents CheckTax As System.Windows.Forms.CheckBox
    Private WithEvents ImageList16 As System.Windows.Forms.ImageList
    Private WithEvents GridRitu1 As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GroupRitu1 As System.Windows.Forms.GroupBox

    Private WithEvents ComboTyokuRoundPos1 As System.Windows.Forms.ComboBox
    Private WithEvents ComboTotalRoundPos1 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundTyoku1 As System.Windows.Forms.Label
    Private WithEvents LabelRoundTotal1 As System.Windows.Forms.Label
    Private WithEvents GroupRound1 As System.Windows.Forms.GroupBox

    Private WithEvents TabMainPage1 As TabPage
    Private WithEvents ButtonKikiKansetu As System.Windows.Forms.Button
    Private WithEvents ButtonTouki As System.Windows.Forms.Button
    Private WithEvents CheckKikiKansetu As System.Windows.Forms.CheckBox

    Private WithEvents GridRitu0 As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GroupRitu0 As System.Windows.Forms.GroupBox

    Private WithEvents CheckYusou As System.Windows.Forms.CheckBox

    Private WithEvents GridKeiyaku As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GroupKeiyaku As System.Windows.Forms.GroupBox

    Private WithEvents ComboTotalRoundPos0 As System.Windows.Forms.ComboBox
    Private WithEvents ComboTyokuRoundPos0 As System.Windows.Forms.ComboBox
    Private WithEvents LabelRoundTotal0 As System.Windows.Forms.Label
    Private WithEvents LabelRoundTyoku0 As System.Windows.Forms.Label
    Private WithEvents GroupRound0 As System.Windows.Forms.GroupBox

    Private WithEvents CheckHoseiSabou As System.Windows.Forms.CheckBox
    Private WithEvents GridKousyu As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GroupKousyu As System.Windows.Forms.GroupBox
    Private WithEvents GridBasyo As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GroupBasyo As System.Windows.Forms.GroupBox
    Private WithEvents GridMaebarai As C1.Win.C1FlexGrid.C1FlexGrid
    Private WithEvents GroupMaebarai As System.Windows.Forms.GroupBox

    Private WithEvents TabMainPage0 As TabPage
    Private WithEvents TabMain As TabControl
    Private WithEvents CheckImageUp As CheckBox

    Private WithEvents ToolTip1 As ToolTip
    Private WithEvents ComboDouroIji As System.Windows.Forms.ComboBox
    Private WithEvents LabelDouroIji As System.Windows.Forms.Label

    Private WithEvents HelpProv As System.Windows.Forms.HelpProvider

    Private WithEvents GroupKouki As System.Windows.Forms.GroupBox
End Class
