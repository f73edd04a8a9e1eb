<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being Public, these fields can be set from outside the form; until then they hold 0, Nothing
    ''' or False.
    ''' </summary>
    Public gnResult As Integer
    Public gsSpeCode As String
    Public gsValCode As String
    Public gsNewValCode As String
    Public gsParentCode As String
    Public gsHistory As String
    Public gsCoeffi As String
    Public gbMakeVals As Boolean

    Private mbUsedHarborLevel As Boolean
    Private mbEventPass As Boolean
    Private mnAlready As Integer
    ''' <summary>
    ''' This array stays Nothing until it is given bounds.
    ''' </summary>
    Private mcCtr(,) As ClassCtr
    Private mbResizeFinish As Boolean
    Private msBeforeText As String

    ''' <summary>
    ''' The upper bound is 100, so the array holds 101 slots, indexed 0 to 100.
    ''' </summary>
    Private mvArgv(100) As Object
    ''' <summary>
    ''' Each list is typed to one kind of _0 template control and starts empty; Frames is typed as
    ''' Object, so it can take any kind of control.
    ''' </summary>
    Private GridCris As New List(Of C1.Win.C1FlexGrid.C1FlexGrid)
    Private UserOpts As New List(Of userOptionBox)
    Private Frames As New List(Of Object)
    Private ComboLists As New List(Of System.Windows.Forms.ComboBox)
    Private ComboTexts As New List(Of System.Windows.Forms.ComboBox)
    Private Checks As New List(Of System.Windows.Forms.CheckBox)
    Private Buttons As New List(Of System.Windows.Forms.Button)
    Private Labels As New List(Of System.Windows.Forms.Label)
    Private LabelFraTitles As New List(Of System.Windows.Forms.Label)
    Private LabelHeads As New List(Of System.Windows.Forms.Label)
    Private LabelHips As New List(Of System.Windows.Forms.Label)
    Private LabelInfo1s As New List(Of System.Windows.Forms.Label)
    Private LabelTitles As New List(Of System.Windows.Forms.Label)
    Private Lists As New List(Of System.Windows.Forms.ListBox)
    Private Texts As New List(Of System.Windows.Forms.TextBox)
    Private mbTextBoxEnter As Boolean

