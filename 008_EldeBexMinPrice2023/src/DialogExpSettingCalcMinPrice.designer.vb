<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DialogExpSettingCalcMinPrice
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.CheckExpMinPriceCalcSetting1 = New System.Windows.Forms.CheckBox()
        Me.CheckExpMinPriceCalcSetting2 = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(361, 94)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(80, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "ｷｬﾝｾﾙ"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(275, 94)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(80, 27)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'CheckExpMinPriceCalcSetting1
        '
        Me.CheckExpMinPriceCalcSetting1.AutoSize = True
        Me.CheckExpMinPriceCalcSetting1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckExpMinPriceCalcSetting1.Location = New System.Drawing.Point(27, 26)
        Me.CheckExpMinPriceCalcSetting1.Name = "CheckExpMinPriceCalcSetting1"
        Me.CheckExpMinPriceCalcSetting1.Size = New System.Drawing.Size(399, 16)
        Me.CheckExpMinPriceCalcSetting1.TabIndex = 40
        Me.CheckExpMinPriceCalcSetting1.Text = "一般管理費（率分）より下行に計上されている積上項目は直接工事費に含める"
        Me.CheckExpMinPriceCalcSetting1.UseVisualStyleBackColor = True
        '
        'CheckExpMinPriceCalcSetting2
        '
        Me.CheckExpMinPriceCalcSetting2.AutoSize = True
        Me.CheckExpMinPriceCalcSetting2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckExpMinPriceCalcSetting2.Location = New System.Drawing.Point(27, 55)
        Me.CheckExpMinPriceCalcSetting2.Name = "CheckExpMinPriceCalcSetting2"
        Me.CheckExpMinPriceCalcSetting2.Size = New System.Drawing.Size(414, 16)
        Me.CheckExpMinPriceCalcSetting2.TabIndex = 41
        Me.CheckExpMinPriceCalcSetting2.Text = "計算式の「直接工事費計」に機器単体費は含めない (「機器単体費」を別で計上)"
        Me.CheckExpMinPriceCalcSetting2.UseVisualStyleBackColor = True
        '
        'DialogExpSettingCalcMinPrice
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 135)
        Me.Text = "制限価格算出用の補正設定"
        Me.ControlBox = False
        Me.Controls.Add(Me.CheckExpMinPriceCalcSetting2)
        Me.Controls.Add(Me.CheckExpMinPriceCalcSetting1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogExpSettingCalcMinPrice"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents CheckExpMinPriceCalcSetting1 As System.Windows.Forms.CheckBox
    Private WithEvents CheckExpMinPriceCalcSetting2 As System.Windows.Forms.CheckBox
End Class
