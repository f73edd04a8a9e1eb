' Handles a favorite checkbox for one of the form's grids: when it is checked, it pulls the
' favorite criterion codes stored for the current special code to the top of that grid. Favorites
' not yet in the grid are inserted with a looked-up price, but only while no row has answer data.
' When it is unchecked, it re-sorts the grid by SORTORDER. The grid is found by matching the
' sender against the objCheckFavotite entries in mudObjects.
Imports C1.Win.C1FlexGrid

Partial Public Class FormPackageSpe
    Inherits Form


    Private Sub CheckFavorite_CheckStateChanged(sender As Object, e As EventArgs)
        ' Any runtime error skips to the next statement instead of leaving the handler; the error
        ' is cleared at the end.
        On Error Resume Next

        Dim I As Integer

        Dim objCheck As CheckBox

        objCheck = CType(sender, CheckBox)

        Dim grd As C1FlexGrid

        For I = 0 To mnObjectCount - 1
            If mudObjects(I).objCheckFavotite Is objCheck Then Exit For
        Next I

        If I = -1 Then Exit Sub

        grd = mudObjects(I).objSelf

        If objCheck.Checked Then
            Dim boIsUtizake As Boolean

            Dim J As Integer

            With grd
                ' If any row already holds answer text, a target code, an answer standard or a new
                ' standard code, boIsUtizake stays True and no new rows are inserted below, so
                ' existing answers keep their positions.
                For J = .Rows.Fixed To .Rows.Count - 1
                    If ThatsNull(.Item(J, "ANSWERTEXT")) <> "" OrElse ThatsNull(.Item(J, "TARGETCODE")) <> "" OrElse ThatsNull(.Item(J, "ANSWERSTAND")) <> "" OrElse ThatsNull(.Item(J, "NEWSTANDARDCODE")) <> "" Then
                        boIsUtizake = True
                        Exit For
                    End If
                Next J
            End With

            ' The special code's first character is dropped and the rest is read as an integer (0
            ' on failure); rows come back ordered by UsedCount ascending.
            Dim dt1 As DataTable = gclsDbSet.DataTable("SELECT * FROM FavoriteSpecial WHERE SpecialCode=" & ThatsNullInt(msSpeCode.Substring(1), 0) & " ORDER BY UsedCount")

            Dim K As Integer

            ' Each favorite is moved or inserted at the first non-fixed row, so the last one
            ' processed ends on top. With UsedCount 1, 5 and 9, the grid shows 9, 5, 1.
            For K = 0 To dt1.Rows.Count - 1
                Dim stCriCode As String

                stCriCode = ThatsNull(dt1.Rows(K)("CriCode"))

                J = grd.FindRow(stCriCode, grd.Rows.Fixed, grd.Cols("CODE").Index, False)

                ' FindRow returns -1 when no CODE cell matches, so only a found row is moved.
                If J > 0 Then
                    grd.Rows(J).Move(grd.Rows.Fixed)
                Else
                    If boIsUtizake = False Then
                        With gclsDbCri.DataTable("SELECT [Index],[Code],[cName],[cStand],[cUnit],0 AS Used," & GetSqlFindPrice(1) & ", 0 AS 種別ID FROM Cri WHERE Cri.Code = '" + Replace(stCriCode, "'", "''") + "'")
                            If .Rows.Count > 0 Then
                                '広範囲から検索

                                Dim stPrice As String

                                stPrice = ""

                                ' The price is taken first from the used-criteria table; only if
                                ' none is found is it computed below.
                                For J = 0 To gdtUsedCri.Rows.Count - 1
                                    If ThatsNull(gdtUsedCri.Rows(J)("Code")) = stCriCode Then
                                        stPrice = ThatsNull(ThatsNullNum(gdtUsedCri.Rows(J)("UsedPrice1"), 0))

                                        Exit For
                                    End If
                                Next J

                                If Len(stPrice) = 0 Then
                                    ' A 14-character code reads its prefecture and kind from
                                    ' Cri_Base, then reads the Used column from _CriBaseInd. The
                                    ' price column is Price followed by that number, so Used = 2
                                    ' reads Price2. A Used value of 0 or less leaves the price
                                    ' empty.
                                    If stCriCode.Length = 14 Then
                                        '建築工事局面

                                        Dim stPrefId As String = ""
                                        Dim stKind As String = ""

                                        Dim dt As DataTable = gclsDbCri.DataTable("SELECT * FROM Cri_Base WHERE Code='" & Replace(stCriCode, "'", "''") & "'")
                                        If dt.Rows.Count > 0 Then
                                            stPrefId = dt.Rows(0)("県ID")
                                            stKind = dt.Rows(0)("種別ID")
                                        End If

                                        dt = gclsDbWork.DataTable("SELECT * FROM _CriBaseInd WHERE PrefId=" & stPrefId & " AND Kind=" & stKind)
                                        If dt.Rows.Count > 0 Then
                                            If ThatsNullNum(dt.Rows(0)("Used"), 0) > 0 Then
                                                stPrice = ThatsNull(gclsDbCri.ExecuteScalarDecimal("SELECT Price" & ThatsNull(dt.Rows(0)("Used")) & " FROM Cri_Base WHERE Code = '" + Replace(stCriCode, "'", "''") + "'"))
                                            End If
                                        End If
                                    Else
                                        '施設工事局面

                                        Dim stErr1 As String
                                        Dim dPrice As Decimal
                                        Dim dStand As Decimal
                                        Dim dExtra1 As Decimal
                                        Dim dExtra2 As Decimal


                                        stErr1 = ""

                                        ' Any other code length asks GetCriPrice, flagging whether
                                        ' the code is not 15 characters long; only dPrice is kept.
                                        Call GetCriPrice(.Rows(0), dPrice, dStand, stCriCode.Length <> 15, stErr1, dExtra1, dExtra2)

                                        stPrice = ThatsNull(dPrice)
                                    End If
                                End If

                                ' No price from any source becomes "0", so the PRICE cell is
                                ' always formatted from a number string.
                                If Len(stPrice) = 0 Then
                                    stPrice = "0"
                                End If

                                '複合単価に含まれない基準価格の追加
                                J = grd.Rows.Fixed
                                ' The new row takes its descriptive columns from the Cri record,
                                ' and its answer columns start empty.
                                grd.AddItem("", J)
                                With .Rows(0)
                                    grd.Item(J, "EDIT") = ""

                                    grd.Item(J, "INDEX") = ThatsNull(.Item("Index"))
                                    grd.Item(J, "CODE") = ThatsNull(.Item("Code"))
                                    grd.Item(J, "NAME") = ThatsNull(.Item("cName"))
                                    grd.Item(J, "STAND") = ThatsNull(.Item("cStand"))
                                    grd.Item(J, "UNIT") = ThatsNull(.Item("cUnit"))

                                    grd.Item(J, "PRICE") = GetNumFormat(stPrice)

                                    grd.Item(J, "ANSWERTEXT") = ""
                                    grd.Item(J, "TARGETCODE") = ""
                                    grd.Item(J, "ANSWERSTAND") = ""
                                    grd.Item(J, "NEWSTANDARDCODE") = ""

                                    ' 99999 makes inserted rows sort after rows with smaller
                                    ' SORTORDER values when the box is unchecked.
                                    grd.Item(J, "SORTORDER") = 99999
                                End With

                                SetGridEnabledColor2(grd, J)
                            End If

                            .Dispose()

                        End With
                    End If
                End If
            Next K

        Else
            ' Unchecking restores the order given by the SORTORDER column in place of the
            ' favorite-first order.
            grd.Sort(SortFlags.Ascending, grd.Cols("SORTORDER").Index)
        End If

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

End Class
