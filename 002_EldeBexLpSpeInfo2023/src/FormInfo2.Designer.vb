<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInfo2
#Region "Windows フォーム デザイナによって生成されたコード "

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.TextInfo = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'LabelCaption
        '
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(400, 20)
        Me.LabelCaption.TabIndex = 1
        '
        'TextInfo
        '
        Me.TextInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextInfo.Location = New System.Drawing.Point(0, 20)
        Me.TextInfo.Multiline = True
        Me.TextInfo.Name = "TextInfo"
        Me.TextInfo.ReadOnly = True
        Me.TextInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextInfo.Size = New System.Drawing.Size(400, 280)
        Me.TextInfo.TabIndex = 0
        '
        'FormInfo2
        '
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.TextInfo)
        Me.Controls.Add(Me.LabelCaption)
        Me.MinimizeBox = False
        Me.Name = "FormInfo2"
        Me.ShowInTaskbar = False
        Me.Text = "説明"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents TextInfo As System.Windows.Forms.TextBox
#End Region
End Class
