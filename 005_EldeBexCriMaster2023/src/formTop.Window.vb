' Holds the form's help provider and two context menu strips as WithEvents fields, so methods can
' handle their events through Handles clauses.
Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

#Region "Window"

    Private WithEvents hlp As System.Windows.Forms.HelpProvider
    Private WithEvents MenuRightClick As System.Windows.Forms.ContextMenuStrip
    Private WithEvents MenuGroupCri As System.Windows.Forms.ContextMenuStrip

#End Region

End Class
