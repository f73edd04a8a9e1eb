' Lays out the group boxes and controls on the form's main tab page in three alternative
' arrangements, using fixed pixel sizes and chaining each later position off the edges of controls
' already placed. Each method follows the same pass. GroupKousyu first gets a provisional height
' so the groups to its right can read its edges. The other groups are then stacked down to
' GroupRound0, and GroupKousyu is re-bounded so its bottom matches GroupRound0's. Checkboxes and
' combos below the groups are mostly placed only when their Tag reads "1", stacked through one
' shared scratch rectangle, and ButtonKeiyaku is shown only when a count query on Expenses for the
' current meExpTemp returns more than zero.
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------
    ' Procedure : ResizeKokudo2019
    ' Date      : 2019/01/22
    ' Purpose   : 国土帳票のサイズ変更
    '---------------------------------------------------------------------------------------
    Private Sub ResizeKokudo2019()
        ' Any statement that throws is skipped and the next one runs, so a failing step leaves
        ' that control at its previous bounds while the rest of the layout still completes.
        On Error Resume Next

        ' One scratch rectangle is reused by every block; a block overwrites only the fields it
        ' sets, so leftover X, Y, Width or Height values carry into later blocks.
        Dim oRect As Rectangle

        '[支障工] -----------------------------------------
        With oRect
            ' The 410px height is provisional: it only lets the groups to the right read
            ' GroupKousyu's Left, Width and Top, and is replaced once GroupRound0's bottom is
            ' known.
            .X = 10
            .Y = 8
            .Height = 410
            .Width = 180
        End With
        GroupKousyu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)

        '[場所] -------------------------------------------
        With oRect
            ' Columns run left to right with 10px gaps: GroupKousyu spans 10 to 190, so GroupBasyo
            ' starts at X=200 and ends at 370.
            .X = GroupKousyu.Left + GroupKousyu.Width + 10
            .Y = GroupKousyu.Top
            .Width = 170
            .Height = 180
        End With
        GroupBasyo.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ' The combo placement below reads GridBasyo's Left, Top, column 0 and row 0, so it has to
        ' follow this call.
        ResizeGrid(GroupBasyo, GridBasyo, True)
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ' The combo sits over row 0 of GridBasyo, 80px right of column 0 (this group is only
            ' 170px wide), centred on the row's height, and stretches to 10px short of the group's
            ' right edge.
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 80, GridBasyo.Top + (GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height) / 2, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 80) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If

        '[前払金等] ---------------------------------------
        With oRect
            ' A third column at X = 370 + 10 = 380; its right edge of 530 later sets TabMain's
            ' width.
            .X = GroupBasyo.Left + GroupBasyo.Width + 10
            .Y = GroupBasyo.Top
            .Width = 150
            .Height = 110
        End With
        GroupMaebarai.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        '[契約変更] ---------------------------------------
        With oRect
            .X = GroupMaebarai.Left
            ' GroupKeiyaku sits under GroupMaebarai in the same column, at Y = 8 + 110 + 10 = 128.
            .Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
            .Width = GroupMaebarai.Width
            .Height = 80
        End With
        GroupKeiyaku.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)

        'v4.5.0   契約点検ボタンの表示判定
        Dim nCount As Integer = gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND Mdl=99 AND Field5='3010'")
        ButtonKeiyaku.Visible = (nCount > 0)
        If nCount > 0 Then
            ButtonKeiyaku.Height = 21                               '高さ指定  v4.5.0
            ' The group grows by the button's 21px plus a 4px margin, e.g. 80 to 105, giving the
            ' button a strip below the area the grid was fitted to.
            GroupKeiyaku.Height = GroupKeiyaku.Height + ButtonKeiyaku.Height + 4   'ボタン1個分拡張
            ' Only Location is applied, so the button keeps its 21px height and its own width, 4px
            ' in from the group's bottom-right client corner.
            ButtonKeiyaku.SetBounds(GroupKeiyaku.ClientSize.Width - ButtonKeiyaku.Width - 4, GroupKeiyaku.ClientSize.Height - ButtonKeiyaku.Height - 4, 0, 0, BoundsSpecified.Location)   '位置指定のみ
        End If


        '[その他]  ----------------------------------------
        With oRect
            ' Back in the GroupBasyo column, below it at Y = 8 + 180 + 10 = 198.
            .X = GroupBasyo.Left
            .Y = GroupBasyo.Top + GroupBasyo.Height + 10
            .Width = GroupBasyo.Width
            .Height = 60
        End With
        GroupAnything.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupAnything, GridAnything, True)

        '[端数処理] --------------------------------------
        With oRect
            ' GroupRound0 starts at Y = 198 + 60 + 10 = 268; at 275px wide it reaches past
            ' GroupBasyo into the GroupMaebarai column.
            .X = GroupAnything.Left
            .Y = GroupAnything.Top + GroupAnything.Height + 10
            .Width = 275
            .Height = 73
        End With
        GroupRound0.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ' Called while GroupRound0 still has its 73px height; eNexco then adds 75px, e.g. 73 to
        ' 148.
        ResizeGroupRoundObject(0)
        If meExpTemp = mdlMe.GEnumExpCalcMode.eNexco Then
            GroupRound0.Height = GroupRound0.Height + 75
        End If


        '[支障工] -----------------------------------------
        With oRect
            .X = 10
            .Y = 8
            ' Makes GroupKousyu end where GroupRound0 ends: 268 + 73 - 8 = 333 tall, bottom at
            ' 341. It must come after the GroupRound0 block and before every control placed below
            ' GroupKousyu.
            .Height = GroupRound0.Top + GroupRound0.Height - .Y
            .Width = GroupKousyu.Width
        End With
        GroupKousyu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ' GridKousyu is fitted only here, once its group has its final height.
        ResizeGrid(GroupKousyu, GridKousyu, True)

        '[通期] ----------------------------------------
        With oRect
            .Width = 96
            ' Right-aligned to GroupKeiyaku: 380 + 150 - 96 = 434; Y is GroupKousyu's bottom plus
            ' 6, e.g. 347.
            .X = GroupKeiyaku.Left + GroupKeiyaku.Width - .Width
            .Height = 30
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
        End With
        ButtonTouki.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)

        '---最終行----
        With oRect
            .X = GroupKousyu.Left
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
            ' Half the span from GroupKousyu's left edge to ButtonTouki, e.g. (434 - 10) / 2 =
            ' 212; the Double from / is rounded when stored in the Integer field.
            .Width = (ButtonTouki.Left - GroupKousyu.Left) / 2 '指定の幅
            .Height = 16
        End With
        ' Checkboxes whose Tag reads "1" stack downward, 16px tall with 4px gaps, so Y advances by
        ' 20 per placed box; a box skipped here takes no slot.
        If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
            CheckHoseiHoliday.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 4
        End If
        If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
            ' The row reads checkbox, ComboHoseiHolidayType (120px), ComboHoseiHoliday (85px),
            ' each 3px apart. Both combos take ComboHoseiHoliday's height, and their bottom edges
            ' line up with the checkbox's bottom.
            If ThatsNull(ComboHoseiHolidayType.Tag) = "1" Then
                '補正係数種類に設定されている
                CheckHoseiHoliday.Top = CheckHoseiHoliday.Top + 1
                ComboHoseiHolidayType.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 120, ComboHoseiHoliday.Height)
                ComboHoseiHoliday.SetBounds(ComboHoseiHolidayType.Left + ComboHoseiHolidayType.Width + 3, ComboHoseiHolidayType.Top, 85, ComboHoseiHoliday.Height)
            Else  'フォールバック  v4.5.0
                '補正係数に設定されている
                CheckHoseiHoliday.Top = CheckHoseiHoliday.Top + 1   'オフセット追加
                ' Without the type combo, ComboHoseiHoliday takes the slot right after the
                ' checkbox, bottom-aligned the same way.
                ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
            End If
        End If
        If ThatsNull(CheckHoseiIct.Tag) = "1" Then
            CheckHoseiIct.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 4
        End If
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 4
        End If
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 4
        End If

        '被災地区     'v4.5.0 被災地区はチェック後ろに移設
        If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
            ' 3px right of CheckHisaiRoumu, 150px wide, bottom-aligned to that checkbox's current
            ' bounds.
            ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
            oRect.Y = oRect.Y + 1
        End If

        '機器観測 ----------------------------------------
        If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
            '-----------------------------------
            With oRect
                ' Moves to the GroupMaebarai column, 10px under GroupKeiyaku, which is 25px taller
                ' when ButtonKeiyaku shows; Width and Height (e.g. 212 by 16) carry over from the
                ' bottom row.
                .X = GroupKeiyaku.Left
                .Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
            End With
            CheckKikiKansetu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            '---------------ボタン-----------------
            oRect.Y = oRect.Y + oRect.Height + 2
            ' The button sits 2px below the checkbox, indented 16px, at a fixed 120 by 21.
            ButtonKikiKansetu.SetBounds(oRect.X + 16, oRect.Y, 120, 21)
        End If

        'その他欄gridotherを非表示とする
        GridOther.Visible = False

        'ETC/PU/AB欄 ---------------------------------------
        With oRect
            .X = GroupKousyu.Left
            ' Adding half the height difference centres the label on the combo's row, e.g. a 21px
            ' combo and 13px label put the label 4px down.
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
        End With
        ' Only Location is set, so the label keeps its size; its Width is read next to place the
        ' combo.
        LabelDouroIji.SetBounds(oRect.Left, oRect.Top, 0, 0, BoundsSpecified.Location)
        With oRect
            .X = LabelDouroIji.Left + LabelDouroIji.Width + 6
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
            ' The combo starts 6px right of the label and stretches to GroupBasyo's right edge
            ' (370 here); Height is left out of BoundsSpecified, so its own height stays.
            .Width = GroupBasyo.Left + GroupBasyo.Width - .Left
        End With
        ComboDouroIji.SetBounds(oRect.Left, oRect.Top, oRect.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        ' TabMain spans to the rightmost column plus 10: 380 + 150 + 10 = 540.
        TabMain.Width = GroupMaebarai.Left + GroupMaebarai.Width + 10

        ' Err.Number is nonzero only if some skipped statement failed; clearing it keeps that
        ' error from reaching code that checks Err after this call.
        If Err.Number Then Err.Clear()

    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : ResizeKokudo2017
    ' Date      : 2017/12/26
    ' Purpose   : 国土帳票のサイズ変更
    '---------------------------------------------------------------------------------------
    Private Sub ResizeKokudo2017()
        On Error Resume Next

        Dim oRect As Rectangle

        '[支障工] -----------------------------------------
        With oRect
            .X = 10
            .Y = 8
            ' Provisional again; the final height is computed from GroupRound0 further down.
            .Height = 410
            .Width = 180
        End With
        GroupKousyu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)

        '[場所] -------------------------------------------
        With oRect
            .X = GroupKousyu.Left + GroupKousyu.Width + 10
            .Y = GroupKousyu.Top
            ' Fills the tab page to a 10px right margin: with a TabMainPage0 800px wide, Width =
            ' 800 - 200 - 10 = 590, ending at 790.
            .Width = TabMainPage0.Width - .X - 10
            .Height = 110
        End With
        GroupBasyo.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupBasyo, GridBasyo, True)
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ' The combo is offset 165px from column 0 here instead of 80, still centred on row 0.
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 165, GridBasyo.Top + (GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height) / 2, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 165) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If

        '[前払金等] ---------------------------------------
        With oRect
            ' GroupMaebarai takes half of GroupBasyo's width under it: Y = 8 + 110 + 10 = 128,
            ' Width = 590 / 2 = 295.
            .X = GroupBasyo.Left
            .Y = GroupBasyo.Top + GroupBasyo.Height + 10
            'v4.5.0
            .Width = GroupBasyo.Width / 2
            .Height = 110
        End With
        GroupMaebarai.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        '[契約変更] ---------------------------------------
        With oRect
            ' First bounded wider by ButtonKeiyaku's width so ResizeGrid runs against that wider
            ' area; afterwards the group is narrowed and the grid shortened by the button width
            ' plus 4, which leaves the button a slot.
            .X = GroupMaebarai.Left + GroupMaebarai.Width + 10
            .Y = GroupMaebarai.Top
            .Width = GroupMaebarai.Width - 10 + ButtonKeiyaku.Width
            .Height = 80
        End With
        GroupKeiyaku.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
        With oRect
            ' Final bounds: X = 200 + 295 + 10 = 505 and Width = 285, so the group ends at 790,
            ' flush with GroupBasyo; Height copies GroupBasyo's 110.
            .X = GroupMaebarai.Left + GroupMaebarai.Width + 10
            .Y = GroupMaebarai.Top
            .Width = GroupMaebarai.Width - 10
            .Height = GroupBasyo.Height
        End With
        GroupKeiyaku.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        GridKeiyaku.Width = GridKeiyaku.Width - (ButtonKeiyaku.Width + 4)

        'v04.45.00
        Dim nCount As Integer = gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND Mdl=99 AND Field5='3010'")
        ButtonKeiyaku.Visible = (nCount > 0)
        ' Unlike ResizeKokudo2019, the group is not enlarged, and the button is positioned whether
        ' or not it is shown.
        ButtonKeiyaku.SetBounds(GroupKeiyaku.ClientSize.Width - ButtonKeiyaku.Width - 4, GroupKeiyaku.ClientSize.Height - ButtonKeiyaku.Height - 4, 0, 0, BoundsSpecified.Location)

        'v4.5.0   None共用
        '[その他] ----------------------------------------------
        With oRect
            ' Under GroupMaebarai in the same 295px column, at Y = 128 + 110 + 10 = 248.
            .X = GroupMaebarai.Left
            .Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
            .Width = GroupMaebarai.Width
            .Height = 60
        End With
        GroupAnything.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupAnything, GridAnything, True)
        '---------------------------------------------------------

        '[端数処理] --------------------------------------
        With oRect
            .X = GroupAnything.Left
            .Y = GroupAnything.Top + GroupAnything.Height + 10
            ' GroupRound0 spans GroupBasyo's full 590px width, at Y = 248 + 60 + 10 = 318.
            .Width = GroupBasyo.Width
            .Height = 73
        End With
        GroupRound0.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGroupRoundObject(0)
        If meExpTemp = mdlMe.GEnumExpCalcMode.eNexco Then
            GroupRound0.Height = GroupRound0.Height + 75
        End If


        '[支障工] -----------------------------------------
        With oRect
            .X = 10
            .Y = 8
            ' GroupKousyu ends with GroupRound0: 318 + 73 - 8 = 383 tall without the eNexco
            ' extension, bottom at 391.
            .Height = GroupRound0.Top + GroupRound0.Height - .Y
            .Width = GroupKousyu.Width
        End With
        GroupKousyu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        '[通期] ----------------------------------------
        With oRect
            .Width = 96
            ' Right-aligned to GroupRound0: 200 + 590 - 96 = 694. The Y reads CheckHoseiHoliday
            ' before this method moves it, and is corrected once the checkbox is placed.
            .X = GroupRound0.Left + GroupRound0.Width - .Width
            .Height = 30
            .Y = CheckHoseiHoliday.Top + CheckHoseiHoliday.Height + 3
        End With


        ButtonTouki.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)

        '---最終行----
        With oRect
            .X = GroupKousyu.Left
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
            ' e.g. (694 - 10) / 2 = 342.
            .Width = (ButtonTouki.Left - GroupKousyu.Left) / 2 '指定の幅
            .Height = 16
        End With
        ' Here the stack advances 16 + 3 = 19px per placed checkbox.
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 3
        End If
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            ' The extra pixel also carries into the next Y.
            oRect.Y = oRect.Y + 1  'オフセット追加
            CheckHisaiRoumu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 3
        End If

        '被災地区
        If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
            ' A further 1px nudge, made before the combo reads the checkbox's Top so both stay
            ' bottom-aligned.
            CheckHisaiRoumu.Top = CheckHisaiRoumu.Top + 1
            ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
        End If

        '工期延長 ---------------------------------------
        If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
            ' CheckHoseiHoliday heads a second column beside the stack: X = 10 + 342 = 352, at
            ' GroupKousyu's bottom plus 6 (397).
            oRect.X = GroupKousyu.Left + oRect.Width
            oRect.Y = GroupKousyu.Top + GroupKousyu.Height + 6
            ' ButtonTouki then drops 3px below this checkbox: 397 + 16 + 3 = 416.
            CheckHoseiHoliday.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            '--通期を下へ---
            ButtonTouki.Top = CheckHoseiHoliday.Top + CheckHoseiHoliday.Height + 3
        End If

        '工期延長係数を追加する
        If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
            ' This nudge comes after ButtonTouki was moved, so the button keeps its place relative
            ' to the un-nudged checkbox.
            CheckHoseiHoliday.Top = CheckHoseiHoliday.Top + 1
            ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
        End If

        '機器観測 ----------------------------------------
        If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
            '-----------------------------------
            With oRect
                ' Level with GroupAnything's top (248), just below GroupKeiyaku's bottom at 238;
                ' its size is what oRect last held (342 by 16 here).
                .X = GroupKeiyaku.Left
                .Y = GroupAnything.Top
            End With
            CheckKikiKansetu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            '---------------ボタン-----------------
            oRect.Y = oRect.Y + oRect.Height + 2
            ButtonKikiKansetu.SetBounds(oRect.X + 16, oRect.Y, 120, 21)
        End If

        'その他欄gridotherを非表示とする
        GridOther.Visible = False

        'ETC/PU/AB欄 ---------------------------------------
        With oRect
            .X = GroupKousyu.Left
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
        End With
        LabelDouroIji.SetBounds(oRect.Left, oRect.Top, 0, 0, BoundsSpecified.Location)
        With oRect
            .X = LabelDouroIji.Left + LabelDouroIji.Width + 6
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
            .Width = GroupBasyo.Left + GroupBasyo.Width - .Left
        End With
        ComboDouroIji.SetBounds(oRect.Left, oRect.Top, oRect.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        If Err.Number Then Err.Clear()

    End Sub


    '---------------------------------------------------------------------------------------
    ' Procedure : ResizeKokudoOld
    ' Date      : 2017/12/07
    ' Purpose   : 国土帳票のサイズ変更
    '---------------------------------------------------------------------------------------
    Private Sub ResizeKokudoOld()
        On Error Resume Next

        Dim oRect As Rectangle

        '[支障工] -----------------------------------------
        With oRect
            .X = 10
            .Y = 8
            ' A wider 226px column with a 406px provisional height, replaced once GroupRound0 is
            ' placed.
            .Height = 406
            .Width = 226
        End With
        GroupKousyu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)

        '[場所] -------------------------------------------
        With oRect
            .X = GroupKousyu.Left + GroupKousyu.Width + 10
            .Y = GroupKousyu.Top
            .Width = TabMainPage0.Width - .X - 10
            ' 80 for eNexco, 100 for eKokudo, 93 for any other mode; every group below chains off
            ' this height.
            Select Case meExpTemp
                Case mdlMe.GEnumExpCalcMode.eNexco
                    .Height = 80
                Case mdlMe.GEnumExpCalcMode.eKokudo
                    .Height = 100
                Case Else
                    .Height = 93
            End Select
        End With
        GroupBasyo.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupBasyo, GridBasyo, True)
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ' Row 0's height minus the combo's height puts the combo on row 0's bottom edge rather
            ' than centring it.
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 80, GridBasyo.Top + GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height, GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 80) - 10, GridBasyo.Rows(0).HeightDisplay)
        End If

        '[前払金等] ---------------------------------------
        With oRect
            .X = GroupBasyo.Left
            .Y = GroupBasyo.Top + GroupBasyo.Height + 10
            .Width = GroupBasyo.Width
            ' Full GroupBasyo width; for eKokudo it spans Y = 8 + 100 + 10 = 118 to 224.
            Select Case meExpTemp
                Case mdlMe.GEnumExpCalcMode.eNexco
                    .Height = 60
                Case mdlMe.GEnumExpCalcMode.eKokudo
                    .Height = 106
                Case Else
                    .Height = 113
            End Select
        End With
        GroupMaebarai.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        '[契約変更] ---------------------------------------
        With oRect
            .X = GroupMaebarai.Left
            .Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
            .Width = GroupMaebarai.Width
            ' eKokudo, eRindou and eUserPublic get 73px, all other modes 60; for eKokudo the group
            ' spans 234 to 307.
            Select Case meExpTemp
                Case mdlMe.GEnumExpCalcMode.eKokudo, mdlMe.GEnumExpCalcMode.eRindou, mdlMe.GEnumExpCalcMode.eUserPublic
                    .Height = 73
                Case Else
                    .Height = 60
            End Select

        End With
        GroupKeiyaku.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
        ' Narrowed by the button width plus 4 to leave room for ButtonKeiyaku at the group's
        ' bottom-right.
        GridKeiyaku.Width = GridKeiyaku.Width - (ButtonKeiyaku.Width + 4)

        'v4.5.0
        Dim nCount As Integer = gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND Mdl=99 AND Field5='3010'")
        ButtonKeiyaku.Visible = (nCount > 0)
        ButtonKeiyaku.SetBounds(GroupKeiyaku.ClientSize.Width - ButtonKeiyaku.Width - 4, GroupKeiyaku.ClientSize.Height - ButtonKeiyaku.Height - 4, 0, 0, BoundsSpecified.Location)

        '[端数処理] --------------------------------------
        With oRect
            ' Closes the column under GroupKeiyaku: for eKokudo at Y = 317, bottom 390.
            .X = GroupKeiyaku.Left
            .Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
            .Width = GroupKeiyaku.Width
            .Height = 73
        End With
        GroupRound0.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGroupRoundObject(0)
        If meExpTemp = mdlMe.GEnumExpCalcMode.eNexco Then
            GroupRound0.Height = GroupRound0.Height + 75
        End If


        '[支障工] -----------------------------------------
        With oRect
            .X = 10
            .Y = 8
            ' For eKokudo, 390 - 8 = 382 tall.
            .Height = GroupRound0.Top + GroupRound0.Height - .Y
            .Width = GroupKousyu.Width
        End With
        GroupKousyu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        '[通期] ----------------------------------------
        With oRect
            .Width = 96
            .X = GroupRound0.Left + GroupRound0.Width - .Width
            .Height = 30
            ' 10px under GroupRound0 and right-aligned to it.
            .Y = GroupRound0.Top + GroupRound0.Height + 10
        End With
        ButtonTouki.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)

        '---最終行----
        With oRect
            .X = GroupKousyu.Left
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
            .Width = (ButtonTouki.Left - GroupKousyu.Left) / 2 '指定の幅
            .Height = 16
        End With
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 3
        End If
        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            oRect.Y = oRect.Y + oRect.Height + 3
        End If

        '機器観測 ----------------------------------------
        With oRect
            ' The second column starts one checkbox width right of GroupKousyu, back at the bottom
            ' row's top, regardless of how far the stack went.
            .X = GroupKousyu.Left + .Width
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
        End With
        If ThatsNull(CheckKikiKansetu.Tag) = "1" Then
            '-----------------------------------
            CheckKikiKansetu.SetBounds(oRect.X, oRect.Y, oRect.Width, oRect.Height)
            '---------------ボタン-----------------
            oRect.Y = oRect.Y + oRect.Height + 2
            ButtonKikiKansetu.SetBounds(oRect.X + 16, oRect.Y, 120, 21)
        End If

        'その他欄gridotherを非表示とする
        GridOther.Visible = False

        'ETC/PU/AB欄 ---------------------------------------
        With oRect
            .X = GroupKousyu.Left
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2
        End With
        LabelDouroIji.SetBounds(oRect.Left, oRect.Top, 0, 0, BoundsSpecified.Location)
        With oRect
            .X = LabelDouroIji.Left + LabelDouroIji.Width + 6
            .Y = GroupKousyu.Top + GroupKousyu.Height + 6
            ' GroupBasyo fills the tab page, so the combo reaches the page's 10px right margin.
            .Width = GroupBasyo.Left + GroupBasyo.Width - .Left
        End With
        ComboDouroIji.SetBounds(oRect.Left, oRect.Top, oRect.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        If meExpTemp = mdlMe.GEnumExpCalcMode.eNexco Then
            ' For eNexco, CheckHisaiRoumu leaves the stack for 6px below ComboDouroIji, so this
            ' must follow the combo's placement.
            CheckHisaiRoumu.Top = ComboDouroIji.Top + ComboDouroIji.Height + 6
        End If

        If Err.Number Then Err.Clear()

    End Sub


End Class
