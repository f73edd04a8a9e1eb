' Fills the rounding-setting controls of the expense calculation form and lays out the form for
' the current calculation template meExpTemp. DispInitRound reads two tables through gclsDbExp.
' ExpOption decides which rounding groups the template uses and flags their controls visible with
' Tag "1". Exp_Marume supplies the captions and the position and kind choices, and each control
' pair (suffix 0 and 1) gets identical lists. ResizeMain sends each template to its own layout
' routine, and for templates outside its fixed list it also runs the common ResizeMainOther and
' ResizeJikkou layouts before calling SetBoundsCenter.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class FormExpCalc
	Inherits System.Windows.Forms.Form
#Region "画面表示関連"


	''' <summary>
	''' 端数処理のコンボボックス初期化
	''' </summary>
	Private Sub DispInitRound()
        ' On Error GoTo sends any failure to the handler at the end, so one failing step abandons
        ' the rest of the setup; the normal path also falls into that label, where Err.Number is
        ' zero and nothing happens.
        On Error GoTo ErrorHandler

        ' The lists are emptied first so that a repeated call rebuilds them rather than appending
        ' duplicate choices.
        ComboTyokuRoundPos0.Items.Clear()
        ComboTyokuRoundPos1.Items.Clear()
        ComboTotalRoundPos0.Items.Clear()
        ComboTotalRoundPos1.Items.Clear()
        ComboKyotuRoundPos0.Items.Clear()
        ComboKyotuRoundPos1.Items.Clear()
        ComboGenbaRoundPos0.Items.Clear()
        ComboGenbaRoundPos1.Items.Clear()
        ComboIppanRoundPos0.Items.Clear()
        ComboIppanRoundPos1.Items.Clear()

        ComboTyokuRoundKind0.Items.Clear()
        ComboTyokuRoundKind1.Items.Clear()
        ComboTotalRoundKind0.Items.Clear()
        ComboTotalRoundKind1.Items.Clear()
        ComboKyotuRoundKind0.Items.Clear()
        ComboKyotuRoundKind1.Items.Clear()
        ComboGenbaRoundKind0.Items.Clear()
        ComboGenbaRoundKind1.Items.Clear()
        ComboIppanRoundKind0.Items.Clear()
        ComboIppanRoundKind1.Items.Clear()

        ' Tags are reset to "" so that only the groups switched on by this template's ExpOption
        ' rows end up flagged "1", the same Tag convention the layout code below reads on other
        ' controls.
        ComboTyokuRoundKind0.Tag = ""
        ComboTyokuRoundKind1.Tag = ""
        ComboTotalRoundKind0.Tag = ""
        ComboTotalRoundKind1.Tag = ""
        LabelRoundKyotu0.Tag = ""
        LabelRoundKyotu1.Tag = ""
        ComboKyotuRoundPos0.Tag = ""
        ComboKyotuRoundPos1.Tag = ""
        ComboKyotuRoundKind0.Tag = ""
        ComboKyotuRoundKind1.Tag = ""
        LabelRoundGenba0.Tag = ""
        LabelRoundGenba1.Tag = ""
        ComboGenbaRoundPos0.Tag = ""
        ComboGenbaRoundPos1.Tag = ""
        ComboGenbaRoundKind0.Tag = ""
        ComboGenbaRoundKind1.Tag = ""
        LabelRoundIppan0.Tag = ""
        LabelRoundIppan1.Tag = ""
        ComboIppanRoundPos0.Tag = ""
        ComboIppanRoundPos1.Tag = ""
        ComboIppanRoundKind0.Tag = ""
        ComboIppanRoundKind1.Tag = ""

        ' This check box is hidden up front and reappears only if an ExpOption row with Mdl 204
        ' exists for the template.
        CheckTotalRoundAdd0.Visible = False
        CheckTotalRoundAdd0.Tag = ""

        Dim i As Integer
        ' meExpTemp is concatenated directly as the Big key, so it is compared as a number; Mdl
        ' 15, 16, 201, 202 and 203 each switch on one rounding group, and 204 switches on the add
        ' check box.
        Dim strSQL As String = "SELECT * FROM ExpOption WHERE [Big] = " & meExpTemp & " AND ([Mdl]=15 OR [Mdl]=16 OR [Mdl] = 201 OR [Mdl] =202 OR [Mdl] =203 OR [Mdl] =204);"
        Dim dt As System.Data.DataTable
        ' A Nothing result or an empty table leaves every group unflagged.
        dt = gclsDbExp.DataTable(strSQL)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    ' Each matching row marks both copies of its group; 15 and 16 flag only the
                    ' kind combos, while 201 to 203 also flag the caption label and the position
                    ' combo. A duplicate row just repeats the same assignments.
                    Select Case ThatsNullInt(dt.Rows(i).Item("Mdl"))
                        Case 15
                            ComboTyokuRoundKind0.Visible = True
                            ComboTyokuRoundKind0.Tag = "1"
                            ComboTyokuRoundKind1.Visible = True
                            ComboTyokuRoundKind1.Tag = "1"
                        Case 16
                            ComboTotalRoundKind0.Visible = True
                            ComboTotalRoundKind0.Tag = "1"
                            ComboTotalRoundKind1.Visible = True
                            ComboTotalRoundKind1.Tag = "1"
                        Case 201
                            LabelRoundKyotu0.Visible = True
                            LabelRoundKyotu0.Tag = "1"
                            LabelRoundKyotu1.Visible = True
                            LabelRoundKyotu1.Tag = "1"
                            ComboKyotuRoundPos0.Visible = True
                            ComboKyotuRoundPos0.Tag = "1"
                            ComboKyotuRoundPos1.Visible = True
                            ComboKyotuRoundPos1.Tag = "1"
                            ComboKyotuRoundKind0.Visible = True
                            ComboKyotuRoundKind0.Tag = "1"
                            ComboKyotuRoundKind1.Visible = True
                            ComboKyotuRoundKind1.Tag = "1"
                        Case 202
                            LabelRoundGenba0.Visible = True
                            LabelRoundGenba0.Tag = "1"
                            LabelRoundGenba1.Visible = True
                            LabelRoundGenba1.Tag = "1"
                            ComboGenbaRoundPos0.Visible = True
                            ComboGenbaRoundPos0.Tag = "1"
                            ComboGenbaRoundPos1.Visible = True
                            ComboGenbaRoundPos1.Tag = "1"
                            ComboGenbaRoundKind0.Visible = True
                            ComboGenbaRoundKind0.Tag = "1"
                            ComboGenbaRoundKind1.Visible = True
                            ComboGenbaRoundKind1.Tag = "1"
                        Case 203
                            LabelRoundIppan0.Visible = True
                            LabelRoundIppan0.Tag = "1"
                            LabelRoundIppan1.Visible = True
                            LabelRoundIppan1.Tag = "1"
                            ComboIppanRoundPos0.Visible = True
                            ComboIppanRoundPos0.Tag = "1"
                            ComboIppanRoundPos1.Visible = True
                            ComboIppanRoundPos1.Tag = "1"
                            ComboIppanRoundKind0.Visible = True
                            ComboIppanRoundKind0.Tag = "1"
                            ComboIppanRoundKind1.Visible = True
                            ComboIppanRoundKind1.Tag = "1"
                        Case 204

                            CheckTotalRoundAdd0.Visible = True
                            CheckTotalRoundAdd0.Tag = "1"
                    End Select
                Next i
            End If
        End If

        ' Exp_Marume is not filtered by Big, so the lists are filled for every group, visible or
        ' not; ORDER BY ID fixes the order in which choices are added and therefore which entries
        ' the default indexes below pick. Within a row, Sml chooses the role: -2 sets the frame
        ' caption, -1 sets the label caption plus up to three kind choices, 1 adds one position
        ' choice, and other Sml values are ignored.
        strSQL = "SELECT * FROM Exp_Marume WHERE [Mdl]=15 OR [Mdl]=16 OR [Mdl]=201 OR [Mdl]=202 OR [Mdl]=203 ORDER BY [ID];"
        dt = gclsDbExp.DataTable(strSQL)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    Select Case ThatsNullNum(dt.Rows(i).Item("Mdl"), 0)
                        Case 15
                            Select Case ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                                ' Both Mdl 15 and Mdl 16 write the GroupRound0/1 captions, so
                                ' whichever -2 row comes later by ID decides the text.
                                Case -2
                                    GroupRound0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    GroupRound1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                Case -1
                                    LabelRoundTyoku0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    LabelRoundTyoku1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    ' Kind choices come from columns LclStr1 to LclStr3 of the Sml
                                    ' -1 row, and columns whose ThatsNull text is empty are
                                    ' skipped; a row with only LclStr1 and LclStr2 filled gives a
                                    ' two-item list.
                                    For k As Integer = 1 To 3
                                        If ThatsNull(dt.Rows(i).Item("LclStr" & k)).Length > 0 Then
                                            ComboTyokuRoundKind0.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                            ComboTyokuRoundKind1.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                        End If
                                    Next k
                                ' Each Sml 1 row adds exactly one position choice, so the number
                                ' of such rows decides how many positions the combo offers.
                                Case 1
                                    ComboTyokuRoundPos0.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                                    ComboTyokuRoundPos1.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                            End Select
                        Case 16
                            Select Case ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                                Case -2
                                    GroupRound0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    GroupRound1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                Case -1
                                    LabelRoundTotal0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    LabelRoundTotal1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    For k As Integer = 1 To 3
                                        If ThatsNull(dt.Rows(i).Item("LclStr" & k)).Length > 0 Then
                                            ComboTotalRoundKind0.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                            ComboTotalRoundKind1.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                        End If
                                    Next k
                                Case 1
                                    ComboTotalRoundPos0.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                                    ComboTotalRoundPos1.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                            End Select
                        Case 201
                            Select Case ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                                Case -1
                                    LabelRoundKyotu0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    LabelRoundKyotu1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    For k As Integer = 1 To 3
                                        If ThatsNull(dt.Rows(i).Item("LclStr" & k)).Length > 0 Then
                                            ComboKyotuRoundKind0.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                            ComboKyotuRoundKind1.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                        End If
                                    Next k
                                Case 1
                                    ComboKyotuRoundPos0.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                                    ComboKyotuRoundPos1.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                            End Select
                        Case 202
                            Select Case ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                                Case -1
                                    LabelRoundGenba0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    LabelRoundGenba1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    For k As Integer = 1 To 3
                                        If ThatsNull(dt.Rows(i).Item("LclStr" & k)).Length > 0 Then
                                            ComboGenbaRoundKind0.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                            ComboGenbaRoundKind1.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                        End If
                                    Next k
                                Case 1
                                    ComboGenbaRoundPos0.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                                    ComboGenbaRoundPos1.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                            End Select
                        Case 203
                            Select Case ThatsNullNum(dt.Rows(i).Item("Sml"), 0)
                                Case -1
                                    LabelRoundIppan0.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    LabelRoundIppan1.Text = ThatsNull(dt.Rows(i).Item("Value"))
                                    For k As Integer = 1 To 3
                                        If ThatsNull(dt.Rows(i).Item("LclStr" & k)).Length > 0 Then
                                            ComboIppanRoundKind0.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                            ComboIppanRoundKind1.Items.Add(dt.Rows(i).Item("LclStr" & k))
                                        End If
                                    Next k
                                Case 1
                                    ComboIppanRoundPos0.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                                    ComboIppanRoundPos1.Items.Add(ThatsNull(dt.Rows(i).Item("Value")))
                            End Select
                    End Select
                Next
            End If
        End If

        ' The direct-cost position combos default to their first entry, while every other group
        ' defaults to the fourth entry, index 3.
        If ComboTyokuRoundPos0.Items.Count > 0 Then
            ComboTyokuRoundPos0.SelectedIndex = 0
        End If
        If ComboTyokuRoundPos1.Items.Count > 0 Then
            ComboTyokuRoundPos1.SelectedIndex = 0
        End If

        ' Index 3 needs at least four position rows; with one to three items the assignment throws
        ' and On Error GoTo jumps to the handler, so every later default, including all kind
        ' combos, stays unselected. For example, three Mdl 16 Sml 1 rows stop the method here.
        If ComboTotalRoundPos0.Items.Count > 0 Then
            ComboTotalRoundPos0.SelectedIndex = 3
        End If
        If ComboTotalRoundPos1.Items.Count > 0 Then
            ComboTotalRoundPos1.SelectedIndex = 3
        End If

        If ComboKyotuRoundPos0.Items.Count > 0 Then
            ComboKyotuRoundPos0.SelectedIndex = 3
        End If
        If ComboKyotuRoundPos1.Items.Count > 0 Then
            ComboKyotuRoundPos1.SelectedIndex = 3
        End If

        If ComboGenbaRoundPos0.Items.Count > 0 Then
            ComboGenbaRoundPos0.SelectedIndex = 3
        End If
        If ComboGenbaRoundPos1.Items.Count > 0 Then
            ComboGenbaRoundPos1.SelectedIndex = 3
        End If

        If ComboIppanRoundPos0.Items.Count > 0 Then
            ComboIppanRoundPos0.SelectedIndex = 3
        End If
        If ComboIppanRoundPos1.Items.Count > 0 Then
            ComboIppanRoundPos1.SelectedIndex = 3
        End If

        ' Kind combos start on their first choice, which is the first non-empty LclStr column of
        ' the lowest-ID Sml -1 row for that group.
        If ComboTyokuRoundKind0.Items.Count > 0 Then
            ComboTyokuRoundKind0.SelectedIndex = 0
        End If
        If ComboTyokuRoundKind1.Items.Count > 0 Then
            ComboTyokuRoundKind1.SelectedIndex = 0
        End If

        If ComboTotalRoundKind0.Items.Count > 0 Then
            ComboTotalRoundKind0.SelectedIndex = 0
        End If
        If ComboTotalRoundKind1.Items.Count > 0 Then
            ComboTotalRoundKind1.SelectedIndex = 0
        End If

        If ComboKyotuRoundKind0.Items.Count > 0 Then
            ComboKyotuRoundKind0.SelectedIndex = 0
        End If
        If ComboKyotuRoundKind1.Items.Count > 0 Then
            ComboKyotuRoundKind1.SelectedIndex = 0
        End If

        If ComboGenbaRoundKind0.Items.Count > 0 Then
            ComboGenbaRoundKind0.SelectedIndex = 0
        End If
        If ComboGenbaRoundKind1.Items.Count > 0 Then
            ComboGenbaRoundKind1.SelectedIndex = 0
        End If

        If ComboIppanRoundKind0.Items.Count > 0 Then
            ComboIppanRoundKind0.SelectedIndex = 0
        End If
        If ComboIppanRoundKind1.Items.Count > 0 Then
            ComboIppanRoundKind1.SelectedIndex = 0
        End If

' Reached both by falling through and after an error; clearing Err leaves no error pending when
' the method returns.
ErrorHandler:
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

#End Region

#Region "リサイズ系"


	''' <summary>
	''' メインフォームのリサイズ
	''' </summary>
	Private Sub ResizeMain()
        ' On Error Resume Next lets the later steps run even if a template-specific layout fails
        ' part way, so sizing and positioning still happen.
        On Error Resume Next

        ' Exactly one layout routine runs per listed template; eKokudoUnit and eUserUnit share
        ' ResizeUnitPrice, and the five user templates share ResizeUser. A value not listed runs
        ' none of them.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eMinkan
                ResizeMinkan()
            Case GEnumExpCalcMode.eKenchiku
                ReSizeKenchiku()
            Case GEnumExpCalcMode.eDenryoku
                ResizeDenryoku()
            Case GEnumExpCalcMode.eKokudo
                ResizeKokudo()
            Case GEnumExpCalcMode.eTotikairyo
                ResizeTotikairyo()
            Case GEnumExpCalcMode.eRindou
                ResizeRindou()
            Case GEnumExpCalcMode.eNexco
                ResizeNexco()
            Case GEnumExpCalcMode.eTosi
                ResizeTosi()
            Case GEnumExpCalcMode.eKouwan
                ResizeKouwan()
            Case GEnumExpCalcMode.eOkugai
                ResizeOkugai()
            Case GEnumExpCalcMode.eSuidou
                ResizeSuidou()
            Case GEnumExpCalcMode.eSuidouSai
                ResizeSuidouSai()
            Case Is = GEnumExpCalcMode.eJyosen
                ResizeJyosen()
            Case GEnumExpCalcMode.eKokudoUnit, GEnumExpCalcMode.eUserUnit
                ResizeUnitPrice()
            Case GEnumExpCalcMode.eUserPublic
                ResizeUser2016()
            Case GEnumExpCalcMode.eUser2017
                ResizeUser2017()
            Case GEnumExpCalcMode.eUser0, GEnumExpCalcMode.eUser1, GEnumExpCalcMode.eUser2, GEnumExpCalcMode.eUser3, GEnumExpCalcMode.eUser4
                ResizeUser()
        End Select

        ' The templates listed here get nothing more; every other template, including any value
        ' with no case above, gets the common frame layout and then the GroupRitu1/GroupRound1
        ' placement.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eMinkan, _
                GEnumExpCalcMode.eKenchiku, _
                GEnumExpCalcMode.eUser0, _
                GEnumExpCalcMode.eUser1, _
                GEnumExpCalcMode.eUser2, _
                GEnumExpCalcMode.eUser3, _
                GEnumExpCalcMode.eUser4, _
                GEnumExpCalcMode.eDenryoku, _
                GEnumExpCalcMode.eSuidouSai, _
                GEnumExpCalcMode.eOkugai

            Case Else

                ResizeMainOther()
                ResizeJikkou()

        End Select

        ' SetBoundsCenter is called only after the size is settled, and it is skipped entirely
        ' when mbHideMode is True.
        If mbHideMode = False Then
            SetBoundsCenter(Me)
        End If

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

	''' <summary>
	''' 各画面推定以外のフォームや部品のリサイズ
	''' </summary>
	Private Sub ResizeMainOther()
        ' Lays out the common frame: TabMain tall enough for its content, the action buttons in a
        ' column to its right, option check boxes stacked below it, TextToolTip filling the space
        ' beside them, and finally the form sized around all of it.
        On Error Resume Next

        Dim r As Rectangle

        '全てを包むタブコントロールの設定
        r.Y = 3
        r.X = 3
        r.Width = TabMain.Width
        ' Tab height is the bottom of ButtonTouki plus a 10 px margin plus TabMainPage0.Top, the
        ' page's offset inside the tab; e.g. Top 400, Height 25 and page top 22 give 457. The
        ' current tab width is kept.
        r.Height = ButtonTouki.Top + ButtonTouki.Height + 10 + TabMainPage0.Top
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            ' When CheckHisaiRoumu is flagged "1" and its bottom is lower than ButtonTouki's, the
            ' tab height is taken from the check box instead.
            If r.Height < CheckHisaiRoumu.Top + CheckHisaiRoumu.Height + 10 + TabMainPage0.Top Then
                r.Height = CheckHisaiRoumu.Top + CheckHisaiRoumu.Height + 10 + TabMainPage0.Top
            End If
        End If

        TabMain.SetBounds(r.Left, r.Top, r.Width, r.Height)

        'ボタン達の移動
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ' ButtonOK and these three buttons share the same Left, 10 px right of the tab, so they
        ' line up in one column.
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Left = TabMain.Left + TabMain.Width + 10

        '画像を挿入するかのチェック
        r.Y = TabMain.Top + TabMain.Height + 6
        ' Check boxes stack 6 px below the tab, each next one 3 px under the previous;
        ' CheckImageUp takes a row only when its Tag is "1". BoundsSpecified X Or Y moves them
        ' without resizing, so the zero width and height passed are ignored.
        r.X = 6
        If ThatsNull(CheckImageUp.Tag) = "1" Then
            CheckImageUp.SetBounds(r.Left, r.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            r.Y = CheckImageUp.Top + CheckImageUp.Height + 3
        End If

        CheckTax.SetBounds(r.Left, r.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        r.Y = CheckTax.Top + CheckTax.Height + 3

        ' This interim height from gnTitleHeight and the check box bottom sets
        ' ClientRectangle.Height, which the TextToolTip sizing below reads before the final height
        ' is computed.
        Height = gnTitleHeight + r.Top
        Dim t As Integer
        Dim i As Integer
        For i = 0 To GridOther.Rows.Count - 1
            If GridOther.Rows(i).Visible = True Then t = t + GridOther.Rows(i).HeightDisplay
        Next i

        '補正用部品達を表示するかの判断
        r.X = 0
        ' r.X becomes the rightmost right edge plus 3 px among the flagged check boxes, so
        ' TextToolTip starts clear of all of them; with none flagged it starts at the client's
        ' left edge.
        If ThatsNullNum(CheckImageUp.Tag, 0) = 1 Then
            If r.Left < CheckImageUp.Left + CheckImageUp.Width + 3 Then
                r.X = CheckImageUp.Left + CheckImageUp.Width + 3
            End If
        End If
        If ThatsNullNum(CheckExpDisp.Tag, 0) = 1 Then
            If r.Left < CheckExpDisp.Left + CheckExpDisp.Width + 3 Then
                r.X = CheckExpDisp.Left + CheckExpDisp.Width + 3
            End If
        End If
        If ThatsNullNum(CheckTax.Tag, 0) = 1 Then
            If r.Left < CheckTax.Left + CheckTax.Width + 3 Then
                r.X = CheckTax.Left + CheckTax.Width + 3
            End If
        End If

        r.Y = TabMain.Top + TabMain.Height + 3
        ' TextToolTip spans from 3 px under the tab to 3 px short of the client's right and bottom
        ' edges; negative sizes are clamped to 0 so SetBounds never gets a negative width or
        ' height.
        r.Width = ClientRectangle.Width - r.Left - 3
        r.Height = ClientRectangle.Height - r.Top - 3
        If r.Width < 0 Then r.Width = 0
        If r.Height < 0 Then r.Height = 0

        TextToolTip.SetBounds(r.Left, r.Top, r.Width, r.Height)
        ' The lower of CheckTax's bottom and TextToolTip's bottom becomes the content bottom used
        ' to size the form.
        If CheckTax.Top + CheckTax.Height > TextToolTip.Top + TextToolTip.Height Then
            r.Y = CheckTax.Top + CheckTax.Height
        Else
            r.Y = TextToolTip.Top + TextToolTip.Height
        End If

        '画面サイズの整形
        Height = r.Top + Height - ClientRectangle.Height + 5
        ' Height minus ClientRectangle.Height is the border and title thickness, so the line above
        ' makes the client area end 5 px below the content bottom, and this line makes it end 10
        ' px right of ButtonOK; e.g. a ButtonOK right edge of 600 with 16 px of borders gives
        ' Width 626.
        Width = ButtonOK.Left + ButtonOK.Width + Width - ClientRectangle.Width + 10

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

	''' <summary>
	''' 一般
	''' </summary>
	Private Sub ResizeJikkou()
        ' Places GroupRitu1 at (10, 8) with a fixed width of 243 and a height that fits every grid
        ' row, then puts GroupRound1 16 px below it at the same width.
        On Error Resume Next

        Dim r As Rectangle

        r.X = 10
        r.Y = 8
        r.Width = 243
        ' The height assumes every row is as tall as row 0: 10 rows of 20 px give 200, plus 23 for
        ' the frame, 223.
        r.Height = GridRitu1.Rows(0).HeightDisplay * GridRitu1.Rows.Count + 23
        GroupRitu1.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupRitu1, GridRitu1, True)
        With GridRitu1
            SetGridAllColWidth(.Cols, 0)
            ' Name gets the grid's client width minus 66 px, leaving that space for the remaining
            ' columns, and Per is set to 1 px so it takes almost no room.
            .Cols("Name").Width = .ClientSize.Width - 66
            .Cols("Per").Width = 1
        End With

        r.X = GroupRitu1.Left
        r.Y = GroupRitu1.Top + GroupRitu1.Height + 16
        r.Width = 243
        ' GroupRound1 copies GroupRound0's height so both rounding frames match, and it shares
        ' GroupRitu1's left edge.
        r.Height = GroupRound0.Height
        GroupRound1.SetBounds(r.X, r.Y, r.Width, r.Height)
        ' ResizeGroupRoundObject(1) is called only after GroupRound1 has its final bounds.
        ResizeGroupRoundObject(1)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub
#End Region

End Class
