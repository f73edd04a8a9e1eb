<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserCover
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            UserControl_Terminate()
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserCover))
        Me.imgNone = New System.Windows.Forms.PictureBox()
        Me.img = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.imgNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgNone
        '
        Me.imgNone.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgNone.Image = CType(resources.GetObject("imgNone.Image"), System.Drawing.Image)
        Me.imgNone.Location = New System.Drawing.Point(0, 0)
        Me.imgNone.Name = "imgNone"
        Me.imgNone.Size = New System.Drawing.Size(16, 16)
        Me.imgNone.TabIndex = 0
        Me.imgNone.TabStop = False
        Me.imgNone.Visible = False
        '
        'img
        '
        Me.img.Cursor = System.Windows.Forms.Cursors.Default
        Me.img.Location = New System.Drawing.Point(97, 32)
        Me.img.Name = "img"
        Me.img.Size = New System.Drawing.Size(45, 33)
        Me.img.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.img.TabIndex = 1
        Me.img.TabStop = False
        Me.img.Visible = False
        '
        'UserCover
        '
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.imgNone)
        Me.Controls.Add(Me.img)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "UserCover"
        Me.Size = New System.Drawing.Size(198, 77)
        CType(Me.imgNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents imgNone As PictureBox
    Private WithEvents img As PictureBox
    Private WithEvents ToolTip1 As ToolTip
End Class
