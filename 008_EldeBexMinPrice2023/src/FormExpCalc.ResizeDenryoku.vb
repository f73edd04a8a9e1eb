' Lays out the controls of FormExpCalc for one calculation mode per method, placing group boxes at
' fixed pixel offsets and stacking each one below or beside the one before it. The order of steps
' matters: each step reads the bounds just given to earlier controls. A method sizes TabMain
' around its last group, lines the buttons up in a column to the right of the tab, and then sets
' the form size from those bounds. ResizeTosi reads one Expenses row and picks ResizeTosiA or
' ResizeKouwan. Each method runs under On Error Resume Next, so a failing line is skipped and
' later lines use whatever bounds that control already had.
Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    Private Sub ResizeDenryoku()
        On Error Resume Next

        With GroupKousyu
            ' GroupKousyu and GroupRitu1 get the same rectangle, but only GroupRitu1 is made
            ' visible here.
            .SetBounds(10, 8, 226, 160)
            ResizeGrid(GroupKousyu, GridKousyu, True)
        End With
        With GroupRitu1
            .SetBounds(10, 8, 226, 160)
            ResizeGrid(GroupRitu1, GridRitu1, True)
            .Visible = True
            With GridRitu1
                SetGridAllColWidth(.Cols, 0)
                ' Name takes the grid's client width less 66 and Per is cut to 1 pixel, so Name
                ' fills nearly all of the visible width.
                .Cols("Name").Width = .ClientSize.Width - 66
                .Cols("Per").Width = 1
            End With
        End With

        With TabMain
            ' The width repeats the group's left margin on the right: 10 + 226 + 10 + 6 = 252. The
            ' height adds 12 and the page's top offset to the group's bottom of 168, so the group
            ' fits inside the tab page.
            .SetBounds(3, 3, GroupRitu1.Left + GroupRitu1.Width + GroupRitu1.Left + 6, _
                GroupRitu1.Top + GroupRitu1.Height + 12 + (TabMainPage1.Top))
        End With

        ' The buttons share one left edge 10 pixels past the tab, which is 3 + 252 + 10 = 265 with
        ' the numbers above.
        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = ButtonOK.Left
        ButtonRenewal.Left = ButtonOK.Left
        ButtonHosei.Left = ButtonOK.Left
        ' In this mode ButtonHosei stays visible with a new caption, while ResizeUser and
        ' ResizeMinkan hide it.
        ButtonHosei.Text = "積上経費"

        ' With only X and Y specified, SetBounds keeps the checkbox's current size, so the zero
        ' width and height are ignored.
        CheckExpDisp.SetBounds(6, TabMain.Top + TabMain.Height + 6, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        CheckTax.SetBounds(6, CheckExpDisp.Top + CheckExpDisp.Height + 3, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        ' gnTitleHeight is added because Height includes the title bar while the checkbox
        ' positions are client coordinates.
        Me.Height = gnTitleHeight + CheckTax.Top + CheckTax.Height + 3
        ' Me.Width minus the client width is the frame border, so the client area ends 10 pixels
        ' past the OK button.
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

        TextToolTip.Visible = False : GridOther.Visible = False

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub ResizeUser()
        On Error Resume Next

        'GroupRound0
        With GroupRound0
            .SetBounds(10, 8, 240, 73)
            ResizeGroupRoundObject(0)
        End With

        'GroupRitu1
        With GroupRitu1
            ' The group's height fits the grid rows. For example, 5 rows of 20 pixels give 5 * 20
            ' + 23 = 123.
            .SetBounds(10, 8, 240, (GridRitu1.Rows(0).HeightDisplay * GridRitu1.Rows.Count) + 23)
            ResizeGrid(GroupRitu1, GridRitu1, True)
            .Visible = True
            With GridRitu1
                SetGridAllColWidth(.Cols, 0)
                .Cols("Name").Width = .ClientSize.Width - 66
                .Cols("Per").Width = 1
            End With
        End With

        'GroupRound1
        With GroupRound1
            ' GroupRound1 sits 16 pixels below GroupRitu1, so it must be placed after GroupRitu1
            ' gets its height.
            .SetBounds(GroupRitu1.Left, GroupRitu1.Top + GroupRitu1.Height + 16, 240, 73)
            ResizeGroupRoundObject(1)
        End With

        With TabMain
            .SetBounds(3, 3, GroupRound1.Left + GroupRound1.Width + GroupRound1.Left + 6, _
                GroupRound1.Top + GroupRound1.Height + 13 + (TabMainPage1.Top))
        End With

        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Visible = False

        ' CheckImageUp sits 3 pixels under the tab and pushes CheckExpDisp and CheckTax down,
        ' unlike the other modes, which start CheckExpDisp 6 pixels under the tab.
        CheckImageUp.SetBounds(6, TabMain.Top + TabMain.Height + 3, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        CheckExpDisp.SetBounds(6, CheckImageUp.Top + CheckImageUp.Height + 3, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
        CheckTax.SetBounds(6, CheckExpDisp.Top + CheckExpDisp.Height + 3, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        Me.Height = gnTitleHeight + CheckTax.Top + CheckTax.Height + 3
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

        TextToolTip.Visible = False : GridOther.Visible = False

        If Err.Number Then Err.Clear()
    End Sub

    Private Sub ResizeMinkan()
        On Error Resume Next

        ' Each pass handles one page's grid, group and rounding box. Choose is 1-based, so i + 1
        ' picks the page-0 controls first and then the page-1 controls.
        For i As Integer = 0 To 1
            Dim cGridTmp As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(Choose(i + 1, GridRitu0, GridRitu1), C1.Win.C1FlexGrid.C1FlexGrid)
            Dim cGroupTmp As GroupBox = TryCast(Choose(i + 1, GroupRitu0, GroupRitu1), GroupBox)

            'GridRitu?
            With cGridTmp
                .BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Fixed3D
                .ExtendLastCol = True
                .Styles.Normal.Border.Color = gtColorValue.Grid.NormalBorderColor
                .Styles.Fixed.Border.Color = gtColorValue.Grid.FixedBorderColor
                .Styles.Fixed.Border.Style = C1.Win.C1FlexGrid.BorderStyleEnum.Flat
                .Styles.Fixed.Border.Width = 1
                .DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.Normal               'ここを追加

                'GroupRitu?
                cGroupTmp.SetBounds(10, 8, 240, (.Rows(0).HeightDisplay * .Rows.Count) + 23)
                ResizeGrid(cGroupTmp, cGridTmp, True)                                 'Gridリサイズ
                cGroupTmp.Visible = True
                SetGridAllColWidth(.Cols, 0)
                .Cols("Name").Width = .ClientSize.Width - 66
                .Cols("Per").Width = 1
            End With

            'GroupRound?
            Dim tRound As New Rectangle(cGroupTmp.Left, cGroupTmp.Top + cGroupTmp.Height + 16, 240, 73)
            cGroupTmp = TryCast(Choose(i + 1, GroupRound0, GroupRound1), GroupBox)
            cGroupTmp.SetBounds(tRound.X, tRound.Y, tRound.Width, tRound.Height)
            ResizeGroupRoundObject(i)
        Next

        With TabMain
            ' The tab is sized from the page-0 rounding group and TabMainPage0 only.
            .SetBounds(3, 3, GroupRound0.Left + GroupRound0.Width + GroupRound0.Left + 6, _
                GroupRound0.Top + GroupRound0.Height + 12 + (TabMainPage0.Top))
        End With

        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Visible = False

        CheckExpDisp.SetBounds(6, TabMain.Top + TabMain.Height + 6, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        CheckTax.SetBounds(6, CheckExpDisp.Top + CheckExpDisp.Height + 3, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)

        Dim nHeight As Integer = CheckTax.Top + CheckTax.Height + 3
        Me.Height = gnTitleHeight + nHeight
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

        TextToolTip.Visible = False : GridOther.Visible = False

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' 工賃・テーマパーク・工業団地リサイズ
    ''' </summary>
    Private Sub ResizeKouwan()
        On Error Resume Next

        With GroupKousyu
            ' In eTosi mode the left column is 160 + 10 + 96 and otherwise 106 + 10 + 150. Both
            ' totals are 266, so GroupBasyo ends at 8 + 266 = 274 either way.
            .SetBounds(10, 8, 253, IIf(meExpTemp = GEnumExpCalcMode.eTosi, 160, 106))
            ResizeGrid(GroupKousyu, GridKousyu, True)
        End With
        With GroupBasyo
            .SetBounds(GroupKousyu.Left, GroupKousyu.Top + GroupKousyu.Height + 10, GroupKousyu.Width, IIf(meExpTemp = GEnumExpCalcMode.eTosi, 96, 150))
            ResizeGrid(GroupBasyo, GridBasyo, True)
        End With
        With GroupMaebarai
            ' The right column starts 10 pixels past GroupKousyu, at 10 + 253 + 10 = 273.
            .SetBounds(GroupKousyu.Left + GroupKousyu.Width + 10, GroupKousyu.Top, 243, 120)
            ResizeGrid(GroupMaebarai, GridMaebarai, True)
        End With
        With GroupKeiyaku
            .SetBounds(GroupMaebarai.Left, GroupMaebarai.Top + GroupMaebarai.Height + 10, GroupMaebarai.Width, 60)
            ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
        End With
        ButtonKeiyaku.Visible = False

        'GroupRound0
        With GroupRound0
            ' GroupRound0 ends the right column. Keiyaku starts at 8 + 120 + 10 = 138, so Round0
            ' starts at 138 + 60 + 10 = 208.
            .SetBounds(GroupKeiyaku.Left, GroupKeiyaku.Top + GroupKeiyaku.Height + 10, GroupKeiyaku.Width, 66)
            ResizeGroupRoundObject(0)
        End With

        ' The optional checkboxes appear under GroupBasyo only when their Tag is "1". Each one
        ' takes 16 pixels plus a 3-pixel gap, so the first sits at 280 and the second at 299 when
        ' both are shown.
        Dim nTop As Integer = GroupBasyo.Top + GroupBasyo.Height + 6
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(GroupBasyo.Left, nTop, GroupBasyo.Width, 16)
            nTop = nTop + 16 + 3
        End If
        If ThatsNull(CheckYusou.Tag) = "1" Then
            CheckYusou.SetBounds(GroupBasyo.Left, nTop, GroupBasyo.Width, 16)
            nTop = nTop + 16 + 3
        End If
        ' ButtonTouki's right edge lines up with GroupRound0's right edge, at 273 + 243 - 96 = 324
        ' from the left and 10 pixels below the group.
        ButtonTouki.SetBounds(GroupRound0.Left + GroupRound0.Width - 96, GroupRound0.Top + GroupRound0.Height + 10, 96, 23)

        ' Only TabMain's width is set here, so the tab and form keep whatever height they already
        ' had.
        TabMain.Width = GroupRound0.Left + GroupRound0.Width + 16

        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Left = TabMain.Left + TabMain.Width + 10
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

        GridOther.Visible = False
        If Err.Number Then Err.Clear()
    End Sub

    Private Sub ResizeTosi()
        On Error Resume Next

        ' Big is filled from meExpTemp's numeric value, and Mdl=5, Sml=-1 select the row whose
        ' Field1 chooses the layout.
        Dim SQL As String = "SELECT Field1 FROM Expenses WHERE Big=" & ThatsNullNum(meExpTemp, 0D).ToString & " AND Mdl=5 AND Sml=-1"
        Dim wkTemp As String = gclsDbExp.ExecuteScalarString(SQL)

        ' If the lookup fails or returns another value, wkTemp is not that label and the Else
        ' branch applies.
        If wkTemp = "補正係数" Then
            ' mnPlaceHoseiType is set before the layout runs, so the layout and any later code see
            ' the matching value.
            mnPlaceHoseiType = 2017
            ResizeTosiA()
        Else
            mnPlaceHoseiType = 0
            ResizeKouwan()
        End If

        If Err.Number Then Err.Clear()
    End Sub

    ''' <summary>
    ''' 都市計画決定権者主催賃借料リサイズ
    ''' </summary>
    Private Sub ResizeTosiA()
        On Error Resume Next

        'GroupKousyu
        With GroupKousyu
            .SetBounds(10, 8, 253, IIf(meExpTemp = GEnumExpCalcMode.eTosi, 160, 106))
            ResizeGrid(GroupKousyu, GridKousyu, True)
        End With

        'GroupBasyo
        With GroupBasyo
            .SetBounds(GroupKousyu.Left, GroupKousyu.Top + GroupKousyu.Height + 10, GroupKousyu.Width, IIf(meExpTemp = GEnumExpCalcMode.eTosi, 96, 150))
            ResizeGrid(GroupBasyo, GridBasyo, True)
        End With

        'GroupMaebarai
        With GroupMaebarai
            .SetBounds(GroupKousyu.Left + GroupKousyu.Width + 10, GroupKousyu.Top, 243, 120)
            ResizeGrid(GroupMaebarai, GridMaebarai, True)
        End With

        'GroupKeiyaku
        With GroupKeiyaku
            .SetBounds(GroupMaebarai.Left, GroupMaebarai.Top + GroupMaebarai.Height + 10, GroupMaebarai.Width, 60)
            ResizeGrid(GroupKeiyaku, GridKeiyaku, True)
        End With
        ButtonKeiyaku.Visible = False

        'GroupAnything
        With GroupAnything
            ' GroupAnything goes between GroupKeiyaku and GroupRound0, which pushes Round0 down by
            ' 70 pixels to start at 278.
            .SetBounds(GroupKeiyaku.Left, GroupKeiyaku.Top + GroupKeiyaku.Height + 10, GroupKeiyaku.Width, 60)
            ResizeGrid(GroupAnything, GridAnything, True)
        End With

        'GroupRound0
        With GroupRound0
            .SetBounds(GroupAnything.Left, GroupAnything.Top + GroupAnything.Height + 10, GroupAnything.Width, 66)
            ResizeGroupRoundObject(0)
        End With

        Dim nTop As Integer = GroupBasyo.Top + GroupBasyo.Height + 6
        If ThatsNull(CheckHoseiSabou.Tag) = "1" Then
            CheckHoseiSabou.SetBounds(GroupBasyo.Left, nTop, GroupBasyo.Width, 16)
            nTop = nTop + 16 + 3
        End If
        If ThatsNull(CheckYusou.Tag) = "1" Then
            CheckYusou.SetBounds(GroupBasyo.Left, nTop, GroupBasyo.Width, 16)
            nTop = nTop + 16 + 3
        End If
        ButtonTouki.SetBounds(GroupRound0.Left + GroupRound0.Width - 96, GroupRound0.Top + GroupRound0.Height + 10, 96, 23)
        If ThatsNull(CheckHoseiHoliday.Tag) = "1" Then
            ' The holiday checkbox is centred on ButtonTouki's height, with CInt rounding the
            ' half-difference. This reads ButtonTouki's bounds, so it must follow the line above.
            CheckHoseiHoliday.SetBounds(GroupKousyu.Left, ButtonTouki.Top + CInt((ButtonTouki.Height - CheckHoseiHoliday.Height) / 2), 96, 23)
        End If
        If ThatsNull(ComboHoseiHoliday.Tag) = "1" Then
            ' The combo sits 3 pixels right of the holiday checkbox with its bottom edge aligned
            ' to the checkbox's bottom. It uses the checkbox's current bounds whether or not that
            ' checkbox was placed above.
            ComboHoseiHoliday.SetBounds(CheckHoseiHoliday.Left + CheckHoseiHoliday.Width + 3, CheckHoseiHoliday.Top + (CheckHoseiHoliday.Height - ComboHoseiHoliday.Height), 85, ComboHoseiHoliday.Height)
        End If

        ' The 16 pixels past GroupRound0's right edge match the margin used in ResizeKouwan.
        TabMain.Width = GroupRound0.Left + GroupRound0.Width + 16

        ButtonOK.Left = TabMain.Left + TabMain.Width + 10
        ButtonCancel.Left = TabMain.Left + TabMain.Width + 10
        ButtonRenewal.Left = TabMain.Left + TabMain.Width + 10
        ButtonHosei.Left = TabMain.Left + TabMain.Width + 10
        Me.Width = ButtonOK.Left + ButtonOK.Width + (Me.Width - Me.ClientRectangle.Width) + 10

        GridOther.Visible = False
        If Err.Number Then Err.Clear()
    End Sub
End Class
