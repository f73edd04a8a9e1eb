' Shows, in a separate window kept on top, the price table as it was before being overwritten: an
' item name, standard and unit in labels, and up to 40 rows of four columns in a C1FlexGrid. The
' caller sets the owner with SetParentForm and then calls ShowForm. The first Show raises Load,
' which builds the grid, lays out the controls and places the window at the top right of the
' owner's screen working area, using a size saved in local settings. Resize lays the controls out
' again and writes the size back under the same keys. A close by the user only hides the form, so
' the same instance can be shown again.
Option Strict Off
Option Explicit On
Public Class FormBeforeVal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Owner passed to Show and used to choose the screen whose working area places the window; it
    ''' stays Nothing until SetParentForm runs, so that call must come before the first ShowForm.
    ''' </summary>
    Private mfrmParent As System.Windows.Forms.Form

    '==========================================================================================
    '　機能： 上書き前の代価表を表示する
    '　引数： sName        : 項目名
    '　　　： sStand       : 規格
    '　　　： sUnit        : 単位
    '　　　： sContents()  : 内容
    '　戻値： なし
    '==========================================================================================
    Friend Sub ShowForm(ByVal sName As String, ByVal sStand As String, ByVal sUnit As String, ByVal sContents(,) As String)
        On Error Resume Next

        ' Showing with an owner keeps this window above the owner, and on the first call it raises
        ' Load, so the grid is built before the cells below are filled; a later call on an open
        ' form refills it in place.
        Show(mfrmParent)
        If WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            WindowState = System.Windows.Forms.FormWindowState.Normal
        End If

        LabelMakeValName.Text = sName
        LabelMakeValStand.Text = sStand
        LabelMakeValUnit.Text = sUnit

        ' Data rows 0 to 39 map to grid rows 1 to 40, because grid row 0 is the header.
        ReDim Preserve sContents(39, 3)

        Dim r As Integer
        For r = 0 To 39
            Dim c As Integer
            For c = 0 To 3
                ' The cell is cleared first, so under On Error Resume Next a failing cell
                ' assignment leaves it empty and the loop carries on.
                GridMakeVal.Item(r + 1, c) = Nothing
                GridMakeVal.Item(r + 1, c) = sContents(r, c)
                ' Each data row is made twice the header row's displayed height, leaving room for
                ' two lines of text; the height depends only on the row but is set once per cell.
                GridMakeVal.Rows(r + 1).Height = GridMakeVal.Rows(0).HeightDisplay * 2
            Next
        Next

        ' Any error skipped by On Error Resume Next is cleared before returning so it does not
        ' remain in Err; the other procedures end the same way.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '==========================================================================================
    '　機能： 親フォームを設定する
    '　引数： frmParent: 親フォーム
    '　戻値： なし
    '==========================================================================================
    Friend Sub SetParentForm(ByVal frmParent As System.Windows.Forms.Form)
        On Error Resume Next

        mfrmParent = frmParent

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '==========================================================================================
    '　機能： コントロールを初期化する
    '==========================================================================================
    Private Sub InitControl()
        With GridMakeVal
            .Cols.Count = 4
            ' Dropping to the header row and regrowing to 41 discards earlier data rows, leaving
            ' 40 empty data rows.
            .Rows.Count = 1
            .Rows.Count = 41

            ' The column name also acts as a ready flag: Resize events raised before Load find it
            ' Nothing and skip laying out a grid that is not built yet.
            .Cols(0).Name = "Name"
            '0 行の内容(カラムヘッダー)を設定します。
            .Item(0, 0) = "名　称"
            .Item(0, 1) = "規　格"
            .Item(0, 2) = "単位"
            .Item(0, 3) = "数 量"

            ' Columns 0 and 1 get a placeholder width of 1 here; ResizeControl replaces both with
            ' equal shares of the space left over by columns 2 and 3.
            .Cols(0).Width = 1
            .Cols(1).Width = 1
            .Cols(2).Width = 40
            .Cols(3).Width = 40

            .ExtendLastCol = True

            .ScrollBars = System.Windows.Forms.ScrollBars.Vertical

            .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftTop
            .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(3).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

            .Cols(0).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(1).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(2).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(3).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        End With
    End Sub

    '==========================================================================================
    '　機能： コントロールのサイズを変更する
    '==========================================================================================
    Private Sub ResizeControl()
        Const EDGE_MARGIN As Integer = 10
        Dim cw As Integer
        Dim tm As Integer
        Dim lm As Integer

        'フォーム左上
        tm = EDGE_MARGIN
        lm = EDGE_MARGIN

        '名称
        cw = ClientSize.Width - 133
        LabelMakeValName.SetBounds(lm, tm, cw, 14)
        LabelMakeValNameLine.SetBounds(LabelMakeValName.Left, LabelMakeValName.Top + LabelMakeValName.Height + 1, LabelMakeValName.Width, 1)

        '規格
        LabelMakeValStand.SetBounds(LabelMakeValName.Left, LabelMakeValNameLine.Top + 6, LabelMakeValName.Width, 28)
        LabelMakeValStandLine.SetBounds(LabelMakeValStand.Left, LabelMakeValStand.Top + LabelMakeValStand.Height + 1, LabelMakeValStand.Width, 1)

        '単位
        LabelMakeValUnit.SetBounds(LabelMakeValStand.Left + LabelMakeValStand.Width + 8, LabelMakeValStand.Top + 14, 125, 14)

        'グリッド
        GridMakeVal.SetBounds(lm, LabelMakeValStandLine.Top + LabelMakeValStandLine.Height + 13, ClientSize.Width - lm * 2, ClientSize.Height - LabelMakeValStandLine.Top - lm * 2)

        ' Columns 2 and 3 keep their set widths, and what is left, less a vertical scroll bar, is
        ' split evenly; with a grid client width of 340, two 40-pixel columns and a 17-pixel
        ' scroll bar, column 0 gets (340 - 80 - 17) \ 2 = 121.
        Dim iFixedColsWidth As Integer = 0
        For i As Integer = 2 To GridMakeVal.Cols.Count - 1
            iFixedColsWidth += GridMakeVal.Cols(i).WidthDisplay
        Next

        GridMakeVal.Cols(0).Width = (GridMakeVal.ClientSize.Width - iFixedColsWidth - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth) \ 2
        ' Column 1 copies column 0's displayed width, so the two text columns stay equal.
        GridMakeVal.Cols(1).Width = GridMakeVal.Cols(0).WidthDisplay
    End Sub

    '==========================================================================================
    '　機能： フォームの Load イベントプロシージャ
    '==========================================================================================
    Private Sub FormBeforeVal_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' InitControl must run before ResizeControl, which reads the column widths and row layout
        ' it sets.
        InitControl()
        ResizeControl()

        Dim iWidth As Integer = 376
        Dim iHeight As Integer = 340

        ' The saved size is read from the Other section; an empty or non-positive value keeps the
        ' 376 by 340 default, and the Resize handler writes the same keys.
        Dim s As String = GetLocalSettingStr("Other", "SpeInfoBeforeValWidth", False)
        If s.Length > 0 AndAlso CInt(s) > 0 Then
            iWidth = CInt(s)
        End If
        s = GetLocalSettingStr("Other", "SpeInfoBeforeValHeight", False)
        If s.Length > 0 AndAlso CInt(s) > 0 Then
            iHeight = CInt(s)
        End If

        ' The window's right edge meets the right edge of the working area of the owner's screen,
        ' and its top meets the area's top; a working area 1920 wide starting at 0 with a width of
        ' 376 gives a left of 1544.
        Dim iLeft As Integer = Screen.GetWorkingArea(mfrmParent).Left + Screen.GetWorkingArea(mfrmParent).Width - iWidth
        Dim iTop As Integer = Screen.GetWorkingArea(mfrmParent).Top
        SetBounds(iLeft, iTop, iWidth, iHeight)

        ' 常に手前に表示する
        Me.TopMost = True

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '==========================================================================================
    '　機能： フォームの Resize イベントプロシージャ
    '==========================================================================================
    Private Sub FormBeforeVal_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Const SETTING_SECTION As String = "Other"

        On Error Resume Next

        If GridMakeVal.Cols(0).Name IsNot Nothing Then
            ResizeControl()

            ' The size is stored only while the form is visible and in the normal state, so a
            ' minimized or maximized size, or a resize made before the form is first shown, never
            ' becomes the size restored next time.
            If Me.Visible AndAlso Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                PutLocalSetting(SETTING_SECTION, "SpeInfoBeforeValWidth", Me.Width.ToString, False)
                PutLocalSetting(SETTING_SECTION, "SpeInfoBeforeValHeight", Me.Height.ToString, False)
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    '==========================================================================================
    '　機能： フォームの閉じるボタンを押された時
    '==========================================================================================
    Private Sub FormBeforeVal_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        On Error Resume Next

        ' A close by the user becomes a hide, keeping the instance and its grid for the next
        ' ShowForm; closes for other reasons, such as the owner or the application closing, go
        ' ahead after the topmost setting is turned off.
        If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            eventArgs.Cancel = True
            Hide()
        Else
            '手前固定を外す
            Me.TopMost = False
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
