' Copies detail rows from this object's dtHead table into another classDataHead instance, filtered
' by header status and by HeadNo. ReplicaMeisai empties the target with Clear and then walks
' dtHead in row order. For each row that passes the filter, it calls Add on the target and assigns
' each column to the property of the same name, passing most values through ThatsNull. After the
' loop it calls MoveFirst on the target once. dtHead is only read here.
Partial Public Class classDataHead

    ''' <summary>
    '''   明細データコピー
    ''' </summary>
    ''' <param name="clsReplicaHead">複製クラス</param>
    ''' <param name="bWithOutHeader">[In]ヘッダ除く(省略可)</param>
    ''' <param name="nHeadNo">[In]ヘッダのID指定(省略可)</param>
    ''' <remarks>データをコピーする</remarks>
    Public Sub ReplicaMeisai(clsReplicaHead As classDataHead, Optional bWithOutHeader As Boolean = False, Optional nHeadNo As Integer = -999999)
        ' tmpFlg carries the include decision through two stages: first the header test, then the
        ' HeadNo test, which runs only when the first stage passed.
        Dim tmpFlg As Boolean
        Dim i As Long
        ' The target is emptied first, so afterwards it holds only rows copied by this call.
        clsReplicaHead.Clear()
        ' Rows are visited in table order, so the copy keeps the source order; an empty dtHead
        ' leaves the target cleared with nothing added.
        For i = 0 To dtHead.Rows.Count - 1
            ' A row with ID 0 counts as the header row and is kept only when bWithOutHeader is
            ' False; any other ID passes this stage.
            If dtHead.Rows(i)("ID") = 0 Then
                tmpFlg = Not bWithOutHeader
            Else
                tmpFlg = True
            End If
            If tmpFlg Then
                ' -999999 is the default meaning no HeadNo was given, and then only rows with a
                ' positive HeadNo pass. A given nHeadNo selects rows with exactly that HeadNo, so
                ' nHeadNo = 0 keeps HeadNo 0 rows that the default would drop.
                If nHeadNo = -999999 Then
                    tmpFlg = dtHead.Rows(i)("HeadNo") > 0
                Else
                    tmpFlg = dtHead.Rows(i)("HeadNo") = nHeadNo
                End If
            End If
            ' Example with bWithOutHeader True and the default nHeadNo: a row with ID 0 and HeadNo
            ' 3 fails the header stage, ID 5 with HeadNo 0 fails HeadNo > 0, and ID 5 with HeadNo
            ' 2 is copied. With bWithOutHeader False and nHeadNo 2, a row with ID 0 and HeadNo 2
            ' is copied as well.
            If tmpFlg Then
                ' Add is called once per selected row and before any of its fields are assigned;
                ' the assignments below rely on that order.
                clsReplicaHead.Add()
                ' HeadNo and ID are assigned as stored, without ThatsNull, as are ChangeFlg and 表示
                ' further down.
                clsReplicaHead.HeadNo = dtHead.Rows(i)("HeadNo")

                clsReplicaHead.ID = dtHead.Rows(i)("ID")

                ' Each property receives the dtHead column of the same name. A new column needs
                ' both a property and a line here, or it is not carried into the copy.
                clsReplicaHead.Code = ThatsNull(dtHead.Rows(i)("Code"))

                clsReplicaHead.ReCode = ThatsNull(dtHead.Rows(i)("ReCode"))

                clsReplicaHead.NowCode = ThatsNull(dtHead.Rows(i)("NowCode"))

                clsReplicaHead.Level0 = ThatsNull(dtHead.Rows(i)("Level0"))

                clsReplicaHead.Level1 = ThatsNull(dtHead.Rows(i)("Level1"))

                clsReplicaHead.Level2 = ThatsNull(dtHead.Rows(i)("Level2"))

                clsReplicaHead.Level3 = ThatsNull(dtHead.Rows(i)("Level3"))

                ' hName, hStand and Quantity1 pass through ThatsNull twice, while the other
                ' wrapped columns pass through it once.
                clsReplicaHead.hName = ThatsNull(ThatsNull(dtHead.Rows(i)("hName")))

                clsReplicaHead.hStand = ThatsNull(ThatsNull(dtHead.Rows(i)("hStand")))

                clsReplicaHead.hUnit = ThatsNull(dtHead.Rows(i)("hUnit"))

                clsReplicaHead.Quantity1 = ThatsNull(ThatsNull(dtHead.Rows(i)("Quantity1")))

                clsReplicaHead.Price1 = ThatsNull(dtHead.Rows(i)("Price1"))

                clsReplicaHead.Total1 = ThatsNull(dtHead.Rows(i)("Total1"))

                clsReplicaHead.Quantity2 = ThatsNull(dtHead.Rows(i)("Quantity2"))

                clsReplicaHead.Price2 = ThatsNull(dtHead.Rows(i)("Price2"))

                clsReplicaHead.Total2 = ThatsNull(dtHead.Rows(i)("Total2"))

                clsReplicaHead.Quantity3 = ThatsNull(dtHead.Rows(i)("Quantity3"))

                clsReplicaHead.Price3 = ThatsNull(dtHead.Rows(i)("Price3"))

                clsReplicaHead.Total3 = ThatsNull(dtHead.Rows(i)("Total3"))

                clsReplicaHead.Quantity4 = ThatsNull(dtHead.Rows(i)("Quantity4"))

                clsReplicaHead.Price4 = ThatsNull(dtHead.Rows(i)("Price4"))

                clsReplicaHead.Total4 = ThatsNull(dtHead.Rows(i)("Total4"))

                clsReplicaHead.FPrice1 = ThatsNull(dtHead.Rows(i)("FPrice1"))

                clsReplicaHead.FTotal1 = ThatsNull(dtHead.Rows(i)("FTotal1"))

                clsReplicaHead.FPrice2 = ThatsNull(dtHead.Rows(i)("FPrice2"))

                clsReplicaHead.FTotal2 = ThatsNull(dtHead.Rows(i)("FTotal2"))

                clsReplicaHead.FPrice3 = ThatsNull(dtHead.Rows(i)("FPrice3"))

                clsReplicaHead.FTotal3 = ThatsNull(dtHead.Rows(i)("FTotal3"))

                clsReplicaHead.FPrice4 = ThatsNull(dtHead.Rows(i)("FPrice4"))

                clsReplicaHead.FTotal4 = ThatsNull(dtHead.Rows(i)("FTotal4"))

                clsReplicaHead.SPrice1 = ThatsNull(dtHead.Rows(i)("SPrice1"))

                clsReplicaHead.STotal1 = ThatsNull(dtHead.Rows(i)("STotal1"))

                clsReplicaHead.SPrice2 = ThatsNull(dtHead.Rows(i)("SPrice2"))

                clsReplicaHead.STotal2 = ThatsNull(dtHead.Rows(i)("STotal2"))

                clsReplicaHead.SPrice3 = ThatsNull(dtHead.Rows(i)("SPrice3"))

                clsReplicaHead.STotal3 = ThatsNull(dtHead.Rows(i)("STotal3"))

                clsReplicaHead.SPrice4 = ThatsNull(dtHead.Rows(i)("SPrice4"))

                clsReplicaHead.STotal4 = ThatsNull(dtHead.Rows(i)("STotal4"))

                clsReplicaHead.ZPrice1 = ThatsNull(dtHead.Rows(i)("ZPrice1"))

                clsReplicaHead.ZTotal1 = ThatsNull(dtHead.Rows(i)("ZTotal1"))

                clsReplicaHead.ZPrice2 = ThatsNull(dtHead.Rows(i)("ZPrice2"))

                clsReplicaHead.ZTotal2 = ThatsNull(dtHead.Rows(i)("ZTotal2"))

                clsReplicaHead.ZPrice3 = ThatsNull(dtHead.Rows(i)("ZPrice3"))

                clsReplicaHead.ZTotal3 = ThatsNull(dtHead.Rows(i)("ZTotal3"))

                clsReplicaHead.ZPrice4 = ThatsNull(dtHead.Rows(i)("ZPrice4"))

                clsReplicaHead.ZTotal4 = ThatsNull(dtHead.Rows(i)("ZTotal4"))

                clsReplicaHead.Outline1 = ThatsNull(dtHead.Rows(i)("Outline1"))

                clsReplicaHead.Outline2 = ThatsNull(dtHead.Rows(i)("Outline2"))

                clsReplicaHead.Outline3 = ThatsNull(dtHead.Rows(i)("Outline3"))

                clsReplicaHead.Outline4 = ThatsNull(dtHead.Rows(i)("Outline4"))

                clsReplicaHead.Outline5 = ThatsNull(dtHead.Rows(i)("Outline5"))

                clsReplicaHead.Outline6 = ThatsNull(dtHead.Rows(i)("Outline6"))

                clsReplicaHead.Outline7 = ThatsNull(dtHead.Rows(i)("Outline7"))

                clsReplicaHead.Outline8 = ThatsNull(dtHead.Rows(i)("Outline8"))

                clsReplicaHead.hStand1 = ThatsNull(dtHead.Rows(i)("hStand1"))

                clsReplicaHead.hStand2 = ThatsNull(dtHead.Rows(i)("hStand2"))

                clsReplicaHead.UserCode = ThatsNull(dtHead.Rows(i)("UserCode"))

                clsReplicaHead.Reference = ThatsNull(dtHead.Rows(i)("Reference"))

                clsReplicaHead.Makeday = ThatsNull(dtHead.Rows(i)("Makeday"))

                clsReplicaHead.NewReCode = ThatsNull(dtHead.Rows(i)("NewReCode"))

                clsReplicaHead.NewNowCode = ThatsNull(dtHead.Rows(i)("NewNowCode"))

                ' ChangeFlg is copied as stored, so whatever the column holds, including DBNull,
                ' reaches the setter unchanged.
                clsReplicaHead.ChangeFlg = dtHead.Rows(i)("ChangeFlg")

                ' 表示 is likewise copied without ThatsNull.
                clsReplicaHead.表示 = dtHead.Rows(i)("表示")

                clsReplicaHead.UKPrice1 = ThatsNull(dtHead.Rows(i)("UKPrice1"))

                clsReplicaHead.UGPrice1 = ThatsNull(dtHead.Rows(i)("UGPrice1"))

                clsReplicaHead.UKPrice2 = ThatsNull(dtHead.Rows(i)("UKPrice2"))

                clsReplicaHead.UGPrice2 = ThatsNull(dtHead.Rows(i)("UGPrice2"))

                clsReplicaHead.UKPrice3 = ThatsNull(dtHead.Rows(i)("UKPrice3"))

                clsReplicaHead.UGPrice3 = ThatsNull(dtHead.Rows(i)("UGPrice3"))

                clsReplicaHead.UKPrice4 = ThatsNull(dtHead.Rows(i)("UKPrice4"))

                clsReplicaHead.UGPrice4 = ThatsNull(dtHead.Rows(i)("UGPrice4"))

                clsReplicaHead.KPrice1 = ThatsNull(dtHead.Rows(i)("KPrice1"))

                clsReplicaHead.KTotal1 = ThatsNull(dtHead.Rows(i)("KTotal1"))

                clsReplicaHead.KPrice2 = ThatsNull(dtHead.Rows(i)("KPrice2"))

                clsReplicaHead.KTotal2 = ThatsNull(dtHead.Rows(i)("KTotal2"))

                clsReplicaHead.KPrice3 = ThatsNull(dtHead.Rows(i)("KPrice3"))

                clsReplicaHead.KTotal3 = ThatsNull(dtHead.Rows(i)("KTotal3"))

                clsReplicaHead.KPrice4 = ThatsNull(dtHead.Rows(i)("KPrice4"))

                clsReplicaHead.KTotal4 = ThatsNull(dtHead.Rows(i)("KTotal4"))

            End If
        Next
        ' MoveFirst runs once after the last Add rather than once per row, and it runs even when
        ' no row was selected.
        clsReplicaHead.MoveFirst()
    End Sub


End Class
