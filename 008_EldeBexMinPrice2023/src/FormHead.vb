' Declares one partial part of a Windows Forms window: its buttons, labels, three header grids
' plus fixed and explanation grids, save and open dialogs, and the private state the form keeps
' between events. That state covers two minimum-price objects, construction name, order and price,
' the chosen calculation and error-adjust modes, three stacked prices, the saved form size and
' control rectangles, a file name and an edited flag. The constructor builds the controls through
' InitializeComponent, and Dispose releases the designer's component container. Option Strict Off
' permits late binding and implicit narrowing conversions throughout this part.
Option Strict Off
Option Explicit On

Imports C1.Win
Imports C1.Win.C1FlexGrid

Imports C1.Win.C1FlexGrid.Util

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with a Handles clause in any part of this partial class
    ''' attach to these controls automatically.
    ''' </summary>
    Friend WithEvents HelpProv As System.Windows.Forms.HelpProvider
    Friend WithEvents ButtonSetting As System.Windows.Forms.Button
    Friend WithEvents ButtonHelp As System.Windows.Forms.Button
    Friend WithEvents ButtonInit As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonPrint As System.Windows.Forms.Button
    Friend WithEvents ButtonExpItiran As System.Windows.Forms.Button
    Friend WithEvents ButtonConstInfo As System.Windows.Forms.Button
    Friend WithEvents ButtonExpHosei As System.Windows.Forms.Button
    Friend WithEvents ButtonLoad As System.Windows.Forms.Button
    ''' <summary>
    ''' GridFixed is sized together with mnGridFixedWidthBefore, which records its width so that
    ''' resize handling can tell a real change from one raised during its own update.
    ''' </summary>
    Friend WithEvents GridFixed As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupMain1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonMinPrice As System.Windows.Forms.Button
    Friend WithEvents ButtonExpTumiage As System.Windows.Forms.Button
    Friend WithEvents ButtonExpMain As System.Windows.Forms.Button
    Friend WithEvents GridExplain As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents LabelExpMain As System.Windows.Forms.Label
    Friend WithEvents LabelExpTumiage As System.Windows.Forms.Label
    Friend WithEvents LabelExpHosei As System.Windows.Forms.Label
    Friend WithEvents LabelMinPrice As System.Windows.Forms.Label
    Friend WithEvents LabelConstInfo As System.Windows.Forms.Label
    Friend WithEvents LabelExpHoseiBackB As Windows.Forms.Label
    Friend WithEvents LabelMinPriceBackB As Windows.Forms.Label
    Friend WithEvents LabelExpTumiageBackB As Windows.Forms.Label
    Friend WithEvents LabelExpMainBackB As Windows.Forms.Label
    Friend WithEvents LabelConstInfoBackB As Windows.Forms.Label
    Friend WithEvents LabelMinPriceBackL As Windows.Forms.Label
    Friend WithEvents LabelExpHoseiBackL As Windows.Forms.Label
    Friend WithEvents LabelExpTumiageBackL As Windows.Forms.Label
    Friend WithEvents LabelExpMainBackL As Windows.Forms.Label
    Friend WithEvents LabelConstInfoBackL As Windows.Forms.Label
    Friend WithEvents GridHead2 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GridHead1 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GridHead0 As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents DialogSave As Windows.Forms.SaveFileDialog
    Friend WithEvents DialogOpen As Windows.Forms.OpenFileDialog

    '初期サイズのグリッド幅の総計
    Private mnColSizeKHead(19) As Short                                         'グリッド初期幅（押さえテーブル）
    ''' <summary>
    ''' Both objects are created by field initializers, which run before the constructor body calls
    ''' InitializeComponent, so they already exist when control events fire during setup.
    ''' </summary>
    Private mclsMinPrice As New ClassMinPrice                                   '最低価格平米
    Private mclsMinPriceLower As New ClassMinPrice                              '最低価格平米（低いほう）
    ''' <summary>
    ''' Starts at 0 until a selection is stored.
    ''' </summary>
    Private mlMinPriceBigIndex As Integer                                       '選択された最低価格（坪）

    '名称
    Private msConstName As String                                               '工事名称
    Private msConstOrder As String                                              '工事住居
    Private mcConstPrice As Decimal                                             '工事価格
    ''' <summary>
    ''' Enum fields start at the member whose value is 0 until assigned.
    ''' </summary>
    Private meConstCalcMethod As mdlMe.genumConstCalcMethod                     '計算方法
    Private meAdjustError As mdlMe.genumAdjustError                             'p1r2誤差の解消タイプ　（一致、追加、足りよう）
    ''' <summary>
    ''' Starts False, meaning the lower-price object has not yet been filled alongside the main one.
    ''' </summary>
    Private mbCalcBothPrice As Boolean                                          '両方計算したかのフラッグ

    Private mcTumiageKPrice As Decimal                                          '木造用積み上げ価格
    Private mcTumiageGPrice As Decimal                                          'Ｇ造用積み上げ価格
    Private mcTumiageIPrice As Decimal                                          '避難階段用積み上げ価格

    Private mlFormWidth As Integer                                              'p1r4フォーム幅
    Private mlFormHeight As Integer                                             'p1r4フォーム高さ
    ''' <summary>
    ''' Remains Nothing until it is ReDim'd; indexing it earlier throws.
    ''' </summary>
    Private mtControlRect() As Rectangle                                        'p1r4コントロール矩形

    Private mnGridFixedWidthBefore As Integer                                   'p1.20456:グリッドの列サイズを変える際に更新中にリサイズイベントが発生するのを避ける

    Private msFileName As String                                                'p1r5:チャート立替金額のファイル名
    ''' <summary>
    ''' Starts False for a freshly constructed form.
    ''' </summary>
    Private mbEdited As Boolean                                                 'p1r6内容変更フラッグ

    ''' <summary>
    ''' InitializeComponent must run before any control field is used; until it runs, every
    ''' WithEvents field is Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call; on the finalizer path, managed
        ' objects must not be touched.
        If Disposing Then
            ' components stays Nothing when the designer added nothing that needs a container, so
            ' the check avoids a null call.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form releases its window handle.
        MyBase.Dispose(Disposing)
    End Sub

End Class
