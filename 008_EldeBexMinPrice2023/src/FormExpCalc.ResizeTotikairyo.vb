' Lays out the unit-price tab of the expense form by giving group boxes, grids, checkboxes, combos
' and buttons fixed pixel sizes, each placed relative to controls set before it. ResizeTotikairyo
' and ResizeRindou query the Expenses table for the current meExpTemp key. They store the chosen
' layout in mnPlaceHoseiType and then call the 2020, 2017 or ResizeKokudoOld layout.
' ResizeUnitPrice and the two dated layouts place the right-hand groups top to bottom, then reset
' the work-type group's height so its bottom meets the rounding group's bottom. Each procedure
' runs under On Error Resume Next and clears Err before returning.
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 単価選択グループの調整
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResizeUnitPrice()

        ' A failing statement is skipped and execution continues with the next one, so one bad
        ' control call does not stop the rest of the layout.
        On Error Resume Next

        ' Rectangle is a structure, so MyRect starts at all zeros and is reused as scratch space;
        ' only fields set just before each SetBounds matter.
        Dim MyRect As System.Drawing.Rectangle

        '工種グループ
        MyRect.X = 10
        MyRect.Y = 8
        ' This height is provisional and is replaced once the rounding group's bottom edge is
        ' known.
        MyRect.Height = 406
        MyRect.Width = 226
        GroupKousyu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)

        '前払グループ
        MyRect.X = GroupKousyu.Left + GroupKousyu.Width + 10
        MyRect.Y = GroupKousyu.Top
        ' The width fills the rest of the page minus a 10 px margin: with the work-type group at
        ' X=10 and 226 wide, X is 246, and a 700 px page gives 444.
        MyRect.Width = TabMainPage0.Width - MyRect.X - 10
        MyRect.Height = 113
        GroupMaebarai.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ' Called after SetBounds, so the group it receives already has its new bounds.
        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        '契約グループ
        MyRect.X = GroupMaebarai.Left
        ' Stacks under the prepayment group with a 10 px gap; the chain continues down to the
        ' rounding group.
        MyRect.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        MyRect.Width = GroupMaebarai.Width
        MyRect.Height = 80
        GroupKeiyaku.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)

        '契約編集ボタンを非表示にする
        ButtonKeiyaku.Visible = False

        '丸め方法オプションボタングループ
        MyRect.X = GroupKeiyaku.Left
        MyRect.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        MyRect.Width = GroupKeiyaku.Width
        MyRect.Height = 73
        GroupRound0.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ' Runs only after GroupRound0 has its final bounds.
        ResizeGroupRoundObject(0)

        '工種グループ(再調整)
        MyRect.X = 10
        MyRect.Y = 8
        ' Makes the work-type group end where the rounding group ends: a rounding group at Top
        ' 300, 73 high, gives 300 + 73 - 8 = 365. This must follow the rounding group's placement.
        MyRect.Height = GroupRound0.Top + GroupRound0.Height - MyRect.Y
        MyRect.Width = GroupKousyu.Width
        GroupKousyu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        '左下ボタン
        MyRect.X = GroupKousyu.Left
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        MyRect.Width = GroupKousyu.Width
        MyRect.Height = 16

        '単価決定
        MyRect.Width = 96
        ' Right-aligns the 96 px button with the rounding group's right edge, 10 px below it.
        MyRect.X = GroupRound0.Left + GroupRound0.Width - MyRect.Width
        MyRect.Height = 23
        MyRect.Y = GroupRound0.Top + GroupRound0.Height + 10
        ButtonTouki.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)

        'その他グリッドを非表示
        GridOther.Visible = False

        ' Clears any error left by skipped statements so Err is not carried back to the caller.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 土地改良
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResizeTotikairyo()

        On Error Resume Next

        ' Only the land-improvement mode probes the table; every other mode gets the older layout.
        If meExpTemp = mdlMe.GEnumExpCalcMode.eTotikairyo Then
            ' The 2020 layout wins if at least one row exists at Mdl=4, Sml=7 for this Big key,
            ' which is built from meExpTemp through ThatsNullNum.
            If gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Mdl) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0D).ToString & " AND Mdl=4 AND Sml=7") > 0 Then
                ' mnPlaceHoseiType is set before the layout call and records which variant was
                ' chosen (2020, 2017 or 0).
                mnPlaceHoseiType = 2020
                Call ResizeTotikairyo2020()
            ElseIf gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0D).ToString & " AND Mdl=5 AND Sml=-1") = "補正係数" Then
                mnPlaceHoseiType = 2017
                Call ResizeTotikairyo2017()
            Else
                ' Neither marker found, so the type is 0 and the older layout is used.
                mnPlaceHoseiType = 0
                Call ResizeKokudoOld()
            End If
        Else
            Call ResizeKokudoOld()
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ResizeTotikairyo2020()

        On Error Resume Next

        Dim MyRect As System.Drawing.Rectangle

        ' Widening the tab first lets the OK, Cancel and Refresh buttons sit 10 px past its new
        ' right edge.
        TabMain.Width += 30
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10               'OKボタンを移動
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10           'Cancelボタンを移動
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10          'Refreshボタンを移動
        ' Shifted by the same 30 px, relative to where it already is.
        ButtonHosei.Left += 30                                          '一括補正ボタンを移動

        '工種選択グループ
        MyRect.X = 10
        MyRect.Y = 8
        ' Provisional height again, reset after the rounding group is placed.
        MyRect.Height = 410
        MyRect.Width = 180
        GroupKousyu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)

        '場所グループ
        MyRect.X = GroupKousyu.Left + GroupKousyu.Width + 10
        MyRect.Y = GroupKousyu.Top
        MyRect.Width = 180
        MyRect.Height = 225
        GroupBasyo.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupBasyo, GridBasyo, True)
        ' Optional controls are placed only when their Tag string is "1"; the same gate is used
        ' for each optional control below.
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ' Placed over row 0 of the location grid, 80 px right of column 0's left edge (this
            ' group is only 180 px wide). It is centred vertically in that row and stretched to
            ' 10 px short of the group's right edge.
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 80, GridBasyo.Top + (GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height) / 2, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 80) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If

        '前払グループ
        MyRect.X = GroupBasyo.Left + GroupBasyo.Width + 10
        MyRect.Y = GroupBasyo.Top
        MyRect.Width = 150
        MyRect.Height = 110
        GroupMaebarai.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        '契約グループ
        MyRect.X = GroupMaebarai.Left
        MyRect.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        MyRect.Width = GroupMaebarai.Width
        MyRect.Height = 60
        GroupKeiyaku.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)

        '契約編集ボタンを非表示にする
        ButtonKeiyaku.Visible = False

        '任意項目グループ
        MyRect.X = GroupKeiyaku.Left
        MyRect.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        MyRect.Width = GroupKeiyaku.Width
        MyRect.Height = 60
        GroupAnything.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupAnything, GridAnything, True)

        '丸め方法オプションボタングループ
        MyRect.X = GroupBasyo.Left
        ' Example: work-type at X=10, width 180, puts location at X=200 and prepayment at X=390.
        ' The rounding group then starts at X=200, Y=268 (8+110+10+60+10+60+10) and its 285 px
        ' ends at 485, inside the third column's right edge of 540.
        MyRect.Y = GroupAnything.Top + GroupAnything.Height + 10
        MyRect.Width = 285
        MyRect.Height = 73
        GroupRound0.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGroupRoundObject(0)

        '工種グループ(再調整)
        MyRect.X = 10
        MyRect.Y = 8
        ' With the example values the work-type group becomes 268 + 73 - 8 = 333 high.
        MyRect.Height = GroupRound0.Top + GroupRound0.Height - MyRect.Y
        MyRect.Width = GroupKousyu.Width
        GroupKousyu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        '左下ボタン
        MyRect.Width = 96
        ' Aligns the button's right edge with the prepayment group's right edge, 540 - 96 = 444 in
        ' the example, just below the work-type group.
        MyRect.X = GroupMaebarai.Left + GroupMaebarai.Width - MyRect.Width      '単価決定ボタンのLeft
        MyRect.Height = 30
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        ButtonTouki.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)

        MyRect.X = GroupKousyu.Left
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        ' Half the gap from the work-type group's left to the button, (444 - 10) / 2 = 217 in the
        ' example. Checkbox rows take this width, and the quotient is converted back to Integer on
        ' assignment.
        MyRect.Width = (ButtonTouki.Left - GroupKousyu.Left) / 2                '工種グループと単価決定ボタンの間の割る２
        MyRect.Height = 16

        '補正-休日
        If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
            ' Only X and Y are applied, so the checkbox keeps its own size.
            CheckHoseiHoliday.SetBounds(MyRect.X, MyRect.Y, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            ' Each placed row moves the next one down by 20 px (16 high plus a 4 px gap).
            MyRect.Y = MyRect.Y + MyRect.Height + 4
        End If
        If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
            If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
                ' The checkbox drops 1 px and the combos go 3 px to its right, their bottoms
                ' aligned with its bottom.
                CheckHoseiHoliday.Top += 1
                ' When the type combo is shown it comes first at 120 px, then the holiday combo at
                ' 85 px; both use the holiday combo's height.
                ComboHoseiHolidayType.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 120, ComboHoseiHoliday.Height)
                ComboHoseiHoliday.SetBounds(ComboHoseiHolidayType.Left + ComboHoseiHolidayType.Width + 3, ComboHoseiHolidayType.Top, 85, ComboHoseiHoliday.Height)
            Else
                CheckHoseiHoliday.Top += 1
                ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
            End If
        End If
        '補正-ICT
        If ThatsNull(CheckHoseiIct.Tag) = "1" Then
            ' The ICT row gets 2 px of extra space above it.
            MyRect.Y += 2
            CheckHoseiIct.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
            MyRect.Y = MyRect.Y + MyRect.Height + 4
        End If
        '被災労務の単価を公示
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
            MyRect.Y = MyRect.Y + MyRect.Height + 4
        End If
        '被災地区としての単価を公示
        If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
            ' The district combo follows CheckHisaiRoumu: 3 px to its right, 150 px wide,
            ' bottom-aligned after a 1 px nudge.
            CheckHisaiRoumu.Top += 1
            ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
        End If
        'その他グリッドを非表示
        GridOther.Visible = False
        '道路維持管理作業
        MyRect.X = GroupKousyu.Left
        ' Offsetting by half the height difference centres the label vertically against the combo
        ' placed at the row's Y.
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + ((ComboDouroIji.Height - LabelDouroIji.Height) / 2)
        ' For a Rectangle, Left and Top return X and Y, so these are the values just set.
        LabelDouroIji.SetBounds(MyRect.Left, MyRect.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        MyRect.X = LabelDouroIji.Left + LabelDouroIji.Width + 6
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        ' The combo stretches from just past the label to the location group's right edge.
        MyRect.Width = GroupBasyo.Left + GroupBasyo.Width - MyRect.Left
        ' Height is not in the specified bounds, so the combo keeps its own height.
        ComboDouroIji.SetBounds(MyRect.Left, MyRect.Top, MyRect.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        '最後にタブコントロールを調整
        TabMain.Width = GroupMaebarai.Left + GroupMaebarai.Width + 10

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub ResizeTotikairyo2017()
        '2017対応

        On Error Resume Next

        Dim MyRect As System.Drawing.Rectangle

        TabMain.Width += 30
        ' Unlike the 2020 layout, the page is widened too, because the location group's width is
        ' taken from the page width.
        TabMainPage0.Width += 30
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10               'OKボタンを移動
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10           'Cancelボタンを移動
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10          'Refreshボタンを移動
        ButtonHosei.Left += 30                                          '一括補正ボタンを移動

        '工種選択グループ
        MyRect.X = 10
        MyRect.Y = 8
        MyRect.Height = 410
        MyRect.Width = 220
        GroupKousyu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)

        '場所グループ
        MyRect.X = GroupKousyu.Left + GroupKousyu.Width + 10
        MyRect.Y = GroupKousyu.Top
        ' The location group spans the rest of the page, so the groups below take their width from
        ' it.
        MyRect.Width = TabMainPage0.Width - MyRect.X - 10
        MyRect.Height = 110
        GroupBasyo.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupBasyo, GridBasyo, True)
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ' Same placement as the 2020 layout but 165 px into row 0, matching this wider
            ' location group.
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 165, GridBasyo.Top + (GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height) / 2, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 165) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If

        '前払グループ
        MyRect.X = GroupBasyo.Left
        MyRect.Y = GroupBasyo.Top + GroupBasyo.Height + 10
        MyRect.Width = GroupBasyo.Width
        MyRect.Height = 110
        GroupMaebarai.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        '契約グループ
        MyRect.X = GroupMaebarai.Left
        MyRect.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        ' Half the prepayment width, converted back to Integer: a 445 px group gives 222.5, stored
        ' as 222.
        MyRect.Width = GroupMaebarai.Width / 2
        MyRect.Height = 60
        GroupKeiyaku.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)

        '契約編集ボタンを非表示にする
        ButtonKeiyaku.Visible = False

        '任意項目グループ
        MyRect.X = GroupKeiyaku.Left + GroupKeiyaku.Width + 10
        MyRect.Y = GroupKeiyaku.Top
        ' The optional-item group takes the rest of that row: 445 - 10 - 222 = 213 in that
        ' example.
        MyRect.Width = GroupMaebarai.Width - 10 - GroupKeiyaku.Width
        MyRect.Height = 60
        GroupAnything.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupAnything, GridAnything, True)

        '丸め方法オプションボタングループ
        MyRect.X = GroupKeiyaku.Left
        MyRect.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        MyRect.Width = GroupMaebarai.Width
        MyRect.Height = 73
        GroupRound0.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGroupRoundObject(0)

        '工種グループ(再調整)
        MyRect.X = 10
        MyRect.Y = 8
        MyRect.Height = GroupRound0.Top + GroupRound0.Height - MyRect.Y
        MyRect.Width = GroupKousyu.Width
        GroupKousyu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        '左下ボタン
        MyRect.Width = 96
        ' Here the button hangs 10 px under the rounding group's right edge rather than under the
        ' work-type group.
        MyRect.X = GroupRound0.Left + GroupRound0.Width - MyRect.Width      '単価決定ボタンのLeft
        MyRect.Height = 30
        MyRect.Y = GroupRound0.Top + GroupRound0.Height + 10
        ButtonTouki.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)

        MyRect.X = GroupKousyu.Left
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        MyRect.Width = (ButtonTouki.Left - GroupKousyu.Left) / 2                '工種グループと単価決定ボタンの間の割る２
        MyRect.Height = 16

        '補正-砂防
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            ' Rows here advance by 19 px (16 high plus a 3 px gap).
            CheckHoseiSabou.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
            MyRect.Y = MyRect.Y + MyRect.Height + 3
        End If
        '被災労務の単価を公示
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
            MyRect.Y = MyRect.Y + MyRect.Height + 3
        End If
        '被災地区としての単価を公示
        If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
            CheckHisaiRoumu.Top += 1
            ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
        End If

        '機器間接の単価を告示
        MyRect.X = GroupKousyu.Left + MyRect.Width
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
            CheckKikiKansetu.SetBounds(MyRect.X, MyRect.Y, MyRect.Width, MyRect.Height)
            MyRect.Y = MyRect.Y + MyRect.Height + 2
            ' A fixed 120 by 21 button is indented 16 px under the checkbox, 2 px below it.
            ButtonKikiKansetu.SetBounds(MyRect.X + 16, MyRect.Y, 120, 21)
        End If

        'その他グリッドを非表示
        GridOther.Visible = False

        '道路維持管理作業
        MyRect.X = GroupKousyu.Left
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + ((ComboDouroIji.Height - LabelDouroIji.Height) / 2)
        LabelDouroIji.SetBounds(MyRect.Left, MyRect.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        MyRect.X = LabelDouroIji.Left + LabelDouroIji.Width + 6
        MyRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        MyRect.Width = GroupBasyo.Left + GroupBasyo.Width - MyRect.Left
        ComboDouroIji.SetBounds(MyRect.Left, MyRect.Top, MyRect.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub ResizeRindou()

        On Error Resume Next

        ' The 2020 layout is chosen when a row exists at Mdl=27, Sml=-1 and its Field1 is empty.
        ' This test runs before the 2017 marker test, and unlike the land-improvement branch it is
        ' not limited to one mode.
        If gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Mdl) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0D).ToString & " AND Mdl=27 AND Sml=-1 AND (Field1 Is Null OR Field1='')") > 0 Then		'林道維持基本単価2020
            ' Same type values as the land-improvement branch, so code reading mnPlaceHoseiType
            ' sees 2020, 2017 or 0 either way.
            mnPlaceHoseiType = 2020
            Call ReSizeRindou2020()
        ElseIf gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0D).ToString & " AND Mdl=5 AND Sml=-1") = "補正係数" Then
            mnPlaceHoseiType = 2017
            Call ReSizeRindou2017()
        Else
            ' No marker matched, so type 0 and the older layout apply.
            mnPlaceHoseiType = 0
            Call ResizeKokudoOld()
        End If

        ' Clears any error from the queries or layout calls before returning.
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub


End Class
