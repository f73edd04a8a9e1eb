' Computes correction factors for the expense calculation and rebuilds a per-slot aggregation
' table, using lookup data already held in memory. Get_経費の補正率の取得 walks through each enabled
' setting in mnExp. For each one it builds a DataTable.Select filter on the Big, Mdl and Sml
' columns of dtExp, taking Big from geExp, and copies Field1 of the first matching row into each
' of the four mtExpPer slots whose mtExpCalcMode entry is eCalc. GetKeihiPerPlaceHosei2020
' supplies the place factor when mnPlaceHoseiType is 2020 in eKokudo mode. Exp_合算経費の取得 separately
' scans gclsDataExp and refills m合算. Results are written only to this shared state and never
' returned.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports EldeBex.MinPrice2023.ClasExpGenba
Imports EldeBex.MinPrice2023.MdlConst

Imports EldeBex.MinPrice2023.MdlDatabase
Imports EldeBex.MinPrice2023.MdlExpCalc
Imports EldeBex.MinPrice2023.mdlMe
Imports EldeBex.MinPrice2023.MdlProject
Imports EldeBex.MinPrice2023.MdlWindowState
Imports MCB702
Partial Friend Class ClassExpKokudo

    ''' <summary>
    ''' Every block below follows one pattern. When the setting's Used flag is off, the block is
    ''' skipped or resets the factor. Otherwise it looks up one row and writes its Field1 to each
    ''' slot 0 to 3 whose calc mode for that expense group is eCalc. Slots in any other mode keep
    ''' the value they already hold. The blocks run in order and share sSQL and drRows, so each
    ''' block assigns sSQL before it calls Select.
    ''' </summary>
    Public Sub Get_経費の補正率の取得()
        ' A runtime error jumps to ErrorHandler and skips every later block. Factors already
        ' written by earlier blocks stay in mtExpPer, and the user sees a single message box.
        On Error GoTo ErrorHandler
        Dim sSQL As String = ""
        Dim drRows() As DataRow
        ' Carries the 契約保証 rate from its lookup to the slot loop. It starts at 0 and stays 0 when
        ' no row matches.
        Dim decReturn As Decimal

        '工事場所区分補正
        If mnExp.共通仮設費.工事場所区分.Used Then
            ' Under the 2020 place correction in eKokudo mode, the value comes from the Mdl 1005
            ' table through GetKeihiPerPlaceHosei2020, with a remapped Sml key. It does not come
            ' from the Mdl 5 row keyed by the raw 工事場所区分 value.
            If mnPlaceHoseiType = 2020 AndAlso geExp = GEnumExpCalcMode.eKokudo Then
                Dim decPlace As Decimal = GetKeihiPerPlaceHosei2020(5)
                Dim i As Integer
                For i = 0 To 3
                    If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then mtExpPer(i).共通仮設費.工事場所区分 = decPlace
                Next i
            Else
                ' Example: if geExp converts to 1 and 工事場所区分 is 3, the filter is "[Big] = 1 AND
                ' [Mdl] = 5 AND [Sml] = 3 ". The values are concatenated as numbers, so no quoting
                ' is needed.
                sSQL = "[Big] = " & CInt(geExp) &
                                       " AND [Mdl] = " & 5 &
                                       " AND [Sml] = " & mnExp.共通仮設費.工事場所区分.Value & " "

                ' Only drRows(0) is read, so if several rows share a key, the row order of dtExp
                ' decides which Field1 is used.
                drRows = dtExp.Select(sSQL)
                ' When no row matches, every slot keeps its previous value. This block also has no
                ' reset branch when Used is off.
                If Not drRows Is Nothing Then
                    If drRows.Length > 0 Then
                        Dim i As Integer
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                                '国土交通省
                                If geExp = GEnumExpCalcMode.eTosi And mnExp.共通仮設費.工種区分.Value = 7 Then
                                    mtExpPer(i).共通仮設費.工事場所区分 = 0 'geTosiGensya(MDB_GESYA.eSeba) だと 土木事業では GEnumGensyaが無い
                                Else
                                    mtExpPer(i).共通仮設費.工事場所区分 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                                End If
                            End If
                        Next i
                    End If
                End If
            End If

        End If

        '海上輸送加算率
        If mnExp.共通仮設費.海上輸送.Used And mnExp.共通仮設費.海上輸送.Value > 0 Then
            ' Runs only when 海上輸送 is used with a positive value. The Sml key comes from 工種区分, not
            ' from the 海上輸送 value, so the rate found depends on the work type.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 11 &
                                   " AND [Sml] = " & mnExp.共通仮設費.工種区分.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).共通仮設費.海上輸送 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        End If

        '維持補正
        If mnExp.共通仮設費.維持補正.Used Then
            ' Keyed directly by the 維持補正 value. With the setting unused, slots are left untouched
            ' rather than reset.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 14 &
                                   " AND [Sml] = " & mnExp.共通仮設費.維持補正.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).共通仮設費.維持補正 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        End If

        '大都市補正
        If mnExp.共通仮設費.大都市補正.Used Then
            ' Uses Mdl 27 for 共通仮設費. The matching 現場管理費 lookup further down uses Mdl 28 with its
            ' own 大都市補正 value.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 27 &
                                   " AND [Sml] = " & mnExp.共通仮設費.大都市補正.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).共通仮設費.大都市補正 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            ' Unlike the earlier blocks, an unused 大都市補正 resets all four slots to 1 regardless of
            ' calc mode, so fixed-mode slots are overwritten here too.
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).共通仮設費.大都市補正 = 1
            Next i
        End If

        '被災地労働加算率
        If mnExp.共通仮設費.被災地労働.Used Then
            ' Mdl 34 for 共通仮設費. The unused case below resets all four slots to 1.0 in the same way
            ' as 大都市補正.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 34 &
                                   " AND [Sml] = " & mnExp.共通仮設費.被災地労働.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).共通仮設費.被災地労働 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).共通仮設費.被災地労働 = 1.0
            Next i
        End If

        '市街地の特別な考慮に基づく特別処置補正係数
        If mnExp.共通仮設費.市街地特別.Used Then
            ' Same lookup-or-reset pattern keyed by 市街地特別, using Mdl 38. The 現場管理費 counterpart
            ' uses Mdl 39.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 38 &
                                   " AND [Sml] = " & mnExp.共通仮設費.市街地特別.Value & " "

            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).共通仮設費.市街地特別 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).共通仮設費.市街地特別 = 1.0
            Next i
        End If

        '国土交通省
        '週休２日補正係数
        If mnExp.共通仮設費.週休２日.Used Then
            ' The 共通仮設費 週休２日 factor picks its table from 現場管理費.週休２日種別, the same kind setting the
            ' 現場管理費 block reads later. Kinds 0 and 2 look up Mdl 47 and 1106, while kinds 1 and 3
            ' leave sSQL empty.
            If mnExp.現場管理費.週休２日種別.Used Then
                Select Case mnExp.現場管理費.週休２日種別.Value
                    Case 0 '国交省積み上げ
                        sSQL = "[Big] = " & CInt(geExp) &
                                " AND [Mdl] = " & 47 &
                                " AND [Sml] = " & mnExp.共通仮設費.週休２日.Value & " "
                    Case 1 '国交省 旧補正係数方式
                        sSQL = ""
                    Case 2 '道
                        sSQL = "[Big] = " & CInt(geExp) &
                                " AND [Mdl] = " & 1106 &
                                " AND [Sml] = " & mnExp.共通仮設費.週休２日.Value & " "
                    Case 3 '道旧補正係数方式
                        sSQL = ""
                End Select
                ' An empty sSQL means this kind has no 共通仮設費 table. All four slots then get 1.0
                ' regardless of calc mode, and Select is not run.
                If sSQL <> "" Then
                    drRows = dtExp.Select(sSQL)
                    If Not drRows Is Nothing Then
                        If drRows.Length > 0 Then
                            Dim i As Integer
                            For i = 0 To 3
                                If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                                    mtExpPer(i).共通仮設費.週休２日 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                                End If
                            Next i
                        End If
                    End If
                Else
                    Dim i As Integer
                    For i = 0 To 3
                        mtExpPer(i).共通仮設費.週休２日 = 1.0
                    Next i
                End If
            Else
                ' Without a 週休２日種別 setting, the lookup falls back to Mdl 47, the same table kind 0
                ' uses.
                sSQL = "[Big] = " & CInt(geExp) &
                        " AND [Mdl] = " & 47 &
                        " AND [Sml] = " & mnExp.共通仮設費.週休２日.Value & " "
                drRows = dtExp.Select(sSQL)
                If Not drRows Is Nothing Then
                    If drRows.Length > 0 Then
                        Dim i As Integer
                        For i = 0 To 3
                            If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                                mtExpPer(i).共通仮設費.週休２日 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                            End If
                        Next i
                    End If
                End If
            End If
        Else
            ' With 週休２日 unused, all four slots are reset to 1.0, including slots not in eCalc
            ' mode.
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).共通仮設費.週休２日 = 1.0
            Next i
        End If
        'ICT導入補正係数
        '普通計算方式のみ対象
        If mnExp.共通仮設費.ICT.Used Then
            ' ICT uses Mdl 32 here and Mdl 31 for 現場管理費. Both reset to 1.0 in every slot when
            ' unused.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 32 &
                                   " AND [Sml] = " & mnExp.共通仮設費.ICT.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).共通仮設費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).共通仮設費.ICT = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).共通仮設費.ICT = 1.0
            Next i
        End If

        'ImageUp対応 2019/08/26
        '工事場所区分補正
        If mDisp.ImageUp.Value Then
            ' This block is gated by the display flag mDisp.ImageUp rather than a Used flag. Slots
            ' are filtered by mtExpCalcMode(i).ImageUp, and the key comes from
            ' mnExp.ImageUp.工事場所区分 with Mdl 6.
            sSQL = "[Big] = " & CInt(geExp) &
                                    " AND [Mdl] = " & 6 &
                                    " AND [Sml] = " & mnExp.ImageUp.工事場所区分.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).ImageUp = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).ImageUp.工事場所区分 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        End If

        '工事場所区分補正
        If mnExp.現場管理費.工事場所区分.Used Then
            ' Same 2020 path as the 共通仮設費 block, but with nMdl 4, so the helper reads Mdl 1004.
            ' The helper still builds its Sml key from 共通仮設費.工事場所区分 and 共通仮設費.工種区分, not from the
            ' 現場管理費 settings.
            If mnPlaceHoseiType = 2020 AndAlso geExp = GEnumExpCalcMode.eKokudo Then
                Dim decPlace As Decimal = GetKeihiPerPlaceHosei2020(4)
                Dim i As Integer
                For i = 0 To 3
                    If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then mtExpPer(i).現場管理費.工事場所区分 = decPlace
                Next i
            Else

                ' Non-2020 path keyed by 現場管理費.工事場所区分 with Mdl 4. Unmatched keys leave the slots
                ' unchanged.
                sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 4 &
                                   " AND [Sml] = " & mnExp.現場管理費.工事場所区分.Value & " "

                drRows = dtExp.Select(sSQL)
                If Not drRows Is Nothing Then
                    If drRows.Length > 0 Then
                        Dim i As Integer
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                                mtExpPer(i).現場管理費.工事場所区分 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                            End If
                        Next i
                    End If
                End If
            End If
        End If

        '砂防補正
        If mnExp.現場管理費.砂防補正.Used Then
            ' 砂防補正 uses Mdl 13. It has no reset branch, so an unused setting leaves prior values
            ' in place.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 13 &
                                   " AND [Sml] = " & mnExp.現場管理費.砂防補正.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).現場管理費.砂防補正 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        End If

        '大都市補正
        If mnExp.現場管理費.大都市補正.Used Then
            ' Mdl 28 lookup for 現場管理費. The Else below resets every slot to 1, matching the 共通仮設費
            ' handling.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 28 &
                                   " AND [Sml] = " & mnExp.現場管理費.大都市補正.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).現場管理費.大都市補正 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).現場管理費.大都市補正 = 1
            Next i
        End If

        '時期補正
        If mnExp.現場管理費.時期補正.Used Then
            ' 20200306 修正（道の場合は時期が変わると調査結果が替わる Imageup）
            If gclsDataExp.FindFirst(CInt(geExp), 21, -999999, -999999, 0) Then
                ' 時期補正 does not use dtExp. gclsDataExp.FindFirst, with Big from geExp and Mdl 21,
                ' reports whether a record was found, and its Result is copied only on a match.
                ' Otherwise the slots keep their old value.
                Dim i As Integer
                For i = 0 To 3
                    If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                        mtExpPer(i).現場管理費.時期補正 = gclsDataExp.Result
                    End If
                Next i
            End If
        End If

        '被災地労働加算率
        If mnExp.現場管理費.被災地労働.Used Then
            ' Mdl 33 for 現場管理費. The unused case resets all slots to 1.0 regardless of calc mode.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 33 &
                                   " AND [Sml] = " & mnExp.現場管理費.被災地労働.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).現場管理費.被災地労働 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).現場管理費.被災地労働 = 1.0
            Next i
        End If

        '市街地の特別な考慮に基づく特別処置補正係数
        If mnExp.現場管理費.市街地特別.Used Then
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 39 &
                                   " AND [Sml] = " & mnExp.現場管理費.市街地特別.Value & " "

            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).現場管理費.市街地特別 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).現場管理費.市街地特別 = 1.0
            Next i
        End If


        '週休２日補正係数
        If mnExp.現場管理費.週休２日.Used Then
            ' For 現場管理費, each kind from 0 to 3 has its own table: Mdl 46, 1102, 1105 and 1107.
            ' Unlike the 共通仮設費 branch, none of them leads to a 1.0 reset.
            If mnExp.現場管理費.週休２日種別.Used Then
                Select Case mnExp.現場管理費.週休２日種別.Value
                    Case 0 '国交省積み上げ
                        sSQL = "[Big] = " & CInt(geExp) &
                             " AND [Mdl] = " & 46 &
                             " AND [Sml] = " & mnExp.現場管理費.週休２日.Value & " "
                    Case 1 '国交省
                        sSQL = "[Big] = " & CInt(geExp) &
                             " AND [Mdl] = " & 1102 &
                             " AND [Sml] = " & mnExp.現場管理費.週休２日.Value & " "
                    Case 2 '道
                        sSQL = "[Big] = " & CInt(geExp) &
                             " AND [Mdl] = " & 1105 &
                             " AND [Sml] = " & mnExp.現場管理費.週休２日.Value & " "
                    Case 3 '道
                        sSQL = "[Big] = " & CInt(geExp) &
                             " AND [Mdl] = " & 1107 &
                             " AND [Sml] = " & mnExp.現場管理費.週休２日.Value & " "
                End Select
                drRows = dtExp.Select(sSQL)
                If Not drRows Is Nothing Then
                    If drRows.Length > 0 Then
                        Dim i As Integer
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                                mtExpPer(i).現場管理費.週休２日 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                            End If
                        Next i
                    End If
                End If
            Else
                ' With no kind setting, the lookup falls back to Mdl 46, the same table kind 0
                ' uses.
                sSQL = "[Big] = " & CInt(geExp) &
                         " AND [Mdl] = " & 46 &
                         " AND [Sml] = " & mnExp.現場管理費.週休２日.Value & " "
                drRows = dtExp.Select(sSQL)
                If Not drRows Is Nothing Then
                    If drRows.Length > 0 Then
                        Dim i As Integer
                        For i = 0 To 3
                            If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                                mtExpPer(i).現場管理費.週休２日 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                            End If
                        Next i
                    End If
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).現場管理費.週休２日 = 1.0
            Next i
        End If

        'ICT導入補正係数
        '普通計算方式のみ対象
        If mnExp.現場管理費.ICT.Used Then
            ' Mdl 31 lookup keyed by the 現場管理費 ICT value, gated by the 現場管理費 calc mode.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 31 &
                                   " AND [Sml] = " & mnExp.現場管理費.ICT.Value & " "
            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).現場管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).現場管理費.ICT = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        Else
            Dim i As Integer
            For i = 0 To 3
                mtExpPer(i).現場管理費.ICT = 1.0
            Next i
        End If

        '国土交通省
        '一般管理費率
        '前払金
        '国土交通省


        If mnExp.一般管理費.前払金.Used Then
            ' 前払金 uses Mdl 7 and is written only to slots whose 一般管理費 mode is eCalc. It has no
            ' reset branch when unused.
            sSQL = "[Big] = " & CInt(geExp) &
                                   " AND [Mdl] = " & 7 &
                                   " AND [Sml] = " & mnExp.一般管理費.前払金.Value & " "

            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).一般管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).一般管理費.前払金 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        End If

        '契約保証費率
        If mnExp.一般管理費.契約保証.Used Then
            ' The rate is read once into decReturn, before the calc-mode gate is chosen, so both
            ' branches below write the same value.
            sSQL = "[Big] = " & CInt(geExp) &
                    " AND [Mdl] = " & 10 &
                    " AND [Sml] = " & mnExp.一般管理費.契約保証.Value & ""

            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then decReturn = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
            End If
            ' When 契約保証費別記 is off, the rate follows the 一般管理費 calc mode. When it is on, the rate
            ' follows the separate 契約保証費 mode. In both cases it is stored in
            ' mtExpPer(i).一般管理費.契約保証.
            If mnExp.一般管理費.契約保証費別記.Used = False Then
                Dim i As Integer
                For i = 0 To 3
                    If mtExpCalcMode(i).一般管理費 = GEnumExpCalcFixedMode.eCalc Then
                        mtExpPer(i).一般管理費.契約保証 = decReturn
                    End If
                Next i
            Else
                Dim i As Integer
                For i = 0 To 3
                    If mtExpCalcMode(i).契約保証費 = GEnumExpCalcFixedMode.eCalc Then
                        mtExpPer(i).一般管理費.契約保証 = decReturn
                    End If
                Next i
            End If
        End If

        '国土交通省
        '機械間接費率
        '機器管理費計上時期補正
        If mnExp.機器間接費.機器管理補正.Used Then
            ' Mdl 37 lookup. Slots are gated by mtExpCalcMode(i).機器管理費, and the value is written
            ' into 機器間接費.機器管理補正.
            sSQL = "[Big] = " & CInt(geExp) &
                    " AND [Mdl] = " & 37 &
                    " AND [Sml] = " & mnExp.機器間接費.機器管理補正.Value & ""

            drRows = dtExp.Select(sSQL)
            If Not drRows Is Nothing Then
                If drRows.Length > 0 Then
                    Dim i As Integer
                    For i = 0 To 3
                        If mtExpCalcMode(i).機器管理費 = GEnumExpCalcFixedMode.eCalc Then
                            mtExpPer(i).機器間接費.機器管理補正 = MdlProc.ThatsNullNum(drRows(0).Item("Field1"), 0)
                        End If
                    Next i
                End If
            End If
        End If

' Normal completion also falls through to this label. Err.Number is then 0, so no message appears.
ErrorHandler:

        '例外が発生した時の処理
        If Err.Number <> 0 Then
            MsgBox("経費の補正率の取得中にエラーが発生しました" & vbCrLf & vbCrLf & Err.Number & " " & Err.Description, vbOKOnly, "エラーメッセージ")
            ' Clearing here means the caller sees Err.Number 0 after a reported failure.
            Err.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Returns the 2020 place correction factor from the table at Mdl nMdl + 1000, with an Sml key
    ''' chosen from 工事場所区分 and, for some place classes, 工種区分. Returns 0 when mnPlaceHoseiType is not
    ''' 2020 or no row matches, because the function result is never assigned on those paths.
    ''' </summary>
    Private Function GetKeihiPerPlaceHosei2020(nMdl As Integer) As Decimal

        ' An error continues at the next statement and is cleared at the end, so callers never see
        ' it. If the Select itself fails, tRow stays Nothing and the result remains 0.
        On Error Resume Next

        Dim nKKeisu As Integer

        If mnPlaceHoseiType = 2020 Then

            ' The default key is the raw place class. Only the eKokudo branch below remaps it;
            ' other modes, including the empty eRindou case, keep this value.
            nKKeisu = mnExp.共通仮設費.工事場所区分.Value ' geKKeisu

            Select Case geExp
                Case GEnumExpCalcMode.eKokudo
                    ' Place classes 1, 3 and 5 split further by 工種区分. Work types 7, 10, 11 and 22
                    ' map to 10, 11 and 9 respectively, and class 5 with work type 5 maps to 8.
                    ' Classes 2, 4, 6 and 7 map to themselves, and any other class keeps its raw
                    ' value.
                    Select Case mnExp.共通仮設費.工事場所区分.Value
                        Case 1 'geKokudoKjn.eGai
                            Select Case mnExp.共通仮設費.工種区分.Value
                                Case 7, 10, 11, 22
                                    nKKeisu = 10 ' geKokudoKjn.eFukugouGaiChi2018
                                Case Else
                                    nKKeisu = 1 ' geKokudoKjn.eGai
                            End Select
                        Case 2 'geKokudoKjn.eChuu
                            nKKeisu = 2 ' geKokudoKjn.eChuu
                        Case 3 'geKokudoKjn.eNai
                            Select Case mnExp.共通仮設費.工種区分.Value
                                Case 7, 10, 11, 22
                                    nKKeisu = 11 ' geKokudoKjn.eFukugouNaiChi2018
                                Case Else
                                    nKKeisu = 3 ' geKokudoKjn.eNai
                            End Select
                        Case 4 'geKokudoKjn.eYama
                            nKKeisu = 4 ' geKokudoKjn.eYama
                        Case 5 'geKokudoKjn.eSanson
                            Select Case mnExp.共通仮設費.工種区分.Value
                                Case 7, 10, 11, 22
                                    nKKeisu = 9 ' geKokudoKjn.eFukugouSanson2018
                                Case 5
                                    nKKeisu = 8 ' geKokudoKjn.eKKKaan
                                Case Else
                                    nKKeisu = 5 ' geKokudoKjn.eSanson
                            End Select
                        Case 6 'geKokudoKjn.eYousuiti
                            nKKeisu = 6 ' geKokudoKjn.eYousuiti
                        Case 7 'geKokudoKjn.eKita
                            nKKeisu = 7 ' geKokudoKjn.eKita
                    End Select
                Case GEnumExpCalcMode.eRindou
            End Select

            ' Example: with nMdl 5, place class 3 and 工種区分 11, nKKeisu is 11 and the filter
            ' becomes "[Big]=" plus geExp's number, " And [Mdl]=1005 AND [Sml]=11".
            Dim tRow() As DataRow = dtExp.Select("[Big]=" & CInt(geExp) & " And [Mdl]=" & (nMdl + 1000).ToString & " AND [Sml]=" & nKKeisu.ToString)

            If tRow IsNot Nothing AndAlso tRow.Length > 0 Then
                GetKeihiPerPlaceHosei2020 = MdlProc.ThatsNullNum(tRow(0).Item("Field1"), 0)
            End If
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Function

    ''' <summary>
    ''' Refills m合算 from the gclsDataExp records found with Big from geExp and Mdl 70. Each record's
    ''' Kind selects a slot from 0 to 3, its Result becomes 直接工事費, and 合算 is True when that amount
    ''' is nonzero. Records whose Kind is outside 0 to 3 are ignored, and a later record with the
    ''' same Kind overwrites an earlier one.
    ''' </summary>
    Public Sub Exp_合算経費の取得()

        On Error Resume Next

        ' Clearing first leaves any slot without a record at its default values, 0 and False.
        Array.Clear(m合算, 0, m合算.Length)

        'Mdl 70 直接工事費
        gclsDataExp.FindFirst(CInt(geExp), 70, -1, -999999, 0)
        ' FindNext, called with the same arguments, advances the search. The loop ends once
        ' NoMatch becomes True.
        Do While gclsDataExp.NoMatch = False

            If gclsDataExp.Kind >= 0 And gclsDataExp.Kind <= 3 Then

                m合算(gclsDataExp.Kind).直接工事費 = gclsDataExp.Result

                ' Example: a Result of 0 sets 合算 to False, and a Result of 1500 sets it to True.
                Select Case m合算(gclsDataExp.Kind).直接工事費

                    Case 0
                        m合算(gclsDataExp.Kind).合算 = False

                    Case Else
                        m合算(gclsDataExp.Kind).合算 = True

                End Select

            End If

            gclsDataExp.FindNext(CInt(geExp), 70, -1, -999999)

        Loop

        ' On any error, the partly filled table is cleared rather than left half updated, and the
        ' error is then cleared.
        If Err.Number <> 0 Then
            Array.Clear(m合算, 0, m合算.Length)
            Err.Clear()
        End If

    End Sub

End Class