#Region "Windows フォーム デザイナで生成されたコード "
    ''' <summary>
    ''' InitializeComponent must run before any control field is used, since every control,
    ''' including the _0 templates, is created there.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' When Disposing is False, the managed components are left alone and only the base class
		' runs.
		If Disposing Then
			If Not components Is Nothing Then
				' Only ToolTip1 is registered in components. The other controls are disposed
				' through the Controls collection by MyBase.Dispose.
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'この呼び出しは Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ButtonVersion starts hidden at y 396, below the 385-pixel-high scroll area, in the same row
    ''' as ButtonOK and ButtonCancel.
    ''' </summary>
    Private WithEvents ButtonVersion As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ButtonVersion = New System.Windows.Forms.Button()
        Me.picScrollBase = New System.Windows.Forms.Panel()
        Me.picScrollData = New System.Windows.Forms.Panel()
        Me._gridCri_0 = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me._Panel_0 = New System.Windows.Forms.Panel()
        Me._btn_0 = New System.Windows.Forms.Button()
        Me._cboText_0 = New System.Windows.Forms.ComboBox()
        Me._fra_0 = New System.Windows.Forms.GroupBox()
        Me._lst_0 = New System.Windows.Forms.ListBox()
        Me._txt_0 = New System.Windows.Forms.TextBox()
        Me._cboList_0 = New System.Windows.Forms.ComboBox()
        Me._chk_0 = New System.Windows.Forms.CheckBox()
        Me._lbl_0 = New System.Windows.Forms.Label()
        Me._lblHip_0 = New System.Windows.Forms.Label()
        Me._lblFraTitle_0 = New System.Windows.Forms.Label()
        Me._lblHead_0 = New System.Windows.Forms.Label()
        Me._lblInfo1_0 = New System.Windows.Forms.Label()
        Me._lblTitle_0 = New System.Windows.Forms.Label()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonShowBeforeVal = New System.Windows.Forms.Button()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.lblBookCondition = New System.Windows.Forms.Label()
        Me.lblSanko = New System.Windows.Forms.Label()
        Me.picScrollBase.SuspendLayout()
        Me.picScrollData.SuspendLayout()
        CType(Me._gridCri_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonVersion
        '
        Me.ButtonVersion.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonVersion.Location = New System.Drawing.Point(8, 396)
        Me.ButtonVersion.Name = "ButtonVersion"
        Me.ButtonVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonVersion.Size = New System.Drawing.Size(81, 25)
        Me.ButtonVersion.TabIndex = 12
        Me.ButtonVersion.Text = "バージョン..."
        Me.ButtonVersion.UseVisualStyleBackColor = True
        Me.ButtonVersion.Visible = False
        '
        'picScrollBase
        '
        Me.picScrollBase.AutoScroll = True
        Me.picScrollBase.BackColor = System.Drawing.SystemColors.Control
        Me.picScrollBase.Controls.Add(Me.picScrollData)
        Me.picScrollBase.Cursor = System.Windows.Forms.Cursors.Default
        Me.picScrollBase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picScrollBase.Location = New System.Drawing.Point(0, 0)
        Me.picScrollBase.Name = "picScrollBase"
        Me.picScrollBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picScrollBase.Size = New System.Drawing.Size(549, 385)
        Me.picScrollBase.TabIndex = 2
        '
        'picScrollData
        '
        Me.picScrollData.BackColor = System.Drawing.SystemColors.Control
        Me.picScrollData.Controls.Add(Me._gridCri_0)
        Me.picScrollData.Controls.Add(Me._Panel_0)
        Me.picScrollData.Controls.Add(Me._btn_0)
        Me.picScrollData.Controls.Add(Me._cboText_0)
        Me.picScrollData.Controls.Add(Me._fra_0)
        Me.picScrollData.Controls.Add(Me._lst_0)
        Me.picScrollData.Controls.Add(Me._txt_0)
        Me.picScrollData.Controls.Add(Me._cboList_0)
        Me.picScrollData.Controls.Add(Me._chk_0)
        Me.picScrollData.Controls.Add(Me._lbl_0)
        Me.picScrollData.Controls.Add(Me._lblHip_0)
        Me.picScrollData.Controls.Add(Me._lblFraTitle_0)
        Me.picScrollData.Controls.Add(Me._lblHead_0)
        Me.picScrollData.Controls.Add(Me._lblInfo1_0)
        Me.picScrollData.Controls.Add(Me._lblTitle_0)
        Me.picScrollData.Cursor = System.Windows.Forms.Cursors.Default
        Me.picScrollData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picScrollData.Location = New System.Drawing.Point(0, 0)
        Me.picScrollData.Name = "picScrollData"
        Me.picScrollData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picScrollData.Size = New System.Drawing.Size(567, 385)
        Me.picScrollData.TabIndex = 3
        '
        '_gridCri_0
        '
        Me._gridCri_0.ColumnInfo = "10,1,0,0,0,-1,Columns:"
        Me._gridCri_0.Location = New System.Drawing.Point(357, 264)
        Me._gridCri_0.Name = "_gridCri_0"
        Me._gridCri_0.Size = New System.Drawing.Size(85, 48)
        Me._gridCri_0.TabIndex = 20
        Me._gridCri_0.Visible = False
        '
        '_Panel_0
        '
        Me._Panel_0.Location = New System.Drawing.Point(56, 263)
        Me._Panel_0.Name = "_Panel_0"
        Me._Panel_0.Size = New System.Drawing.Size(214, 50)
        Me._Panel_0.TabIndex = 19
        Me._Panel_0.Visible = False
        '
        '_btn_0
        '
        Me._btn_0.BackColor = System.Drawing.SystemColors.Control
        Me._btn_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._btn_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._btn_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._btn_0.Location = New System.Drawing.Point(184, 212)
        Me._btn_0.Name = "_btn_0"
        Me._btn_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._btn_0.Size = New System.Drawing.Size(161, 19)
        Me._btn_0.TabIndex = 10
        Me._btn_0.UseVisualStyleBackColor = True
        Me._btn_0.Visible = False
        '
        '_cboText_0
        '
        Me._cboText_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboText_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboText_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._cboText_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboText_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._cboText_0.Location = New System.Drawing.Point(184, 96)
        Me._cboText_0.Name = "_cboText_0"
        Me._cboText_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboText_0.Size = New System.Drawing.Size(161, 20)
        Me._cboText_0.TabIndex = 9
        Me._cboText_0.Visible = False
        '
        '_fra_0
        '
        Me._fra_0.BackColor = System.Drawing.SystemColors.Control
        Me._fra_0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._fra_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._fra_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fra_0.Location = New System.Drawing.Point(4, 8)
        Me._fra_0.Name = "_fra_0"
        Me._fra_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fra_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fra_0.Size = New System.Drawing.Size(537, 57)
        Me._fra_0.TabIndex = 8
        Me._fra_0.TabStop = False
        Me._fra_0.Visible = False
        '
        '_lst_0
        '
        Me._lst_0.BackColor = System.Drawing.SystemColors.Window
        Me._lst_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lst_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lst_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lst_0.ItemHeight = 12
        Me._lst_0.Location = New System.Drawing.Point(184, 120)
        Me._lst_0.Name = "_lst_0"
        Me._lst_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lst_0.Size = New System.Drawing.Size(161, 16)
        Me._lst_0.TabIndex = 7
        Me._lst_0.Visible = False
        '
        '_txt_0
        '
        Me._txt_0.AcceptsReturn = True
        Me._txt_0.BackColor = System.Drawing.SystemColors.Window
        Me._txt_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txt_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._txt_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._txt_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._txt_0.Location = New System.Drawing.Point(184, 140)
        Me._txt_0.MaxLength = 0
        Me._txt_0.Name = "_txt_0"
        Me._txt_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txt_0.Size = New System.Drawing.Size(161, 19)
        Me._txt_0.TabIndex = 6
        Me._txt_0.Visible = False
        '
        '_cboList_0
        '
        Me._cboList_0.BackColor = System.Drawing.SystemColors.Window
        Me._cboList_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cboList_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cboList_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._cboList_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._cboList_0.Location = New System.Drawing.Point(184, 72)
        Me._cboList_0.Name = "_cboList_0"
        Me._cboList_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cboList_0.Size = New System.Drawing.Size(161, 20)
        Me._cboList_0.TabIndex = 5
        Me._cboList_0.Visible = False
        '
        '_chk_0
        '
        Me._chk_0.AutoSize = True
        Me._chk_0.BackColor = System.Drawing.SystemColors.Control
        Me._chk_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chk_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._chk_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chk_0.Location = New System.Drawing.Point(184, 188)
        Me._chk_0.Name = "_chk_0"
        Me._chk_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chk_0.Size = New System.Drawing.Size(15, 14)
        Me._chk_0.TabIndex = 4
        Me._chk_0.UseVisualStyleBackColor = True
        Me._chk_0.Visible = False
        '
        '_lbl_0
        '
        Me._lbl_0.BackColor = System.Drawing.Color.Transparent
        Me._lbl_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lbl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lbl_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lbl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lbl_0.Location = New System.Drawing.Point(184, 164)
        Me._lbl_0.Name = "_lbl_0"
        Me._lbl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lbl_0.Size = New System.Drawing.Size(161, 17)
        Me._lbl_0.TabIndex = 16
        Me._lbl_0.UseMnemonic = False
        Me._lbl_0.Visible = False
        '
        '_lblHip_0
        '
        Me._lblHip_0.AutoSize = True
        Me._lblHip_0.BackColor = System.Drawing.Color.Transparent
        Me._lblHip_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHip_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblHip_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblHip_0.Location = New System.Drawing.Point(348, 76)
        Me._lblHip_0.Name = "_lblHip_0"
        Me._lblHip_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHip_0.Size = New System.Drawing.Size(0, 12)
        Me._lblHip_0.TabIndex = 18
        Me._lblHip_0.UseMnemonic = False
        Me._lblHip_0.Visible = False
        '
        '_lblFraTitle_0
        '
        Me._lblFraTitle_0.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me._lblFraTitle_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblFraTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblFraTitle_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblFraTitle_0.ForeColor = System.Drawing.SystemColors.Window
        Me._lblFraTitle_0.Location = New System.Drawing.Point(36, 72)
        Me._lblFraTitle_0.Name = "_lblFraTitle_0"
        Me._lblFraTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblFraTitle_0.Size = New System.Drawing.Size(145, 17)
        Me._lblFraTitle_0.TabIndex = 17
        Me._lblFraTitle_0.UseMnemonic = False
        Me._lblFraTitle_0.Visible = False
        '
        '_lblHead_0
        '
        Me._lblHead_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me._lblHead_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._lblHead_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblHead_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblHead_0.ForeColor = System.Drawing.SystemColors.Window
        Me._lblHead_0.Location = New System.Drawing.Point(4, 72)
        Me._lblHead_0.Name = "_lblHead_0"
        Me._lblHead_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblHead_0.Size = New System.Drawing.Size(29, 17)
        Me._lblHead_0.TabIndex = 15
        Me._lblHead_0.UseMnemonic = False
        Me._lblHead_0.Visible = False
        '
        '_lblInfo1_0
        '
        Me._lblInfo1_0.AutoSize = True
        Me._lblInfo1_0.BackColor = System.Drawing.Color.Transparent
        Me._lblInfo1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblInfo1_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblInfo1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblInfo1_0.Location = New System.Drawing.Point(400, 76)
        Me._lblInfo1_0.Name = "_lblInfo1_0"
        Me._lblInfo1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblInfo1_0.Size = New System.Drawing.Size(0, 12)
        Me._lblInfo1_0.TabIndex = 14
        Me._lblInfo1_0.UseMnemonic = False
        Me._lblInfo1_0.Visible = False
        '
        '_lblTitle_0
        '
        Me._lblTitle_0.BackColor = System.Drawing.Color.Transparent
        Me._lblTitle_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblTitle_0.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._lblTitle_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblTitle_0.Location = New System.Drawing.Point(36, 92)
        Me._lblTitle_0.Name = "_lblTitle_0"
        Me._lblTitle_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblTitle_0.Size = New System.Drawing.Size(145, 36)
        Me._lblTitle_0.TabIndex = 13
        Me._lblTitle_0.UseMnemonic = False
        Me._lblTitle_0.Visible = False
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonOK.Location = New System.Drawing.Point(388, 396)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonOK.Size = New System.Drawing.Size(81, 25)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonCancel.Location = New System.Drawing.Point(476, 396)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonCancel.Size = New System.Drawing.Size(81, 25)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "キャンセル"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonShowBeforeVal
        '
        Me.ButtonShowBeforeVal.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonShowBeforeVal.Cursor = System.Windows.Forms.Cursors.Default
        Me.ButtonShowBeforeVal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ButtonShowBeforeVal.Location = New System.Drawing.Point(164, 396)
        Me.ButtonShowBeforeVal.Name = "ButtonShowBeforeVal"
        Me.ButtonShowBeforeVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButtonShowBeforeVal.Size = New System.Drawing.Size(212, 25)
        Me.ButtonShowBeforeVal.TabIndex = 13
        Me.ButtonShowBeforeVal.Text = "上書き前の代価表を表示（参考情報）"
        Me.ToolTip1.SetToolTip(Me.ButtonShowBeforeVal, "上書きする前の代価表の内訳を表示して、特殊代価の条件選択の参考にしま" &
        "す。")
        Me.ButtonShowBeforeVal.UseVisualStyleBackColor = True
        Me.ButtonShowBeforeVal.Visible = False
        '
        'lblLine
        '
        Me.lblLine.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblLine.Location = New System.Drawing.Point(95, 394)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(57, 1)
        Me.lblLine.TabIndex = 16
        Me.lblLine.Visible = False
        '
        'lblBookCondition
        '
        Me.lblBookCondition.AutoSize = True
        Me.lblBookCondition.Location = New System.Drawing.Point(95, 424)
        Me.lblBookCondition.Name = "lblBookCondition"
        Me.lblBookCondition.Size = New System.Drawing.Size(91, 12)
        Me.lblBookCondition.TabIndex = 14
        Me.lblBookCondition.Text = "lblBookCondition"
        Me.lblBookCondition.Visible = False
        '
        'lblSanko
        '
        Me.lblSanko.AutoSize = True
        Me.lblSanko.Location = New System.Drawing.Point(95, 409)
        Me.lblSanko.Name = "lblSanko"
        Me.lblSanko.Size = New System.Drawing.Size(205, 12)
        Me.lblSanko.TabIndex = 15
        Me.lblSanko.Text = "設計書に記載されていた条件（参考情報）"
        Me.lblSanko.Visible = False
        '
        'FormSpe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(566, 430)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.lblBookCondition)
        Me.Controls.Add(Me.lblSanko)
        Me.Controls.Add(Me.ButtonShowBeforeVal)
        Me.Controls.Add(Me.ButtonVersion)
        Me.Controls.Add(Me.picScrollBase)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(2, 32)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSpe"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.picScrollBase.ResumeLayout(False)
        Me.picScrollData.ResumeLayout(False)
        Me.picScrollData.PerformLayout()
        CType(Me._gridCri_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    ''' <summary>
    ''' Every _0 control is created hidden and placed inside picScrollData, so it scrolls with that
    ''' panel.
    ''' </summary>
    Private WithEvents _chk_0 As CheckBox
    Private WithEvents _btn_0 As Button
    ''' <summary>
    ''' _cboText_0 keeps the default combo style, so text can be typed into it, while _cboList_0 is
    ''' DropDownList and accepts only listed items.
    ''' </summary>
    Private WithEvents _cboText_0 As ComboBox
    Private WithEvents _fra_0 As GroupBox
    Private WithEvents _lst_0 As ListBox
    ''' <summary>
    ''' MaxLength is 0, which a TextBox treats as no practical length limit; the IME is turned off,
    ''' as it is for _cboText_0.
    ''' </summary>
    Private WithEvents _txt_0 As TextBox
    Private WithEvents _cboList_0 As ComboBox
    ''' <summary>
    ''' Every label here has UseMnemonic False, so an ampersand in its text is shown as is rather
    ''' than marking an access key.
    ''' </summary>
    Private WithEvents _lbl_0 As Label
    Private WithEvents _lblHip_0 As Label
    ''' <summary>
    ''' _lblFraTitle_0 and _lblHead_0 use bold white text on a workspace-coloured or dark grey
    ''' background, unlike the transparent plain labels.
    ''' </summary>
    Private WithEvents _lblFraTitle_0 As Label
    Private WithEvents _lblHead_0 As Label
    Private WithEvents _lblInfo1_0 As Label
    Private WithEvents _lblTitle_0 As Label
    Private WithEvents picScrollData As Panel
    ''' <summary>
    ''' picScrollBase has AutoScroll on and holds picScrollData, which is wider (567 against 549),
    ''' so scrolling is available from the start.
    ''' </summary>
    Private WithEvents picScrollBase As Panel
    Private WithEvents ButtonOK As Button
    ''' <summary>
    ''' ButtonCancel returns DialogResult.Cancel and is the form's CancelButton, so Escape closes
    ''' the dialog the same way. ButtonOK sets no DialogResult here.
    ''' </summary>
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents _Panel_0 As Panel
    Private WithEvents ToolTip1 As ToolTip
    ''' <summary>
    ''' ButtonShowBeforeVal starts hidden; its tooltip text is held by ToolTip1.
    ''' </summary>
    Private WithEvents ButtonShowBeforeVal As Button
    ''' <summary>
    ''' The grid is set up between BeginInit and EndInit in InitializeComponent, and it starts
    ''' hidden at 85 by 48 pixels.
    ''' </summary>
    Friend WithEvents _gridCri_0 As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' lblLine is 57 by 1 pixels, so it draws as a thin horizontal rule at y 394; it starts hidden.
    ''' </summary>
    Private WithEvents lblLine As Label
    ''' <summary>
    ''' lblBookCondition's text is its own name until it is set, and it sits just below lblSanko (y
    ''' 424 against 409); both start hidden.
    ''' </summary>
    Friend WithEvents lblBookCondition As Label
    Private WithEvents lblSanko As Label
End Class
