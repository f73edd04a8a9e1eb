<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class FormIntoCri
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Private mnFindStop As Integer
    Private msCriDetail As String
    Private msCode As String
    Private msUnit As String
    Private mbLoadingNotShowCri As Boolean
    Private mbCriIndexMaking As Boolean
    Private mbMenuRightClickClose As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class
