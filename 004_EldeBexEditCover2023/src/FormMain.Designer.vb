<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents fraSyorui As Panel
    Friend WithEvents cboSyoruiCover As ComboBox
    Friend WithEvents lblSyoruiCover As Label
    Friend WithEvents cboZoom As ComboBox
    Friend WithEvents lblZoom As Label
    Friend WithEvents lblInfo As Label
    Friend WithEvents cboSyoruiHead1 As ComboBox
    Friend WithEvents lblSyoruiHead1 As Label
    Friend WithEvents cboSyoruiHead0 As ComboBox
    Friend WithEvents lblSyoruiHead0 As Label
    Friend WithEvents hlp As HelpProvider
    Friend WithEvents lblMeasure As Label
End Class
