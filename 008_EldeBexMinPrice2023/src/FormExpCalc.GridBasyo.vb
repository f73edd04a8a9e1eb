' Decides which rows of GridBasyo and which nearby controls can be used, from the calculation mode
' in meExpTemp, the option code passed in, and mnPlaceHoseiType. Unusable rows are shown with an
' inset text effect and ControlDark fore colour. SetGridBasyoEnabled works out the greyed rows,
' moves the cursor off a greyed current row, then calls ChangeGridOpt once and SetColImage. Some
' branches instead fill the Daitoshi combo from the current GridKousyu row. The event handlers
' pass clicks and cursor moves in GridKousyu and GridAnything to ChangeGridOpt, and they and
' SetGridBasyoEnabled swallow runtime errors.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' nOpt is passed ByRef but is only read here. The result depends on the state held in
    ''' meExpTemp, mnPlaceHoseiType, mbDaitoshiAddGesui and the current row of GridKousyu, so it
    ''' should be called again whenever any of these changes.
    ''' </summary>
    Private Sub SetGridBasyoEnabled(ByRef nOpt As Integer)
        ' A failing grid or database call is skipped and execution goes on with the next
        ' statement, so the grid can be left part way through a restyle; callers never see the
        ' error.
        On Error Resume Next

        ' Modes not listed below leave the grid and controls as they are.
        Select Case meExpTemp

            Case mdlMe.GEnumExpCalcMode.eKokudo
                With GridBasyo
                    ' Each case here restyles the grid from row 0, so any greying left by an
                    ' earlier call is replaced before the per-row pass further down.
                    Select Case nOpt
                        Case 10
                            ' With place type 2020 or 2017 the whole grid is made usable. With any
                            ' other type only rows 1 and 2 are greyed, and row 0 and row 3 are set
                            ' flat. Rows after 3 keep whatever style they already had.
                            If (mnPlaceHoseiType = 2020 _
                                        OrElse mnPlaceHoseiType = 2017) Then
                                .Enabled = True
                                SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Flat)
                                SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                                GroupBasyo.Enabled = True
                            Else
                                .Enabled = True
                                SetGridTextEffect(GridBasyo, 0, 0, 0, .Cols.Count - 1, TextEffectEnum.Flat)
                                SetGridForeColor(GridBasyo, 0, 0, 0, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)

                                SetGridTextEffect(GridBasyo, 1, 0, 2, .Cols.Count - 1, TextEffectEnum.Inset)
                                SetGridForeColor(GridBasyo, 1, 0, 2, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)

                                SetGridTextEffect(GridBasyo, 3, 0, 3, .Cols.Count - 1, TextEffectEnum.Flat)
                                SetGridForeColor(GridBasyo, 3, 0, 3, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)

                                ' Rows 1 and 2 were just greyed, so a cursor on either is moved to
                                ' row 3. ChangeGridOpt is then told, so that dependent controls
                                ' follow the new row.
                                If GridBasyo.Row = 1 OrElse GridBasyo.Row = 2 Then
                                    .Row = 3
                                    ChangeGridOpt(GridBasyo)
                                End If
                                GroupBasyo.Enabled = True
                            End If
                        ' Greys every row, including fixed rows, and disables both the grid and
                        ' its group box.
                        Case 19, 20
                            .Enabled = False
                            SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Inset)
                            SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            GroupBasyo.Enabled = False
                        Case Else
                            .Enabled = True
                            SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Flat)
                            SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            GroupBasyo.Enabled = True
                    End Select
                    ' Called for every option in this mode, after the colours are final.
                    SetColImage(GridBasyo)
                End With
                With GridKousyu
                    Select Case nOpt
                        ' CheckHoseiSabou is enabled only when nOpt is 8 and the current
                        ' GridKousyu row's Value is 1; every other combination disables it.
                        Case 8
                            Select Case ThatsNullInt(.Item(.Row, "Value"))
                                Case 1
                                    CheckHoseiSabou.Enabled = True
                                Case Else
                                    CheckHoseiSabou.Enabled = False
                            End Select
                        Case Else
                            CheckHoseiSabou.Enabled = False
                    End Select

                    'äÆê¨å†ìØëÊïÒãÔÅ{çƒévíZÅ{ósåüìdégópÇ…Ç©Ç©ÇÈîwñ{ä˙ï˚éÆçœåvé–óÒÇÃèÍçá
                    If (mnPlaceHoseiType = 2020 _
                        OrElse (mnPlaceHoseiType = 2017 _
                            AndAlso gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses " &
                                "WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND " &
                                      "Mdl=27 AND " &
                                      "Sml=-1") = "")) Then
                        'î{ä˙ï˚éÆçœåvé–éÊìæëŒè€äOçÄñºÇÃçÏê¨
                        Dim bMissTaisyou(3) As Boolean

                        ' A True flag keeps rows of the matching Sml usable, and a False flag
                        ' greys them. Index 0 covers Sml 6, index 1 covers Sml 7, index 2 covers
                        ' Sml 8 and index 3 covers Sml 5. For example, with type 2020 and nOpt 7,
                        ' indexes 0, 1 and 3 are set, so Sml 6, 7 and 5 stay usable and Sml 8 is
                        ' greyed.
                        Select Case mnPlaceHoseiType
                            Case 2020
                                Select Case nOpt
                                    Case 5
                                        bMissTaisyou(1) = True
                                        bMissTaisyou(3) = True
                                    Case 7, 10, 11
                                        bMissTaisyou(0) = True
                                        bMissTaisyou(1) = True
                                        bMissTaisyou(3) = True
                                    Case 16, 17, 23
                                        bMissTaisyou(1) = True
                                        bMissTaisyou(3) = True
                                    Case Else
                                        bMissTaisyou(3) = True
                                End Select
                            ' Given the enclosing condition, only type 2017 reaches this case.
                            ' nOpt 23 is special only under 2020, so here it falls to Case Else.
                            ' With nOpt 22 only index 2 is set, so Sml 8 rows stay usable and Sml
                            ' 5, 6 and 7 rows are greyed.
                            Case Else
                                Select Case nOpt
                                    Case 5
                                        bMissTaisyou(1) = True
                                        bMissTaisyou(2) = True
                                    Case 7, 10, 11
                                        bMissTaisyou(0) = True
                                        bMissTaisyou(1) = True
                                        bMissTaisyou(2) = True
                                    Case 16, 17
                                        bMissTaisyou(1) = True
                                        bMissTaisyou(3) = True
                                    Case 22
                                        bMissTaisyou(2) = True
                                    Case Else
                                        bMissTaisyou(3) = True
                                End Select
                        End Select

                        'é¿ç€Ç…É{Å[ÉãÇÃãwñ{çXêV
                        For iLoop As Integer = GridBasyo.Rows.Fixed To GridBasyo.Rows.Count - 1
                            ' Fixed rows are skipped, so header rows are never greyed by this
                            ' pass.
                            Dim nSml As Integer = ThatsNullInt(GridBasyo.Item(iLoop, "Sml"))
                            Dim bDisability As Boolean = False

                            ' Sml 6 to 8 map to index nSml-6, giving 6 to 0, 7 to 1 and 8 to 2.
                            ' Sml 5 uses index 3. Rows with any other Sml are never greyed here
                            ' and keep the style set above.
                            Select Case nSml
                                Case 6 To 8
                                    bDisability = Not bMissTaisyou(nSml - 6)
                                Case 5
                                    bDisability = Not bMissTaisyou(3)
                            End Select

                            ' This pass only greys rows. It never re-enables them, so it depends
                            ' on the earlier restyle of the whole grid.
                            If bDisability Then
                                SetGridTextEffect(GridBasyo, iLoop, 0,
                                                  iLoop, GridBasyo.Cols.Count - 1, TextEffectEnum.Inset)
                                SetGridForeColor(GridBasyo, iLoop, 0,
                                                 iLoop, GridBasyo.Cols.Count - 1, SystemColors.ControlDark)
                                ' This keeps the cursor off a greyed row by stepping one row down,
                                ' or, on the last row, back up to the nearest usable row.
                                ' ChangeGridOpt runs once after the loop, so it sees the row left
                                ' after all the steps.
                                If GridBasyo.Row = iLoop Then
                                    If iLoop < GridBasyo.Rows.Count - 1 Then
                                        GridBasyo.Row = iLoop + 1
                                    Else
                                        ' A row counts as usable when its Sml is outside 5 to 8 or
                                        ' its flag is True, the same rule as above. If no row
                                        ' above qualifies, the cursor stays on the greyed last
                                        ' row.
                                        For jLoop As Integer = iLoop - 1 To GridBasyo.Rows.Fixed Step -1
                                            Dim nSmlUp As Integer = ThatsNullInt(GridBasyo.Item(jLoop, "Sml"))
                                            ' The inline If repeats the index mapping: Sml 5 goes
                                            ' to 3, and Sml 8 goes to 8-6=2.
                                            If nSmlUp < 5 OrElse nSmlUp > 8 OrElse bMissTaisyou(If(nSmlUp = 5, 3, nSmlUp - 6)) Then
                                                GridBasyo.Row = jLoop
                                                Exit For
                                            End If
                                        Next jLoop
                                    End If
                                End If
                            End If
                        Next iLoop
                        ' Called even when the cursor did not move, so dependent controls are
                        ' refreshed once per update.
                        ChangeGridOpt(GridBasyo)
                        SetColImage(GridBasyo)
                    Else
                        ' Reached under type 2017 when the lookup returns a non-empty string, or
                        ' under any type other than 2017 and 2020. No rows are greyed here; only
                        ' the Daitoshi combo is prepared.
                        SetComboDaitoshiEnabled()

                        ' The argument to SetComboDaitoshiData comes from nOpt and the GridKousyu
                        ' Value. For example, with type 2017, nOpt 7 and Value 3 the result is 3.
                        ' Under another type the same Value 3 gives 0, because only Value 1
                        ' qualifies there.
                        Select Case nOpt
                            Case 5, 7, 10, 11
                                If mnPlaceHoseiType = 2017 Then
                                    Select Case ThatsNullInt(GridKousyu.Item(GridKousyu.Row, "Value"))
                                        Case 1, 3, 5
                                            If nOpt = 5 Then
                                                'à„ìÆÅE²èDbÇÃèÍçá
                                                SetComboDaitoshiData(1)
                                            Else
                                                SetComboDaitoshiData(3)
                                            End If
                                        Case Else
                                            SetComboDaitoshiData(0)
                                    End Select
                                Else
                                    If ThatsNullInt(GridKousyu.Item(GridKousyu.Row, "Value")) = 1 Then
                                        'à„ìÆÅE²èDbÇÃèÍçá
                                        If nOpt = 5 Then
                                            SetComboDaitoshiData(1)
                                        Else
                                            SetComboDaitoshiData(3)
                                        End If
                                    Else
                                        SetComboDaitoshiData(0)
                                    End If
                                End If
                            ' For nOpt 16 or 17, the argument is 1 only when mbDaitoshiAddGesui is
                            ' set and Value is 1, 3 or 5; otherwise it is 0.
                            Case 16, 17
                                If mbDaitoshiAddGesui Then
                                    Select Case ThatsNullInt(GridKousyu.Item(GridKousyu.Row, "Value"))
                                        Case 1, 3, 5
                                            'à„ìÆÅE²èDbÇÃèÍçá
                                            SetComboDaitoshiData(1)
                                        Case Else
                                            SetComboDaitoshiData(0)
                                    End Select
                                Else
                                    SetComboDaitoshiData(0)
                                End If
                            Case Else
                                SetComboDaitoshiData(0)
                        End Select

                    End If
                End With

            ' nOpt 11 or 12 greys the whole grid and disables it. Any other value makes the whole
            ' grid usable.
            Case mdlMe.GEnumExpCalcMode.eTotikairyo
                With GridBasyo
                    Select Case nOpt
                        Case 11 To 12
                            .Enabled = False
                            SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Inset)
                            SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            GroupBasyo.Enabled = False
                        Case Else
                            .Enabled = True
                            SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Flat)
                            SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            GroupBasyo.Enabled = True
                    End Select
                    SetColImage(GridBasyo)
                End With

                'äÆê¨åãëÊiÉ{Å[ÉãÅj
                If (mnPlaceHoseiType = 2020) Then
                    ' Index 0 governs Sml 7 to 9 and index 1 governs Sml 1, 3 and 5. nOpt 20 keeps
                    ' Sml 7 to 9 usable and greys Sml 1, 3 and 5, and every other nOpt does the
                    ' reverse. Rows with other Sml values are never greyed.
                    Dim bDougyouTaisyou(1) As Boolean

                    Select Case nOpt
                        Case 20
                            bDougyouTaisyou(0) = True
                            bDougyouTaisyou(1) = False
                        Case Else
                            bDougyouTaisyou(0) = False
                            bDougyouTaisyou(1) = True
                    End Select
                    For iLoop As Integer = GridBasyo.Rows.Fixed To GridBasyo.Rows.Count - 1
                        Dim nSml As Integer = ThatsNullInt(GridBasyo.Item(iLoop, "Sml"))
                        Dim bDisability As Boolean = False

                        Select Case nSml
                            Case 7 To 9
                                bDisability = Not bDougyouTaisyou(0)
                            Case 1, 3, 5
                                bDisability = Not bDougyouTaisyou(1)
                        End Select

                        If bDisability Then
                            SetGridTextEffect(GridBasyo, iLoop, 0,
                                              iLoop, GridBasyo.Cols.Count - 1, TextEffectEnum.Inset)
                            SetGridForeColor(GridBasyo, iLoop, 0,
                                             iLoop, GridBasyo.Cols.Count - 1, SystemColors.ControlDark)
                            ' The helper finds a usable row above by reading colours, so it sees
                            ' the final colours of rows already handled in this pass.
                            If GridBasyo.Row = iLoop Then MoveGridBasyoRowOffGreyed(iLoop)
                        End If
                    Next iLoop
                    ChangeGridOpt(GridBasyo)
                    SetColImage(GridBasyo)
                End If

            ' This mode touches only the DouroIji label and combo. Both are usable only for nOpt 7
            ' or 27, and the combo's colours are set by hand to match its state.
            Case mdlMe.GEnumExpCalcMode.eNexco
                Select Case nOpt
                    Case 7, 27
                        LabelDouroIji.Enabled = True
                        ComboDouroIji.Enabled = True
                        ComboDouroIji.ForeColor = System.Drawing.SystemColors.WindowText
                        ComboDouroIji.BackColor = System.Drawing.SystemColors.Window
                    Case Else
                        LabelDouroIji.Enabled = False
                        ComboDouroIji.Enabled = False
                        ComboDouroIji.ForeColor = System.Drawing.SystemColors.ControlDark
                        ComboDouroIji.BackColor = System.Drawing.SystemColors.Control
                End Select

            ' nOpt 7 greys and disables the whole grid, and any other value enables it. No per-row
            ' pass follows in this mode.
            Case mdlMe.GEnumExpCalcMode.eTosi
                With GridBasyo
                    Select Case nOpt
                        Case 7
                            .Enabled = False
                            SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Inset)
                            SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.ControlDark)
                            GroupBasyo.Enabled = False
                        Case Else
                            .Enabled = True
                            SetGridTextEffect(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, TextEffectEnum.Flat)
                            SetGridForeColor(GridBasyo, 0, 0, .Rows.Count - 1, .Cols.Count - 1, System.Drawing.SystemColors.WindowText)
                            GroupBasyo.Enabled = True
                    End Select
                    SetColImage(GridBasyo)
                End With

            Case mdlMe.GEnumExpCalcMode.eRindou
                With GridKousyu
                    Select Case nOpt
                        ' Same rule as in the eKokudo branch, but keyed on nOpt 3. Value is read
                        ' with ThatsNullNum and a default of 0.
                        Case 3
                            Select Case ThatsNullNum(.Item(.Row, "Value"), 0)
                                Case 1
                                    CheckHoseiSabou.Enabled = True
                                Case Else
                                    CheckHoseiSabou.Enabled = False
                            End Select
                        Case Else
                            CheckHoseiSabou.Enabled = False
                    End Select

                    'äÆê¨å†ìØëÊïÒãÔÅ{çƒévíZÅ{ósåüìdégópÇ…Ç©Ç©ÇÈîwñ{ä˙ï˚éÆçœåvé–óÒÇÃèÍçá
                    If (mnPlaceHoseiType = 2020) Then
                        'íZãóïîçHêœñ{ïîÉ|Å[ÉãçXêV
                        SetGridTextEffect(GridBasyo, 0, 0,
                                          GridBasyo.Rows.Count - 1, GridBasyo.Cols.Count - 1,
                                          TextEffectEnum.Flat)
                        ' Together with the text effect reset just above, this clears greying left
                        ' by any earlier call, so the pass below starts from a fully usable grid.
                        SetGridForeColor(GridBasyo, 0, 0,
                                         GridBasyo.Rows.Count - 1, GridBasyo.Cols.Count - 1,
                                         SystemColors.WindowText)

                        'î{ä˙ï˚éÆçœåvé–éÊìæëŒè€äOçÄñºÇÃçÏê¨
                        Dim bDougyouTaisyou(5) As Boolean

                        ' Index 0 covers Sml 6, index 1 covers Sml 7, index 2 covers Sml 9 to 11,
                        ' index 3 covers Sml 8, index 4 covers Sml 1 and 3, and index 5 covers Sml
                        ' 5. nOpt 10 and 12 give the same flags. For example, nOpt 14 sets only
                        ' index 2, so only Sml 9, 10 and 11 rows stay usable.
                        Select Case nOpt
                            Case 8
                                bDougyouTaisyou(0) = False
                                bDougyouTaisyou(1) = True
                                bDougyouTaisyou(2) = False
                                bDougyouTaisyou(3) = True
                                bDougyouTaisyou(4) = True
                                bDougyouTaisyou(5) = False
                            Case 10
                                bDougyouTaisyou(0) = True
                                bDougyouTaisyou(1) = True
                                bDougyouTaisyou(2) = True
                                bDougyouTaisyou(3) = False
                                bDougyouTaisyou(4) = False
                                bDougyouTaisyou(5) = False
                            Case 12
                                bDougyouTaisyou(0) = True
                                bDougyouTaisyou(1) = True
                                bDougyouTaisyou(2) = True
                                bDougyouTaisyou(3) = False
                                bDougyouTaisyou(4) = False
                                bDougyouTaisyou(5) = False
                            Case 14
                                bDougyouTaisyou(0) = False
                                bDougyouTaisyou(1) = False
                                bDougyouTaisyou(2) = True
                                bDougyouTaisyou(3) = False
                                bDougyouTaisyou(4) = False
                                bDougyouTaisyou(5) = False
                            Case Else
                                bDougyouTaisyou(0) = False
                                bDougyouTaisyou(1) = False
                                bDougyouTaisyou(2) = False
                                bDougyouTaisyou(3) = False
                                bDougyouTaisyou(4) = True
                                bDougyouTaisyou(5) = True
                        End Select

                        'é¿ç€Ç…É{Å[ÉãÇÃãwñ{çXêV
                        For iLoop As Integer = GridBasyo.Rows.Fixed To GridBasyo.Rows.Count - 1
                            Dim nSml As Integer = ThatsNullInt(GridBasyo.Item(iLoop, "Sml"))
                            Dim bDisability As Boolean = False

                            ' The Sml sets in these cases do not overlap, so the order of the
                            ' cases does not change the result.
                            Select Case nSml
                                Case 6
                                    bDisability = Not bDougyouTaisyou(0) '//É|Å[ÉãêîÅE

                                Case 7
                                    bDisability = Not bDougyouTaisyou(1) '//é•éÜå³{êîóÜÅ{íZãóïîê›ñ{êî

                                Case 9 To 11
                                    bDisability = Not bDougyouTaisyou(2) '//É|ÅEÉ~ÅEÉWÅEÉÜè¨åvóÒÇÃèÎïîóe(åo ópij{ä˙è¨åvóÒÇÃÇªÇÃëº[18]{Å~éÔó¶êîÅEóÁå ÉêÅ[ÉãììïH{èÈìdìôå^ %]Å~10/100
                                Case 8
                                    bDisability = Not bDougyouTaisyou(3) '//¬í˘Ñïîê›îıÅ{á`á` É{Å[ÉãóÒ [14]éÊìæé]H1Å{éÊìæé]H2{é÷òHê›îıÅ{òHå˚ê›îı{ìñê⁄ê›îı
                                Case 1, 3
                                    bDisability = Not bDougyouTaisyou(4) '//òHê¸ê›îıÉeÅ[Éuä˙ó¶É`É`éZÅ{å˚ÅEñ{ç`≠
                                Case 5
                                    bDisability = Not bDougyouTaisyou(5) '//¬í˘Ñïîê›îıÅ{á`á` É`Å[ÉãóÒ-A0 [14]éÊìæé]H1Å{éÊìæé]H2{é÷òHê›îıÅ{òHå˚ê›îı{ìñê⁄ê›îı
                            End Select

                            If bDisability Then
                                SetGridTextEffect(GridBasyo, iLoop, 0,
                                                  iLoop, GridBasyo.Cols.Count - 1, TextEffectEnum.Inset)
                                SetGridForeColor(GridBasyo, iLoop, 0,
                                                 iLoop, GridBasyo.Cols.Count - 1, SystemColors.ControlDark)
                                If GridBasyo.Row = iLoop Then MoveGridBasyoRowOffGreyed(iLoop)
                            End If
                        Next iLoop
                        ChangeGridOpt(GridBasyo)
                        SetColImage(GridBasyo)
                    Else
                        SetComboDaitoshiEnabled()

                        ' Follows the same pattern as the eKokudo branch: nOpt 8 gives argument 1
                        ' and nOpt 10 or 12 gives argument 3 when Value qualifies. There is no
                        ' separate case for nOpt 16 or 17 here.
                        Select Case nOpt
                            Case 8, 10, 12
                                If mnPlaceHoseiType = 2017 Then
                                    Select Case ThatsNullInt(GridKousyu.Item(GridKousyu.Row, "Value"))
                                        Case 1, 3, 5
                                            If nOpt = 8 Then
                                                'à„ìÆÅE²èDbÇÃèÍçá
                                                SetComboDaitoshiData(1)
                                            Else
                                                SetComboDaitoshiData(3)
                                            End If
                                        Case Else
                                            SetComboDaitoshiData(0)
                                    End Select
                                Else
                                    If ThatsNullInt(GridKousyu.Item(GridKousyu.Row, "Value")) = 1 Then
                                        'à„ìÆÅE²èDbÇÃèÍçá
                                        If nOpt = 8 Then
                                            SetComboDaitoshiData(1)
                                        Else
                                            SetComboDaitoshiData(3)
                                        End If
                                    Else
                                        SetComboDaitoshiData(0)
                                    End If
                                End If
                            Case Else
                                SetComboDaitoshiData(0)
                        End Select

                    End If
                End With

            ' The per-row pass runs only under type 2017 when the lookup returns an empty string.
            ' Otherwise this mode changes nothing.
            Case mdlMe.GEnumExpCalcMode.eSuidou
                'äÆê¨å†ìØëÊïÒãÔÅ{çƒévíZÅ{ósåüìdégópÇ…Ç©Ç©ÇÈîwñ{ä˙ï˚éÆçœåvé–óÒÇÃèÍçá
                If (mnPlaceHoseiType = 2017 _
                        AndAlso gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses " &
                            "WHERE Big=" & ThatsNullNum(meExpTemp, 0).ToString & " AND " &
                                  "Mdl=27 AND " &
                                  "Sml=-1") = "") Then
                    'Ç∑Ç◊Çƒïsâ¬Ç…ê›íË
                    SetGridTextEffect(GridBasyo, 0, 0,
                                      GridBasyo.Rows.Count - 1, GridBasyo.Cols.Count - 1,
                                      TextEffectEnum.Flat)
                    ' Resets every row to the usable style first, so only rows greyed by the pass
                    ' below stay grey.
                    SetGridForeColor(GridBasyo, 0, 0,
                                     GridBasyo.Rows.Count - 1, GridBasyo.Cols.Count - 1, SystemColors.WindowText)

                    'î{ä˙ï˚éÆçœåvé–éÊìæëŒè€äOçÄñºÇÃçÏê¨
                    Dim bDougyouTaisyou As Boolean
                    ' Only rows with Sml 7 are affected, and they are greyed only when nOpt is 3.
                    Select Case nOpt
                        Case 3 '//ê˛ìÆ
                            bDougyouTaisyou = False
                        Case Else
                            bDougyouTaisyou = True
                    End Select

                    'é¿ç€Ç…É{Å[ÉãÇÃãwñ{çXêV
                    For iLoop As Integer = GridBasyo.Rows.Fixed To GridBasyo.Rows.Count - 1
                        Dim nSml As Integer = ThatsNullInt(GridBasyo.Item(iLoop, "Sml"))
                        Dim bDisability As Boolean = False

                        Select Case nSml
                            Case 7
                                bDisability = Not bDougyouTaisyou '//à„ìÆèàóù
                        End Select

                        If bDisability Then
                            SetGridTextEffect(GridBasyo, iLoop, 0,
                                              iLoop, GridBasyo.Cols.Count - 1, TextEffectEnum.Inset)
                            SetGridForeColor(GridBasyo, iLoop, 0,
                                             iLoop, GridBasyo.Cols.Count - 1, SystemColors.ControlDark)
                            If GridBasyo.Row = iLoop Then MoveGridBasyoRowOffGreyed(iLoop)
                        End If
                    Next iLoop
                    ' ChangeGridOpt runs once after the pass, seeing whatever row the helper left
                    ' selected.
                    ChangeGridOpt(GridBasyo)
                    SetColImage(GridBasyo)
                End If

        End Select

        ' Clears any error that On Error Resume Next skipped, so it is not left in Err after the
        ' method returns.
        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Moves GridBasyo's cursor off the greyed row iLoop: one row down, or, on the last row, back up
    ''' to the nearest row that is not greyed.
    ''' </summary>
    Private Sub MoveGridBasyoRowOffGreyed(ByVal iLoop As Integer)
        ' Stepping down does not check the next row. Callers walk the rows in increasing order, so
        ' the next row is checked on the following iteration and stepped past again if it is
        ' greyed.
        If iLoop < GridBasyo.Rows.Count - 1 Then
            GridBasyo.Row = iLoop + 1
        Else
            ' A row counts as greyed only if its fore colour is ControlDark, so this must match
            ' the colour that callers use when greying. If every row above is greyed, the cursor
            ' stays where it was.
            For jLoop As Integer = iLoop - 1 To GridBasyo.Rows.Fixed Step -1
                If GetGridCellForeColor(GridBasyo, jLoop) <> SystemColors.ControlDark Then GridBasyo.Row = jLoop : Exit For
            Next jLoop
        End If
    End Sub

    ''' <summary>
    ''' Only clicks in GridKousyu reach ChangeGridOpt from this file; a keyboard move in GridKousyu
    ''' does not.
    ''' </summary>
    Private Sub GridKousyu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridKousyu.Click
        On Error Resume Next

        ChangeGridOpt(GridKousyu)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Handling AfterRowColChange as well as Click means cursor moves made without the mouse also
    ''' reach ChangeGridOpt.
    ''' </summary>
    Private Sub GridAnything_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles GridAnything.AfterRowColChange
        On Error Resume Next

        ChangeGridOpt(GridAnything)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

    Private Sub GridAnything_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridAnything.Click
        On Error Resume Next

        ChangeGridOpt(GridAnything)

        If Err.Number Then
            Err.Clear()
        End If
    End Sub

End Class
