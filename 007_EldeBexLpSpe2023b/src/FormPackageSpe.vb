' Holds the form's working state in private fields, most starting empty, false or zero, and builds
' the form's controls in the constructor.
Option Explicit On

Imports C1.Win.C1FlexGrid

''' <summary>
''' LpSpe2023b 施工パッケージ型
''' </summary>
Partial Public Class FormPackageSpe
    Inherits System.Windows.Forms.Form

    Private dtSpe As DataTable

    Private mnObjectCount As Integer 'F009_施工パッケージ数
    ''' <summary>
    ''' Declared without bounds, so this array is Nothing until it is sized or assigned.
    ''' </summary>
    Private mudObjects() As mudObject
    Private mlObjectIndex As Integer = 0   '連続検索

    Private msSpeCode As String = ""  'F009_条件設定コード(CONSTRUCTION_PACKAGE)

    Private msValCode As String = "" '代価コード(F008_代価コード)
    Private msResultCode As String = ""     'F009_内訳コード
    Private msHistoryVal As String = ""
    ''' <summary>
    ''' Unlike the neighbouring strings, this field has no initializer, so it starts as Nothing
    ''' rather than an empty string.
    ''' </summary>
    Private msNewStandardCode As String '新規標準歩掛コード用項目（平成20年度）
    Private mnSpecialCodeHosei As Integer   'Ｆ009_特殊補正項目の数

    Private msBeforeText As String = ""

    Private mbGridCriEdited As Boolean = False 'グリッドの項目が編集状態か

    Private mbEventPass As Boolean = False
    Private mbTextBoxEnter As Boolean = False 'TextChanged発生おかしなこと、に対応する為の状態フラグ

    Private msInitValName As String        '代価名称
    Private msInitValStand1 As String      '規格１
    Private msInitValStand2 As String      '規格２
    Private msInitValUnit As String        '適用単位
    Private msOldCondition As String = "OldCondition:"   '旧条件の内容

    ''' <summary>
    ''' InitializeComponent runs first, so the form's controls exist before any other code uses
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
