' Lays out the controls of FormExpCalc for several calculation modes by giving each group box,
' grid, button and checkbox absolute bounds. Each control is placed from the edges of one already
' placed, so the order of the statements matters. TabMain is then sized to hold the lowest group,
' and the form is sized around TabMain, the buttons to its right and the checkboxes below it.
' ResizeNexco and ResizeKokudo query the Expenses table for the current meExpTemp to choose a
' layout routine and set mnPlaceHoseiType before delegating. Every routine runs under On Error
' Resume Next, so a failing step is skipped and later steps use whatever bounds already exist.
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Math
Imports EldeBex.MinPrice2023.mdlMe
Imports EldeBex.MinPrice2023.mdlProc
Imports EldeBex.MinPrice2023.MdlDatabase
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

#Region "サイズ設定"

    ''' <summary>
    ''' 開発区域（道路、公園、下水）開発区域（道路、公園、下水）サイズ設定
    ''' </summary>
    Private Sub ReSizeKenchiku()
        ' A failed statement does not stop the layout; the next statement still runs, and Err is
        ' cleared at the end so the caller sees no pending error.
        On Error Resume Next
        Dim r As Rectangle
        Dim nCount As Integer
        Dim AnyHeight As Integer

        With GroupRitu0
            r.X = 10
            r.Y = 8
            r.Width = 700
            nCount = 0
            With GridRitu0
                ' Counts only the visible scrollable rows, then adds every fixed row whether it is
                ' visible or not. For example, 2 fixed rows and 5 visible data rows give nCount =
                ' 7.
                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                    If .Rows(i).Visible Then nCount += 1
                Next
                nCount += .Rows.Fixed
            End With
            ' Group height is row height times counted rows plus 30. With nCount = 7 and a row
            ' height of 20, the height is 170.
            r.Height = GridRitu0.Rows(0).HeightDisplay * nCount + 30
            .SetBounds(r.X, r.Y, r.Width, r.Height)
            ' Runs after SetBounds, so it receives GroupRitu0 at its new size.
            ResizeGrid(GroupRitu0, GridRitu0, False)
            .Visible = True

            With GridRitu0
                SetGridAllColWidth(.Cols, 0)

                .Cols("Fix").Width = 95
                ' Name1 is zeroed before the summing loop so that its old width is left out of the
                ' total.
                .Cols("Name1").Width = 0    '名称列
                .Cols("Total1").Width = 95
                .Cols("Total2").Width = 95

                r.Width = 0
                For i As Integer = 0 To .Cols.Count - 1
                    If .Cols(i).Visible Then r.Width += .Cols(i).WidthDisplay
                Next i
                ' The client width left over after the visible columns is split evenly between
                ' Name1 and Name2. For example, client width 680 with visible columns summing to
                ' 285 gives 197 each; integer division drops the odd pixel.
                .Cols("Name1").Width = (.ClientSize.Width - r.Width) \ 2
                .Cols("Name2").Width = .Cols("Name1").Width
            End With
        End With

        r.X = 10
        ' Stacks below GroupRitu0 with a 10 px gap, so this position depends on the height
        ' computed from the visible rows above.
        r.Y = GroupRitu0.Top + GroupRitu0.Height + 10
        r.Width = 280
        r.Height = 65

        GroupKousyu.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)
        r.X = GroupKousyu.Left
        r.Y = GroupKousyu.Top + GroupKousyu.Height + 10
        r.Width = GroupKousyu.Width
        r.Height = 68
        GroupKouki.SetBounds(r.X, r.Y, r.Width, r.Height)

        r.X = GroupKousyu.Left + GroupKousyu.Width + 10
        r.Y = GroupKousyu.Top
        r.Width = 160
        ' A height of 143 equals GroupKousyu's 65, the 10 px gap and GroupKouki's 68, so
        ' GroupMaebarai spans both groups on its left.
        r.Height = 143
        GroupMaebarai.SetBounds(r.X, r.Y, r.Width, r.Height)

        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        r.X = GroupMaebarai.Left + GroupMaebarai.Width + 10
        r.Y = GroupMaebarai.Top
        ' Stretches GroupKeiyaku to end at GroupRitu0's right edge, which is 10 + 700 = 710 in
        ' this layout.
        r.Width = GroupRitu0.Left + GroupRitu0.Width - r.X
        r.Height = 60


        GroupKeiyaku.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)

        ButtonKeiyaku.Visible = False

        r.X = GroupKeiyaku.Left
        r.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
        r.Width = GroupKeiyaku.Width
        r.Height = 73
        GroupRound0.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGroupRoundObject(0)

        ' Height is set back to 73 after ResizeGroupRoundObject(0), and TabMain's height below is
        ' computed from it.
        GroupRound0.Height = 73

        r.X = 10
        r.Y = 8
        r.Width = 240
        ' Unlike GroupRitu0, the height counts every row of GridRitu1, visible or hidden, plus 23.
        r.Height = GridRitu1.Rows(0).HeightDisplay * GridRitu1.Rows.Count + 23
        GroupRitu1.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupRitu1, GridRitu1, True)
        GroupRitu1.Visible = True
        With GridRitu1
            SetGridAllColWidth(.Cols, 0)
            ' Name takes all but 66 px of the grid's client width, and Per is left at 1 px.
            .Cols("Name").Width = .ClientSize.Width - 66
            .Cols("Per").Width = 1
        End With


        r.X = GroupRitu1.Left
        r.Y = GroupRitu1.Top + GroupRitu1.Height + 16
        r.Width = 240
        r.Height = 73
        GroupRound1.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGroupRoundObject(1)


        r.X = GroupKouki.Left
        r.Y = GroupKouki.Top + GroupKouki.Height + 10

        If ThatsNull(CheckAnything1.Tag) = "1" Then
            CheckAnything1.SetBounds(r.X, r.Y, r.Width, r.Height)
            r.Y = r.Y + CheckAnything1.Height + 6
            ' AnyHeight adds each shown checkbox's height plus 10 to the TabMain height computed
            ' below. It stays 0 when neither checkbox Tag is "1".
            AnyHeight += CheckAnything1.Height + 10
        End If
        If ThatsNull(CheckAnything2.Tag) = "1" Then
            CheckAnything2.SetBounds(r.X, r.Y, r.Width, r.Height)
            AnyHeight += CheckAnything2.Height + 10
        End If

        r.Y = 3
        r.X = 3
        ' TabMain width is GroupRitu0's right edge plus the same left margin again plus 6, giving
        ' 10 + 700 + 10 + 6 = 726.
        r.Width = GroupRitu0.Left + GroupRitu0.Width + GroupRitu0.Left + 6
        ' TabMainPage0.Top is added because the groups are measured from inside the page, which is
        ' offset within TabMain.
        r.Height = GroupRound0.Top + GroupRound0.Height + 12 + TabMainPage0.Top + AnyHeight
        TabMain.SetBounds(r.X, r.Y, r.Width, r.Height)

        ' The three buttons share one column 10 px to the right of TabMain.
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Visible = False

        r.Y = TabMain.Top + TabMain.Height + 6
        r.X = 6
        ' BoundsSpecified.Location moves the checkbox only; the zero width and height are ignored.
        CheckExpDisp.SetBounds(r.X, r.Y, 0, 0, BoundsSpecified.Location)
        r.Y = CheckExpDisp.Top + CheckExpDisp.Height + 3
        r.X = 6
        CheckTax.SetBounds(r.X, r.Y, 0, 0, BoundsSpecified.Location)

        Height = gnTitleHeight + CheckTax.Top + CheckTax.Height + 3
        ' Width minus ClientRectangle.Width is the border width outside the client area, so the
        ' window ends 10 px past the right edge of ButtonOK.
        Width = ButtonOK.Left + ButtonOK.Width + (Width - ClientRectangle.Width) + 10

        '※　凡例
        r.X = CheckExpDisp.Left + CheckExpDisp.Width + 3
        r.Y = TabMain.Top + TabMain.Height + 3
        r.Width = ClientRectangle.Width - r.X - 3
        r.Height = ClientRectangle.Height - r.Y - 3
        ' If CheckExpDisp or TabMain reaches the client edge, the remaining space can be negative,
        ' so both sizes are clamped to zero before SetBounds.
        If r.Width < 0 Then r.Width = 0
        If r.Height < 0 Then r.Height = 0
        TextToolTip.SetBounds(r.X, r.Y, r.Width, r.Height)

        '高度地区フラットのグリッドを非表示
        GridOther.Visible = False

        If Err.Number <> 0 Then Err.Clear()

    End Sub
    ''' <summary>
    ''' 開発区域（区域外）サイズ設定
    ''' </summary>
    Private Sub ResizeOkugai()
        ' Same chained placement as ReSizeKenchiku, but with fewer groups and a 243 px column
        ' width.
        On Error Resume Next
        Dim r As Rectangle
        r.X = 10
        r.Y = 8
        r.Height = 74
        r.Width = 243
        GroupKousyu.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        r.X = GroupKousyu.Left
        r.Y = GroupKousyu.Top + GroupKousyu.Height + 10
        r.Width = GroupKousyu.Width
        r.Height = 74
        GroupRound0.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGroupRoundObject(0)

        r.X = 10
        r.Y = 8
        r.Width = 243
        r.Height = GridRitu1.Rows(0).HeightDisplay * GridRitu1.Rows.Count + 23
        GroupRitu1.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupRitu1, GridRitu1, True)
        GroupRitu1.Visible = True
        With GridRitu1
            SetGridAllColWidth(.Cols, 0)
            .Cols("Name").Width = .ClientSize.Width - 66
            .Cols("Per").Width = 1
        End With

        r.X = GroupRitu1.Left
        r.Y = GroupRitu1.Top + GroupRitu1.Height + 16
        r.Width = 243
        r.Height = 73
        GroupRound1.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGroupRoundObject(1)


        r.Y = 3
        r.X = 3
        ' TabMain width is taken from GroupRound1 here, and its height from TabMainPage1.Top.
        r.Width = GroupRound1.Left + GroupRound1.Width + GroupRound1.Left + 6
        r.Height = GroupRound1.Top + GroupRound1.Height + 12 + TabMainPage1.Top
        TabMain.SetBounds(r.X, r.Y, r.Width, r.Height)

        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Visible = False

        r.Y = TabMain.Top + TabMain.Height + 6
        r.X = 6
        CheckExpDisp.SetBounds(r.X, r.Y, 0, 0, BoundsSpecified.Location)
        r.Y = CheckExpDisp.Top + CheckExpDisp.Height + 3
        r.X = 6
        CheckTax.SetBounds(r.X, r.Y, 0, 0, BoundsSpecified.Location)

        Height = gnTitleHeight + CheckTax.Top + CheckTax.Height + 2
        Width = ButtonOK.Left + ButtonOK.Width + (Width - ClientRectangle.Width) + 10

        ' TextToolTip is hidden in this layout instead of being fitted into the space below
        ' TabMain.
        TextToolTip.Visible = False
        '高度地区フラットのグリッドを非表示
        GridOther.Visible = False
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 開発区域（NEXCO）サイズ設定
    ''' </summary>
    Private Sub ResizeNexco()
        On Error Resume Next
        ' Reset first so that the fallback branch leaves the value 0 instead of one left from an
        ' earlier call.
        mnPlaceHoseiType = 0
        ' Field1 of the Mdl=5, Sml=-1 row for the current mode selects the layout. A match with
        ' the text gives type 2017 and ResizeNexcoA; anything else, including an empty result,
        ' goes to ResizeKokudoOld.
        If gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp).ToString & _
                                   " AND Mdl=5 AND Sml=-1 ") = "補正係数" Then
            mnPlaceHoseiType = 2017
            ResizeNexcoA()
        Else
            ResizeKokudoOld()
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 開発区域（NEXCO）サイズ設定
    ''' </summary>
    Private Sub ResizeNexcoA()
        On Error Resume Next
        Dim r As Rectangle

        r.X = 10
        r.Y = 8
        ' The 406 height is provisional; GroupKousyu is resized further down to end level with
        ' GroupRound0.
        r.Height = 406
        r.Width = 226
        GroupKousyu.SetBounds(r.X, r.Y, r.Width, r.Height)

        r.X = GroupKousyu.Left + GroupKousyu.Width + 10
        r.Y = GroupKousyu.Top
        r.Width = TabMainPage0.Width - r.X - 10
        r.Height = 90
        GroupBasyo.SetBounds(r.X, r.Y, r.Width, r.Height)

        ResizeGrid(GroupBasyo, GridBasyo, True)
        ' The combo is laid over GridBasyo's first row, starting 80 px into column 0 and
        ' stretching to 10 px short of the group's right side.
        If ThatsNull(ComboDaitoshi.Tag) = "1" Then
            ComboDaitoshi.SetBounds(GridBasyo.Left + GridBasyo.Cols(0).Left + 80, _
                                    GridBasyo.Top + GridBasyo.Rows(0).HeightDisplay - ComboDaitoshi.Height, _
                                  GroupBasyo.Width - (GridBasyo.Left + GridBasyo.Cols(0).Left + 80) - 10, _
        GridBasyo.Rows(0).HeightDisplay)
        End If

        r.X = GroupBasyo.Left
        r.Y = GroupBasyo.Top + GroupBasyo.Height + 10
        r.Width = GroupBasyo.Width
        r.Height = 60
        GroupMaebarai.SetBounds(r.X, r.Y, r.Width, r.Height)

        ResizeGrid(GroupMaebarai, GridMaebarai, True)

        r.X = GroupMaebarai.Left
        r.Y = GroupMaebarai.Top + GroupMaebarai.Height + 10
        r.Width = GroupMaebarai.Width
        r.Height = 60
        GroupKeiyaku.SetBounds(r.X, r.Y, r.Width, r.Height)

        ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
        ' Narrows the grid by the button width plus 4 so ButtonKeiyaku fits beside it.
        GridKeiyaku.Width = GridKeiyaku.Width - (ButtonKeiyaku.Width + 4)

        Dim nCount As Integer
        ' The button shows only when at least one Mdl=99 row with Field5 '3010' exists for the
        ' current mode.
        nCount = gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Big) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp).ToString & _
                                   " AND Mdl=99 AND Field5='3010' ")
        If nCount > 0 Then
            ButtonKeiyaku.Visible = True
        Else
            ButtonKeiyaku.Visible = False
        End If
        ' Pins ButtonKeiyaku to the bottom-right corner of GroupKeiyaku's client area with a 4 px
        ' inset.
        ButtonKeiyaku.SetBounds(GroupKeiyaku.ClientSize.Width - ButtonKeiyaku.Width - 4, _
                               GroupKeiyaku.ClientSize.Height - ButtonKeiyaku.Height - 4, 0, 0, BoundsSpecified.Location)

        If ThatsNull(GroupAnything.Tag) = "1" Then
            r.X = GroupKeiyaku.Left
            r.Y = GroupKeiyaku.Top + GroupKeiyaku.Height + 10
            r.Width = GroupKeiyaku.Width
            r.Height = 60
            GroupAnything.SetBounds(r.X, r.Y, r.Width, r.Height)

            ResizeGrid(GroupAnything, GridAnything, True)
        Else
            r.X = GroupKeiyaku.Left
            r.Y = GroupKeiyaku.Top
            r.Width = GroupKeiyaku.Width
            r.Height = GroupKeiyaku.Height
            GroupAnything.SetBounds(r.X, r.Y, r.Width, r.Height)
        End If
        r.X = GroupAnything.Left
        r.Y = GroupAnything.Top + GroupAnything.Height + 10
        r.Width = GroupAnything.Width
        r.Height = 76
        GroupRound0.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGroupRoundObject(0)
        ' GroupRound0 grows by 75 px when GroupAnything is collapsed onto GroupKeiyaku.
        If ThatsNull(GroupAnything.Tag) <> "1" Then
            With GroupRound0
                .Height = .Height + 75
            End With
        End If
        r.X = 10
        r.Y = 8
        ' Height runs from y = 8 to the bottom of GroupRound0. For example, GroupRound0 at top 300
        ' with height 76 gives 300 + 76 - 8 = 368.
        r.Height = GroupRound0.Top + GroupRound0.Height - r.Y
        r.Width = GroupKousyu.Width
        GroupKousyu.SetBounds(r.X, r.Y, r.Width, r.Height)
        ResizeGrid(GroupKousyu, GridKousyu, True)

        r.Width = 96
        ' ButtonTouki is right-aligned with GroupRound0, 10 px below it.
        r.X = GroupRound0.Left + GroupRound0.Width - r.Width
        r.Height = 30
        r.Y = GroupRound0.Top + GroupRound0.Height + 10
        ButtonTouki.SetBounds(r.X, r.Y, r.Width, r.Height)

        r.X = GroupKousyu.Left
        r.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        ' Half the distance from GroupKousyu's left edge to ButtonTouki. The division is
        ' floating-point and the result is converted back to an integer.
        r.Width = ((ButtonTouki.Left - GroupKousyu.Left) / 2)
        r.Height = 16

        If ThatsNull(CheckHisaiRoumu.Tag) = "1" Then
            CheckHisaiRoumu.SetBounds(r.X, r.Y, r.Width, r.Height)
            r.Y = r.Y + r.Height + 3
        End If
        If ThatsNull(ComboHisaiTiku.Tag) = "1" Then
            ' Nudges CheckHisaiRoumu down 1 px before the combo is aligned to its bottom edge.
            CheckHisaiRoumu.Top += 1
            ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, _
                                                            CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)
        End If
        If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
            r.X = CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 20
            r.Y = CheckHisaiRoumu.Top
            CheckHoseiHoliday.SetBounds(r.X, r.Y, 0, 0, BoundsSpecified.Location)
        End If
        If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
            ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, _
                                        CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
        End If

        '高度地区フラットのグリッドを非表示
        GridOther.Visible = False

        r.X = GroupKousyu.Left
        ' Offsets the label by half the height difference so that it is vertically centred against
        ' ComboDouroIji. With a 21 px combo and a 13 px label, the offset is 4.
        r.Y = GroupKousyu.Top + GroupKousyu.Height + 6 + (ComboDouroIji.Height - LabelDouroIji.Height) / 2

        LabelDouroIji.SetBounds(r.Left, r.Top, 0, 0, BoundsSpecified.Location)

        r.X = LabelDouroIji.Left + LabelDouroIji.Width + 6
        r.Y = GroupKousyu.Top + GroupKousyu.Height + 6
        r.Width = GroupBasyo.Left + GroupBasyo.Width - r.Left

        ' Only X, Y and Width are applied; the combo keeps its current height.
        ComboDouroIji.SetBounds(r.Left, r.Top, r.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        ' This block places the controls again whatever their Tag values are, below ComboDouroIji,
        ' replacing the positions set by the conditional block above.
        CheckHisaiRoumu.Top = ComboDouroIji.Top + ComboDouroIji.Height + 6
        ComboHisaiTiku.SetBounds(CheckHisaiRoumu.Left + CheckHisaiRoumu.Width + 3, _
                                    CheckHisaiRoumu.Top + (CheckHisaiRoumu.Height - ComboHisaiTiku.Height), 150, ComboHisaiTiku.Height)

        CheckHoseiHoliday.Top = CheckHisaiRoumu.Top
        ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, _
                                    CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 60, ComboHoseiHoliday.Height)

        If Err.Number <> 0 Then Err.Clear()
    End Sub
    ''' <summary>
    ''' 開発区域（国道）サイズ設定
    ''' </summary>
    Private Sub ResizeKokudo()
        On Error Resume Next
        ' Only the eKokudo mode reads the Expenses table; every other mode goes straight to
        ' ResizeKokudoOld.
        If meExpTemp = GEnumExpCalcMode.eKokudo Then
            mnPlaceHoseiType = 0

            If gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp).ToString & _
                                 " AND Mdl=5 AND Sml=-1 ") = "補正係数" Then
                ' Any Mdl=1004 row selects type 2020 with ResizeKokudo2019. Without one, type is
                ' 2017 either way, and an empty Field1 in the Mdl=27 row picks ResizeKokudo2019
                ' while any other value picks ResizeKokudo2017.
                If gclsDbExp.ExecuteScalarInteger("SELECT COUNT(Mdl) FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp).ToString & _
                                     " AND Mdl=1004 ") > 0 Then
                    mnPlaceHoseiType = 2020
                    ResizeKokudo2019()
                Else
                    'ユーザー選択「2019地価公示変動率表用」
                    If gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp).ToString & _
                                          " AND Mdl=27 AND Sml=-1 ") = String.Empty Then
                        mnPlaceHoseiType = 2017
                        ResizeKokudo2019()
                    Else
                        mnPlaceHoseiType = 2017
                        ResizeKokudo2017()
                    End If
                End If
            Else
                ResizeKokudoOld()
            End If
        Else
            ResizeKokudoOld()
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub
#End Region
End Class
