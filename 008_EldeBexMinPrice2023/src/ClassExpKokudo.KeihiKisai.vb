' Fills the expense rows of the on-screen grids with amounts and rates for four price columns.
' Set_経費記載 walks the grid rows from GetExpCalcGridBeginRow to GetExpCalcGridEndRow and reads each
' row's expense code. It copies the matching values from mtExpPrice, mtExpPer, m積上, mtTargetPrice
' and mDisp into FormHead's GridHead1/GridHead2 or into dlgExpRateTemp.gridWord, depending on
' MeSumFlg; eMultiple writes nothing. Some rows are also shown or hidden through
' SetGridHeadHideExplLine. The 工事価格 row is remembered, and after the scan each column's
' price-correction entry from mn金額訂正の方法 is written against it; errors are suppressed throughout
' and cleared before returning.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class ClassExpKokudo

    ''' <summary>
    ''' Computes nothing of its own beyond a few in-place sums; it reads the price, rate, target and
    ''' display arrays as they stand, so they should hold current results before this is called.
    ''' </summary>
    Public Sub Set_経費記載()

        ' Row number of the 工事価格 line; it stays 0 when no such row is in the scanned range, and
        ' that 0 is still passed to Write_金額訂正の調整費を書く after the loop.
        Dim Row補正Yosan As Integer

        Dim i As Integer
        Dim Index As Integer

        Dim Buf As Decimal

        Dim bUsed As Boolean

        ' bUsed is True and serves as the Case value that matches IsUsed = True in the 消費税前値引き
        ' branches below.
        bUsed = True

        ' From here any failing statement, such as a write to a missing grid column or an
        ' out-of-range array index, is skipped and execution goes on with the next one, so one bad
        ' cell does not stop the remaining rows.
        On Error Resume Next

        Dim sRowBegin, sRowEnd As Integer
        ' The scan covers both the begin and the end row.
        sRowBegin = MdlExpCalc.GetExpCalcGridBeginRow()
        sRowEnd = MdlExpCalc.GetExpCalcGridEndRow()
        Dim BunRow As Decimal
        For i = sRowBegin To sRowEnd
            ' The row's expense code picks which values go into it; an empty code is read as 0.
            Select Case ThatsNullNum(GetExpCalcGridReCode(i), 0)
                Case GEnum見積経費記号.Ｈ_直接工事費
                    ' Index 0 to 3 walks the four price columns, and every array read below is
                    ' indexed the same way.
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' In eMit mode logical row i maps to header-grid row i*2-1, so row
                                ' 4 writes grid row 7; the column comes from GetColHead1 for
                                ' eTotal1 and the current Index.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).直接工事費
                                With m補正(Index).共通仮設費
                                    ' When the calculated direct cost differs from its target, the
                                    ' target is shown in full-width parentheses in the eOut2 cell;
                                    ' otherwise the cell is cleared so text from an earlier call
                                    ' does not remain.
                                    If mtExpPrice(Index).直接工事費 <> mtTargetPrice(Index).直接工事費 Then
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = "（" & TenChaun(mtTargetPrice(Index).直接工事費) & "）"
                                    Else
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = ""
                                    End If
                                End With
                            Case GEnumExpSumFlg.eMultiple
                            ' Only eTemp writes this row to the dialog; any other MeSumFlg value
                            ' besides eMit and eMultiple leaves it untouched, unlike later rows
                            ' that use Case Else.
                            Case GEnumExpSumFlg.eTemp
                                ' The dialog grid uses logical row i directly, with columns named
                                ' Total0 to Total3.
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).直接工事費
                        End Select
                    Next


                '****** 経費項目の金額 ******
                Case GEnum見積経費記号.Ｈ_共通仮設費
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).共通仮設費
                                ' The rate is formatted to two decimals, padded with spaces on the
                                ' left and cut to its last six characters before the percent sign:
                                ' 8.5 becomes "8.50" and then "  8.50％"; a value of seven or more
                                ' characters, such as 1234.50, loses its leading characters.
                                FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = Right("      " & FormatNumericDecimal(mtExpPer(Index).共通仮設費.全体率, "0.00"), 6) & "％"
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                ' Every flag other than eMit and eMultiple lands here, writing the
                                ' amount to the Total column and the bare two-decimal rate, with
                                ' no padding or percent sign, to the Ritu column.
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).共通仮設費
                                dlgExpRateTemp.gridWord.Item(i, "Ritu" & Index) = FormatNumericDecimal(mtExpPer(Index).共通仮設費.全体率, "0.00")

                        End Select
                    Next


                Case GEnum見積経費記号.Ｈ_イメージアップ
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        ' In eMit mode the image-up row is hidden when mDisp.ImageUp is off and
                        ' shown when it is on.
                        MdlExpCalc.SetGridHeadHideExplLine(i, Not mDisp.ImageUp.Value)
                    End If
                    ' With the flag off no amounts are written, so these cells keep whatever they
                    ' held before.
                    If mDisp.ImageUp.Value Then
                        For Index = 0 To 3
                            Select Case MeSumFlg
                                Case GEnumExpSumFlg.eMit
                                    FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).ImageUp
                                    ' Unlike the other rate cells, this one ends with a space
                                    ' after the percent sign.
                                    FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = Right("      " & FormatNumericDecimal(mtExpPer(Index).ImageUp.全体率, "0.00"), 6) & "％ "
                                Case GEnumExpSumFlg.eMultiple
                                Case Else
                                    dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).ImageUp
                                    dlgExpRateTemp.gridWord.Item(i, "Ritu" & Index) = FormatNumericDecimal(mtExpPer(Index).ImageUp.全体率, "0.00")
                            End Select
                        Next
                    End If
                Case GEnum見積経費記号.Ｈ_共通仮設費_積上_rpt
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' Only the accumulated amount is written for this row; no rate
                                ' cell is set.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = m積上(Index).共通仮設費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = m積上(Index).共通仮設費
                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_共通仮設費計_rpt
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' The subtotal is the rate-based cost plus the accumulated cost
                                ' plus the image-up amount, e.g. 1,000 + 200 + 50 = 1,250;
                                ' image-up is added even when its own row is hidden.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).共通仮設費 + m積上(Index).共通仮設費 + mtExpPrice(Index).ImageUp
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).共通仮設費 + m積上(Index).共通仮設費 + mtExpPrice(Index).ImageUp
                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_純工事費

                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit

                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).純工事費
                                With m補正(Index).現場管理費
                                    ' Same target comparison as for direct cost, applied to 純工事費.
                                    If mtExpPrice(Index).純工事費 <> mtTargetPrice(Index).純工事費 Then
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = "（" & TenChaun(mtTargetPrice(Index).純工事費) & "）"
                                    Else
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = ""
                                    End If
                                End With
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).純工事費

                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_現場管理費_rpt
                    For Index = 0 To 3
                        ' Buf holds the overall 現場管理費 rate so both display branches format the
                        ' same value.
                        Buf = mtExpPer(Index).現場管理費.全体率
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).現場管理費
                                FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = Right("      " & FormatNumericDecimal(Buf, "0.00"), 6) & "％"
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).現場管理費
                                dlgExpRateTemp.gridWord.Item(i, "Ritu" & Index) = FormatNumericDecimal(Buf, "0.00")
                        End Select
                    Next




                ' Accumulated site-management amount only, with no rate.
                Case GEnum見積経費記号.Ｈ_現場管理費_積上_rpt
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = m積上(Index).現場管理費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = m積上(Index).現場管理費
                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_機器間接費 ' 2014/08
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        ' In eMit mode this row's visibility follows the mDisp.機器間接費 flag.
                        MdlExpCalc.SetGridHeadHideExplLine(i, Not mDisp.機器間接費.Value)

                    End If
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' Amounts are written whether or not the row is visible.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).機器間接費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).機器間接費

                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_技術者間接費 ' 2014/08
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        ' This row and the 機器管理費 row test the same mDisp.機器間接費 flag, so all three
                        ' rows show or hide together.
                        MdlExpCalc.SetGridHeadHideExplLine(i, Not mDisp.機器間接費.Value)

                    End If
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).技術者間接費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).技術者間接費

                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_機器管理費_rpt
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        MdlExpCalc.SetGridHeadHideExplLine(i, Not mDisp.機器間接費.Value)
                    End If
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).機器管理費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).機器管理費
                        End Select
                    Next


                '****** 経費項目の金額 ******
                Case GEnum見積経費記号.Ｈ_現場管理費計_rpt
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' The site-management total is the rate-based plus the accumulated
                                ' amount, e.g. 3,000 + 400 = 3,400.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).現場管理費 + m積上(Index).現場管理費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).現場管理費 + m積上(Index).現場管理費

                        End Select
                    Next


                Case GEnum見積経費記号.Ｈ_工事原価
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).工事原価
                                With m補正(Index).一般管理費
                                    ' Same target comparison, applied to 工事原価.
                                    If mtExpPrice(Index).工事原価 <> mtTargetPrice(Index).工事原価 Then
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = "（" & TenChaun(mtTargetPrice(Index).工事原価) & "）"
                                    Else
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = ""
                                    End If
                                End With
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).工事原価

                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_一般管理費
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).一般管理費 + BunRow
                                ' Same six-character padded rate layout as the other rate cells.
                                FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = Right("      " & FormatNumericDecimal(mtExpPer(Index).一般管理費.全体率, "0.00"), 6) & "％"
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).一般管理費 + BunRow
                                dlgExpRateTemp.gridWord.Item(i, "Ritu" & Index) = FormatNumericDecimal(mtExpPer(Index).一般管理費.全体率, "0.00")
                        End Select
                    Next

                'ｈ23 4-2 一般管理費の分類 2012/11
                Case GEnum見積経費記号.Ｈ_一般管理費_rpt
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' Accumulated general administrative amount only, with no rate.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = m積上(Index).一般管理費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = m積上(Index).一般管理費
                        End Select
                    Next

                '*** [2016/09
                Case GEnum見積経費記号.Ｈ_消費税前値引き
                    ''' 表示しないように「消費税額の下の行に出している値引きのことではなく、直接工事費と経費の下に行を追加して云々
                    ''' 「消費税前値引き」という新しい行を作るのが正解なのです。
                    ''' ですから消費税額の下を隠してはいけないのです。末尾を隠す扱いしました。
                    ''' 消費税額の行は常に表示されることになりました。
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        ''' 末尾行
                        Dim bCheck As Boolean = True
                        ' bCheck stays True, hiding the row, only when none of the four columns
                        ' has 消費税前値引き in use; a single used column makes it visible.
                        For Index = 0 To 3
                            Select Case mDisp.消費税前値引き(Index).IsUsed
                                Case bUsed
                                    bCheck = False
                            End Select
                        Next
                        MdlExpCalc.SetGridHeadHideExplLine(i, bCheck)
                    End If

                    For Index = 0 To 3
                        ' Used columns show their discount amount through TenChaun and the text
                        ' sStr after eight spaces.
                        Select Case mDisp.消費税前値引き(Index).IsUsed
                            Case bUsed
                                Select Case MeSumFlg
                                    Case GEnumExpSumFlg.eMit
                                        FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = TenChaun(mDisp.消費税前値引き(Index).AllowCur)
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = New String(" "c, 8) & mDisp.消費税前値引き(Index).sStr
                                    Case GEnumExpSumFlg.eMultiple
                                    Case Else
                                        dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = TenChaun(mDisp.消費税前値引き(Index).AllowCur)
                                End Select
                            ' Unused columns get 0 and an empty label, overwriting values left
                            ' from an earlier call.
                            Case Else
                                Select Case MeSumFlg
                                    Case GEnumExpSumFlg.eMit
                                        FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = 0
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = ""
                                    Case GEnumExpSumFlg.eMultiple
                                    Case Else
                                        dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = 0
                                End Select
                        End Select
                    Next
                Case GEnum見積経費記号.Ｈ_契約保証費率
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        Dim bCheck As Boolean = True
                        ' The row is shown only when 契約保証費別記 is in use and at least one column has
                        ' a non-zero 契約保証 rate; with the flag off every pass leaves bCheck True.
                        For Index = 0 To 3
                            If mnExp.一般管理費.契約保証費別記.Used Then
                                If mtExpPer(Index).一般管理費.契約保証 <> 0 Then
                                    bCheck = False
                                End If
                            End If

                        Next
                        MdlExpCalc.SetGridHeadHideExplLine(i, bCheck)
                    End If

                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' Amount and rate are written whatever the row's visibility.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).契約保証費
                                FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut2, Index)) = Right("      " & FormatNumericDecimal(mtExpPer(Index).一般管理費.契約保証, "0.00"), 6) & "％"
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).契約保証費
                                dlgExpRateTemp.gridWord.Item(i, "Ritu" & Index) = FormatNumericDecimal(mtExpPer(Index).一般管理費.契約保証, "0.00")
                        End Select
                    Next
                Case GEnum見積経費記号.Ｈ_法定福利費
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        ' In eMit mode this row's visibility follows mDisp.法定福利費.
                        MdlExpCalc.SetGridHeadHideExplLine(i, Not mDisp.法定福利費.Value)

                    End If
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).法定福利費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                ' The column is addressed by the index looked up from its name; it
                                ' is the same Total column the other rows write by name.
                                dlgExpRateTemp.gridWord.Item(i, dlgExpRateTemp.gridWord.Cols("Total" & Index).Index) = mtExpPrice(Index).法定福利費
                        End Select
                    Next

                Case GEnum見積経費記号.Ｈ_一般管理費計_rpt
                    For Index = 0 To 3
                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' The general administrative total is the rate-based plus the
                                ' accumulated amount plus the contract guarantee cost, e.g. 5,000
                                ' + 300 + 100 = 5,400.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).一般管理費 + m積上(Index).一般管理費 + mtExpPrice(Index).契約保証費
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).一般管理費 + m積上(Index).一般管理費 + mtExpPrice(Index).契約保証費
                        End Select
                    Next
                '*** [2017/05
                Case GEnum見積経費記号.Ｈ_工事価格
                    'もし行を用意(offにしとく)し、
                    'Visible = false としていたとしても、
                    '以下の代入型を安易に配置してはいけない。
                    'またその行は有効可したり、代入したりした場合に行のサイズが１になっちゃう。
                    ' もしvisible=falseの行にデータを持たせなくてはいけない場合、常に行のサイズは０でないといけない
                    Row補正Yosan = i

                    For Index = 0 To 3


                        Select Case MeSumFlg
                            Case GEnumExpSumFlg.eMit
                                ' The 工事価格 amount goes in the eTotal1 cell, and the eOut1 cell of
                                ' the same row carries the 法定福利費 note handled below.
                                FormHead.GridHead1.Item(i * 2 - 1, GetColHead1(GEnumColHead1Index.eTotal1, Index)) = mtExpPrice(Index).工事価格

                                ' When 法定福利費 is in use but not shown as its own line, its amount
                                ' is carried as text in this row's eOut1 cell: TextOutline1, then
                                ' PriceOutline through TenChaun, then TextOutline2.
                                If mnExp.法定福利費.Used AndAlso Not mDisp.法定福利費.Value Then
                                    FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut1, Index)) = mnExp.法定福利費.TextOutline1 & TenChaun(mtExpPer(Index).法定福利費.PriceOutline) & mnExp.法定福利費.TextOutline2
                                Else
                                    ' Otherwise a note left from an earlier call is removed; the
                                    ' cell is cleared if it contains the non-empty TextOutline1.
                                    If ThatsNull(mnExp.法定福利費.TextOutline1).Length > 0 AndAlso ThatsNull(FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut1, Index))).IndexOf(mnExp.法定福利費.TextOutline1) > -1 Then
                                        '法定福利費の表示を優先する
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut1, Index)) = ""
                                    End If
                                    ' The cell is also cleared if it contains the literal word
                                    ' 法定福利費; any other text in it is left as it is.
                                    If ThatsNull(FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut1, Index))).IndexOf("法定福利費") > -1 Then
                                        FormHead.GridHead2.Item(i * 2 - 1, GetColHead2(GEnumColHead2Index.eOut1, Index)) = ""
                                    End If
                                End If
                            Case GEnumExpSumFlg.eMultiple
                            Case Else
                                ' Dialog modes get only the amount, with no 法定福利費 note.
                                dlgExpRateTemp.gridWord.Item(i, "Total" & Index) = mtExpPrice(Index).工事価格
                        End Select

                    Next

                    ' もしvisible=falseの行にデータを持たせなくてはいけない場合、常に行のサイズは０でないといけない
                    If MeSumFlg = GEnumExpSumFlg.eMit Then
                        ' In eMit mode the row after 工事価格 is stored in gSetPos(1) and the row scan
                        ' ends here, so code rows below 工事価格 are not filled in this mode; other
                        ' modes go on to the end row.
                        mdlMe.gSetPos(1) = i + 1
                        Exit For
                    End If

                '*** ]2017/05
            End Select
        Next
        ' After the scan, each column's price-correction setting (Used, 調整方法, 金額) is written
        ' against the 工事価格 row found above.
        For Index = 0 To 3
            With mn金額訂正の方法(Index)
                MdlExpCalc.Write_金額訂正の調整費を書く(Row補正Yosan, Index, .Used, .調整方法, .金額)
            End With
        Next

        ' Clears any error left behind under On Error Resume Next so the caller does not see it in
        ' Err.
        If Err.Number Then
            Err.Clear()
        End If

    End Sub

End Class
