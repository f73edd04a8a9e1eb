' Sets up the price list grid and handles its sort order and the search for a kind's group rows.
' InitGridList names the columns and sets their captions, alignment, visibility, widths and border
' styles. When glPriceFieldMax is above 10 it adds Price columns and keeps ChangeCode, PriceDay
' and Memo last. Index renumbers the Index column in the grid and in the database table for the
' current kind geCriKind. FindSuper, FindID and FindBig work from a kind and a code: they select
' the kind's row in gridGroup0, derive a numeric ID, and select the matching row in gridGroup1.
' Each routine after InitGridList runs under On Error Resume Next, and every one except
' GetMaxIndex shows errors only in staff mode.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid

Partial Friend Class formTop
    Inherits System.Windows.Forms.Form

    Private Sub InitGridList()
        Dim lIdx As Integer
        Dim i As Integer

        With gridList
            ' The 25 base columns are named by position so that all later code can address them by
            ' name, whatever order they end up in.
            .Cols.Count = 25
            .Cols(0).Name = "No"
            .Cols(1).Name = "Code"
            .Cols(2).Name = "Index"
            .Cols(3).Name = "IndexUser"
            .Cols(4).Name = "県Code"
            .Cols(5).Name = "HCDisplay"
            .Cols(6).Name = "HC"
            .Cols(7).Name = "cName"
            .Cols(8).Name = "cStand"
            .Cols(9).Name = "cUnit"
            .Cols(10).Name = "Price1"
            .Cols(11).Name = "Price2"
            .Cols(12).Name = "Price3"
            .Cols(13).Name = "Price4"
            .Cols(14).Name = "Price5"
            .Cols(15).Name = "Price6"
            .Cols(16).Name = "Price7"
            .Cols(17).Name = "Price8"
            .Cols(18).Name = "Price9"
            .Cols(19).Name = "Price10"
            .Cols(20).Name = "Extra1"
            .Cols(21).Name = "Extra2"
            .Cols(22).Name = "ChangeCode"
            .Cols(23).Name = "PriceDay"
            .Cols(24).Name = "Memo"
            '
            .Cols("HC").DataType = GetType(Decimal)
            .Cols("Index").DataType = GetType(Integer)
            .Cols("IndexUser").DataType = GetType(Integer)

            If glPriceFieldMax > 10 Then
                ' Worked example: with glPriceFieldMax = 12, lIdx is 25, the count grows to 27,
                ' and columns 25 and 26 become Price11 and Price12. The three moves then run in
                ' order, leaving ...Extra2, Price11, Price12, ChangeCode, PriceDay, Memo.
                lIdx = .Cols.Count
                .Cols.Count += glPriceFieldMax - 10
                For i = 11 To glPriceFieldMax
                    .Cols(lIdx + i - 11).Name = "Price" & i
                Next

                .Cols("ChangeCode").Move(.Cols.Count - 1)
                .Cols("PriceDay").Move(.Cols.Count - 1)
                .Cols("Memo").Move(.Cols.Count - 1)
            End If

            ' Row 0 holds the captions; the Price columns get no caption here.
            .Item(0, "No") = ""
            .Item(0, "Code") = "Code"
            .Item(0, "Index") = "並順"
            .Item(0, "IndexUser") = "並順"
            .Item(0, "cName") = "名称"
            .Item(0, "cStand") = "規格"
            .Item(0, "cUnit") = "単位"
            .Item(0, "Extra1") = "Extra1"
            .Item(0, "Extra2") = "Extra2"
            .Item(0, "ChangeCode") = "ChangeCode"
            .Item(0, "PriceDay") = "更新日"
            .Item(0, "HC") = "HC"
            .Item(0, "HCDisplay") = "H.C."

            .Item(0, "県Code") = "県コード"
            .Item(0, "Memo") = "メモ"

            ' The header alignment covers every column, including any added Price columns.
            For i = 0 To .Cols.Count - 1
                .Cols(i).TextAlignFixed = TextAlignEnum.CenterTop
            Next

            .Cols("No").TextAlign = TextAlignEnum.RightCenter
            .Cols("Code").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Index").TextAlign = TextAlignEnum.RightCenter
            .Cols("IndexUser").TextAlign = TextAlignEnum.RightCenter
            .Cols("cName").TextAlign = TextAlignEnum.LeftCenter
            .Cols("cStand").TextAlign = TextAlignEnum.LeftCenter
            .Cols("cUnit").TextAlign = TextAlignEnum.CenterCenter
            ' Only Price1 to Price10 get right alignment; added Price columns keep the default.
            For i = 1 To 10
                .Cols("Price" & i).TextAlign = TextAlignEnum.RightCenter
            Next

            .Cols("Extra1").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Extra2").TextAlign = TextAlignEnum.LeftCenter
            .Cols("ChangeCode").TextAlign = TextAlignEnum.RightCenter
            .Cols("PriceDay").TextAlign = TextAlignEnum.LeftCenter
            .Cols("HC").TextAlign = TextAlignEnum.RightCenter
            .Cols("HCDisplay").TextAlign = TextAlignEnum.RightCenter
            .Cols("県Code").TextAlign = TextAlignEnum.LeftCenter
            .Cols("Memo").TextAlign = TextAlignEnum.LeftCenter
            ' The frozen count equals cUnit's index of 9, so columns No through cStand stay in
            ' place when scrolling sideways, and cUnit scrolls.
            .Cols.Frozen = .Cols("cUnit").Index

            ' These five columns are shown only in staff mode.
            .Cols("No").Visible = gbStaffMode
            .Cols("Code").Visible = gbStaffMode
            .Cols("HC").Visible = gbStaffMode
            .Cols("ChangeCode").Visible = gbStaffMode
            .Cols("PriceDay").Visible = gbStaffMode

            .Cols("No").Width = 13
            .Cols("Code").Width = 80
            .Cols("Index").Width = 36
            .Cols("IndexUser").Width = 36
            .Cols("cName").Width = 166
            .Cols("cStand").Width = 166
            .Cols("cUnit").Width = 33
            ' The width loop runs to glPriceFieldMax, so if it is below 10, the higher base Price
            ' columns keep their default width.
            For i = 1 To glPriceFieldMax
                .Cols("Price" & i).Width = 54
            Next
            .Cols("Extra1").Width = 73
            .Cols("Extra2").Width = 200
            .Cols("ChangeCode").Width = 33
            .Cols("PriceDay").Width = 73
            .Cols("県Code").Width = 66
            .Cols("Memo").Width = 133

            '基本単価を選択した時の幅を記憶
            mlColWidthNameNormal = .Cols("cName").Width
            '単価工事を選択した時の幅を記憶
            mlColWidthNamePack = .Cols("cName").Width + .Cols("cStand").Width

            ' The current column starts on cName.
            .Col = .Cols("cName").Index

            .Cols("HCDisplay").ComboList = GetHCComboList(True)

            ' The three named styles differ only in their border: none, a black horizontal line,
            ' or a blue horizontal line.
            .Styles.Add("BorderSettingNone")
            .Styles("BorderSettingNone").Border.Color = Color.Black
            .Styles("BorderSettingNone").Border.Style = BorderStyleEnum.None
            .Styles("BorderSettingNone").Border.Width = 0

            .Styles.Add("BorderSettingNoMove")
            .Styles("BorderSettingNoMove").Border.Color = Color.Black
            .Styles("BorderSettingNoMove").Border.Direction = BorderDirEnum.Horizontal
            .Styles("BorderSettingNoMove").Border.Style = BorderStyleEnum.Flat
            .Styles("BorderSettingNoMove").Border.Width = 1

            .Styles.Add("BorderSettingMove")
            .Styles("BorderSettingMove").Border.Color = Color.Blue
            .Styles("BorderSettingMove").Border.Direction = BorderDirEnum.Horizontal
            .Styles("BorderSettingMove").Border.Style = BorderStyleEnum.Flat
            .Styles("BorderSettingMove").Border.Width = 1
        End With
    End Sub

    ''' <summary>
    ''' Scans rows from 1, skipping header row 0. The function value starts at 0, so an empty grid,
    ''' or one with no Index above 0, returns 0.
    ''' </summary>
    Private Function GetMaxIndex() As Integer
        On Error Resume Next

        With gridList
            For i As Integer = 1 To .Rows.Count - 1
                If GetMaxIndex < ThatsNullInt(.Item(i, "Index")) Then
                    GetMaxIndex = ThatsNullInt(.Item(i, "Index"))
                End If
            Next
        End With

        ' Errors are cleared without a message, so the result is the highest value found before
        ' the error.
        If Err.Number Then Err.Clear()
    End Function

    ''' <summary>
    ''' Moves Row from order lOldValue to lNewValue and shifts the rows in between by one so the
    ''' sequence stays without gaps.
    ''' </summary>
    Private Sub Index(ByRef Row As Integer, ByRef lOldValue As Integer, ByVal lNewValue As Integer)
        On Error Resume Next
        Dim i As Integer
        Dim lIndex As Integer
        Dim sTable As String

        With gridList
            ' Finds the highest Index among the scanned rows other than Row, and never less than
            ' 1.
            lIndex = 1
            For i = .Rows.Fixed To .Rows.Count - 1 - 1
                If lIndex < ThatsNullInt(.Item(i, "Index")) And Row <> i Then
                    lIndex = ThatsNullInt(.Item(i, "Index"))
                End If
            Next

            ' Clamps the target so the row cannot go past the end; for example, if the others
            ' reach 5, a request for 9 becomes 5.
            If lNewValue > lIndex Then lNewValue = lIndex

            ' The table to update depends on the current kind, not on the row.
            sTable = GetTableName(geCriKind)

            For i = .Rows.Fixed To .Rows.Count - 1
                If Row <> i Then

                    ' Moving from 2 to 5 lowers rows 3, 4 and 5 to 2, 3 and 4. Moving from 5 to 2
                    ' raises rows 2, 3 and 4 to 3, 4 and 5. Rows with Index 0 or below are never
                    ' shifted.
                    If lOldValue < lNewValue Then
                        If ThatsNullInt(.Item(i, "Index")) > lOldValue And ThatsNullInt(.Item(i, "Index")) <= lNewValue Then
                            If ThatsNullInt(.Item(i, "Index")) > 0 Then

                                '並順を１つ下げる
                                .Item(i, "Index") = ThatsNullInt(.Item(i, "Index")) - 1
                                ' Each shifted row is written at once, keyed by its Code, so the
                                ' grid and the table change together row by row.
                                gclsDbCri.Execute("UPDATE " & sTable & " SET [Index]=" & ToNullString(.Item(i, "Index")) & " WHERE Code=" & AddSingleQuote(.Item(i, "Code")))
                            End If
                        End If
                    Else
                        If ThatsNullInt(.Item(i, "Index")) < lOldValue And ThatsNullInt(.Item(i, "Index")) >= lNewValue Then
                            If ThatsNullInt(.Item(i, "Index")) > 0 Then

                                '並順を１つ上げる
                                .Item(i, "Index") = ThatsNullInt(.Item(i, "Index")) + 1
                                gclsDbCri.Execute("UPDATE " & sTable & " SET [Index]=" & ToNullString(.Item(i, "Index")) & " WHERE Code=" & AddSingleQuote(.Item(i, "Code")))
                            End If
                        End If
                    End If

                End If
            Next

            ' The moved row gets the clamped value and is stored the same way; SetIndexUser runs
            ' only after every Index value is final.
            .Item(Row, "Index") = lNewValue
            gclsDbCri.Execute("UPDATE " & sTable & " SET [Index]=" & ToNullString(lNewValue) & " WHERE Code=" & AddSingleQuote(.Item(Row, "Code")))

            SetIndexUser()

        End With

        ' Resume Next lets the remaining updates run after a failed one, so partial renumbering is
        ' possible; the message appears only in staff mode.
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Index")
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Returns True at once if eKind is already the current kind. Otherwise it selects the
    ''' gridGroup0 row whose UserData equals eKind, and returns False if none matches.
    ''' </summary>
    Private Function FindSuper(ByRef eKind As genumCriKind) As Boolean
        On Error Resume Next
        Dim i As Integer

        If geCriKind = eKind Then
            FindSuper = True
            Exit Function
        End If

        With gridGroup0
            For i = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Rows(i).UserData) = eKind Then
                    ' The flag is True only while the row is being set, and is reset right after.
                    mbNoneRowColChange = True
                    .Row = i
                    mbNoneRowColChange = False

                    FindSuper = True
                    Exit For
                End If
            Next
        End With

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "FindSuper")
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Returns 0 for codes of three characters or fewer, when no range matches, or when the
    ''' conversion fails.
    ''' </summary>
    Private Function FindID(ByRef eKind As genumCriKind, ByRef sCode As String) As Integer
        On Error Resume Next
        Dim sSql As String
        Dim tbl As DataTable

        If Len(sCode) <= 3 Then Exit Function

        If eKind = genumCriKind.eWood OrElse eKind = genumCriKind.eWoodKensetu Then
            ' Wood kinds use the first four characters as the ID, so "1234567" gives 1234;
            ' WoodStand uses seven, giving 1234567.
            FindID = CInt(Strings.Left(sCode, 4))
        ElseIf eKind = genumCriKind.eWoodStand Then
            FindID = CInt(Strings.Left(sCode, 7))
        Else
            If eKind = genumCriKind.eSizaiKensetu Then
                ' The match is a text comparison, StrtCode <= code < EndCode, with single quotes
                ' doubled. The first returned row's ID is used.
                sSql = "SELECT [ID] FROM Cri_IndKB WHERE [StrtCode]<='" & Replace(sCode, "'", "''") & "' AND [EndCode]>'" & Replace(sCode, "'", "''") & "';"
            Else
                sSql = "SELECT [ID] FROM Cri_Ind WHERE [StrtCode]<='" & Replace(sCode, "'", "''") & "' AND [EndCode]>'" & Replace(sCode, "'", "''") & "';"
            End If
            tbl = gclsDbCri.DataTable(sSql)
            If Not tbl Is Nothing Then
                If tbl.Rows.Count > 0 Then FindID = ThatsNullInt(tbl.Rows(0)("ID"))
            End If
            ' The table is disposed only after its ID has been read.
            If Not tbl Is Nothing Then tbl.Dispose()
        End If

        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "FindID")
            Err.Clear()
        End If
    End Function

    ''' <summary>
    ''' Selects the gridGroup1 row whose first column equals the derived code, and returns False if
    ''' none matches.
    ''' </summary>
    Private Function FindBig(ByRef eKind As genumCriKind, ByRef sCode As String, ByRef lID As Integer) As Boolean
        On Error Resume Next
        Dim i As Integer
        Dim lCode As Integer

        If eKind = genumCriKind.eWoodStand Then
            lCode = CInt(Strings.Left(sCode, 7))
        ElseIf eKind = genumCriKind.eWood OrElse eKind = genumCriKind.eWoodKensetu Then
            lCode = CInt(Strings.Left(sCode, 4))
        Else
            ' For other kinds, the code is the ID's ten-thousands block plus 1; for example, lID
            ' 123456 gives 12 * 10000 + 1 = 120001.
            lCode = CInt(Int(lID / 10000)) * 10000 + 1
        End If

        With gridGroup1
            ' For a kind other than the current one, the group list is loaded and the kind is
            ' switched first, so the search runs over that kind's rows.
            If eKind <> geCriKind Then
                Select Case eKind
                    Case genumCriKind.eSizaiSekisan, genumCriKind.eRoumu, _
                        genumCriKind.eExt, genumCriKind.eUser, genumCriKind.eSizaiKensetu, _
                        genumCriKind.eKikai, genumCriKind.eOther
                        Call LoadCriBig(eKind)
                    Case genumCriKind.eWood, genumCriKind.eWoodKensetu
                        Call LoadWoodBig()
                    Case genumCriKind.eWoodStand
                        Call LoadWoodSubBig()
                End Select
                Call ChangeKind(eKind)
            End If

            For i = .Rows.Fixed To .Rows.Count - 1
                If ThatsNullInt(.Item(i, 0)) = lCode Then
                    mbNoneRowColChange = True
                    .Row = i
                    ' ShowCell scrolls the found row into view while the flag is still set.
                    .ShowCell(i, 1)
                    mbNoneRowColChange = False

                    FindBig = True
                    Exit For
                End If
            Next
        End With

        ' Errors reach the user only in staff mode; FindBig keeps whatever result it had reached.
        If Err.Number Then
            If gbStaffMode Then MsgBox(Err.Description, MsgBoxStyle.Critical, "FindBig")
            Err.Clear()
        End If
    End Function

End Class
