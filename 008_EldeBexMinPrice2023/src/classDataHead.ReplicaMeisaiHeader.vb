' Copies selected rows of this instance's dtHead table into another classDataHead instance, one
' record per row. It calls Clear on the target, then walks dtHead in row order and copies only
' rows whose HeadNo is above zero and whose ID is zero. For each such row it calls Add on the
' target and then assigns every column to the matching target property, so the values are set
' after Add and before the next row. Finally it calls MoveFirst on the target. The source table is
' only read; all writes go to the target.
Partial Public Class classDataHead

    Public Sub ReplicaMeisaiHeader(ByVal clsReplicaHead As classDataHead)

        ' Clear runs once, before any Add, so it never touches the records this call copies.
        clsReplicaHead.Clear()

        ' With an empty dtHead, or with no row passing the filter, the loop adds nothing and the
        ' target goes straight from Clear to MoveFirst.
        For c As Long = 0 To dtHead.Rows.Count - 1
            ' And does not short-circuit, so both comparisons are evaluated on every row. A row
            ' with HeadNo 3 and ID 0 is copied; rows with HeadNo 3 and ID 5, or HeadNo 0 and ID 0,
            ' are skipped.
            If dtHead.Rows(c)("HeadNo") > 0 And dtHead.Rows(c)("ID") = 0 Then
                clsReplicaHead.Add()
                ' HeadNo and ID go through CInt rather than ThatsNull. A DBNull value in either
                ' column therefore raises an InvalidCastException instead of being converted.
                ' Because of the filter above, ID is always 0 here.
                clsReplicaHead.HeadNo = CInt(dtHead.Rows(c)("HeadNo"))
                clsReplicaHead.ID = CInt(dtHead.Rows(c)("ID"))
                ' From Code onward, each column is passed through ThatsNull before it is assigned.
                ' The exceptions are ChangeFlg and 表示, which are converted directly.
                clsReplicaHead.Code = ThatsNull(dtHead.Rows(c)("Code"))
                clsReplicaHead.ReCode = ThatsNull(dtHead.Rows(c)("ReCode"))
                clsReplicaHead.NowCode = ThatsNull(dtHead.Rows(c)("NowCode"))
                clsReplicaHead.Level0 = ThatsNull(dtHead.Rows(c)("Level0"))
                clsReplicaHead.Level1 = ThatsNull(dtHead.Rows(c)("Level1"))
                clsReplicaHead.Level2 = ThatsNull(dtHead.Rows(c)("Level2"))
                clsReplicaHead.Level3 = ThatsNull(dtHead.Rows(c)("Level3"))
                clsReplicaHead.hName = ThatsNull(ThatsNull(dtHead.Rows(c)("hName")))
                clsReplicaHead.hStand = ThatsNull(ThatsNull(dtHead.Rows(c)("hStand")))
                clsReplicaHead.hUnit = ThatsNull(dtHead.Rows(c)("hUnit"))
                ' Quantity, Price and Total come in slots 1 to 4 and are copied slot by slot. The
                ' F, S, Z and K Price/Total groups follow the same 1 to 4 pattern.
                clsReplicaHead.Quantity1 = ThatsNull(dtHead.Rows(c)("Quantity1"))
                clsReplicaHead.Price1 = ThatsNull(dtHead.Rows(c)("Price1"))
                clsReplicaHead.Total1 = ThatsNull(dtHead.Rows(c)("Total1"))
                clsReplicaHead.Quantity2 = ThatsNull(dtHead.Rows(c)("Quantity2"))
                clsReplicaHead.Price2 = ThatsNull(dtHead.Rows(c)("Price2"))
                clsReplicaHead.Total2 = ThatsNull(dtHead.Rows(c)("Total2"))
                clsReplicaHead.Quantity3 = ThatsNull(dtHead.Rows(c)("Quantity3"))
                clsReplicaHead.Price3 = ThatsNull(dtHead.Rows(c)("Price3"))
                clsReplicaHead.Total3 = ThatsNull(dtHead.Rows(c)("Total3"))
                clsReplicaHead.Quantity4 = ThatsNull(dtHead.Rows(c)("Quantity4"))
                clsReplicaHead.Price4 = ThatsNull(dtHead.Rows(c)("Price4"))
                clsReplicaHead.Total4 = ThatsNull(dtHead.Rows(c)("Total4"))
                clsReplicaHead.FPrice1 = ThatsNull(dtHead.Rows(c)("FPrice1"))
                clsReplicaHead.FTotal1 = ThatsNull(dtHead.Rows(c)("FTotal1"))
                clsReplicaHead.FPrice2 = ThatsNull(dtHead.Rows(c)("FPrice2"))
                clsReplicaHead.FTotal2 = ThatsNull(dtHead.Rows(c)("FTotal2"))
                clsReplicaHead.FPrice3 = ThatsNull(dtHead.Rows(c)("FPrice3"))
                clsReplicaHead.FTotal3 = ThatsNull(dtHead.Rows(c)("FTotal3"))
                clsReplicaHead.FPrice4 = ThatsNull(dtHead.Rows(c)("FPrice4"))
                clsReplicaHead.FTotal4 = ThatsNull(dtHead.Rows(c)("FTotal4"))
                clsReplicaHead.SPrice1 = ThatsNull(dtHead.Rows(c)("SPrice1"))
                clsReplicaHead.STotal1 = ThatsNull(dtHead.Rows(c)("STotal1"))
                clsReplicaHead.SPrice2 = ThatsNull(dtHead.Rows(c)("SPrice2"))
                clsReplicaHead.STotal2 = ThatsNull(dtHead.Rows(c)("STotal2"))
                clsReplicaHead.SPrice3 = ThatsNull(dtHead.Rows(c)("SPrice3"))
                clsReplicaHead.STotal3 = ThatsNull(dtHead.Rows(c)("STotal3"))
                clsReplicaHead.SPrice4 = ThatsNull(dtHead.Rows(c)("SPrice4"))
                clsReplicaHead.STotal4 = ThatsNull(dtHead.Rows(c)("STotal4"))
                clsReplicaHead.ZPrice1 = ThatsNull(dtHead.Rows(c)("ZPrice1"))
                clsReplicaHead.ZTotal1 = ThatsNull(dtHead.Rows(c)("ZTotal1"))
                clsReplicaHead.ZPrice2 = ThatsNull(dtHead.Rows(c)("ZPrice2"))
                clsReplicaHead.ZTotal2 = ThatsNull(dtHead.Rows(c)("ZTotal2"))
                clsReplicaHead.ZPrice3 = ThatsNull(dtHead.Rows(c)("ZPrice3"))
                clsReplicaHead.ZTotal3 = ThatsNull(dtHead.Rows(c)("ZTotal3"))
                clsReplicaHead.ZPrice4 = ThatsNull(dtHead.Rows(c)("ZPrice4"))
                clsReplicaHead.ZTotal4 = ThatsNull(dtHead.Rows(c)("ZTotal4"))
                ' Outline1 through Outline8 are copied one to one with no transformation.
                clsReplicaHead.Outline1 = ThatsNull(dtHead.Rows(c)("Outline1"))
                clsReplicaHead.Outline2 = ThatsNull(dtHead.Rows(c)("Outline2"))
                clsReplicaHead.Outline3 = ThatsNull(dtHead.Rows(c)("Outline3"))
                clsReplicaHead.Outline4 = ThatsNull(dtHead.Rows(c)("Outline4"))
                clsReplicaHead.Outline5 = ThatsNull(dtHead.Rows(c)("Outline5"))
                clsReplicaHead.Outline6 = ThatsNull(dtHead.Rows(c)("Outline6"))
                clsReplicaHead.Outline7 = ThatsNull(dtHead.Rows(c)("Outline7"))
                clsReplicaHead.Outline8 = ThatsNull(dtHead.Rows(c)("Outline8"))
                clsReplicaHead.hStand1 = ThatsNull(dtHead.Rows(c)("hStand1"))
                clsReplicaHead.hStand2 = ThatsNull(dtHead.Rows(c)("hStand2"))
                clsReplicaHead.UserCode = ThatsNull(dtHead.Rows(c)("UserCode"))
                clsReplicaHead.Reference = ThatsNull(dtHead.Rows(c)("Reference"))
                clsReplicaHead.Makeday = ThatsNull(dtHead.Rows(c)("Makeday"))
                ' NewReCode and NewNowCode are copied alongside ReCode and NowCode, so both pairs
                ' end up on the target.
                clsReplicaHead.NewReCode = ThatsNull(dtHead.Rows(c)("NewReCode"))
                clsReplicaHead.NewNowCode = ThatsNull(dtHead.Rows(c)("NewNowCode"))
                ' ChangeFlg uses CInt and 表示 uses CBool, with no ThatsNull. A DBNull in either
                ' column throws InvalidCastException, and the exception stops the copy midway
                ' through that row.
                clsReplicaHead.ChangeFlg = CInt(dtHead.Rows(c)("ChangeFlg"))
                clsReplicaHead.表示 = CBool(dtHead.Rows(c)("表示"))
                ' The UK and UG groups carry prices for slots 1 to 4 but no totals, unlike the K
                ' group that follows.
                clsReplicaHead.UKPrice1 = ThatsNull(dtHead.Rows(c)("UKPrice1"))
                clsReplicaHead.UGPrice1 = ThatsNull(dtHead.Rows(c)("UGPrice1"))
                clsReplicaHead.UKPrice2 = ThatsNull(dtHead.Rows(c)("UKPrice2"))
                clsReplicaHead.UGPrice2 = ThatsNull(dtHead.Rows(c)("UGPrice2"))
                clsReplicaHead.UKPrice3 = ThatsNull(dtHead.Rows(c)("UKPrice3"))
                clsReplicaHead.UGPrice3 = ThatsNull(dtHead.Rows(c)("UGPrice3"))
                clsReplicaHead.UKPrice4 = ThatsNull(dtHead.Rows(c)("UKPrice4"))
                clsReplicaHead.UGPrice4 = ThatsNull(dtHead.Rows(c)("UGPrice4"))
                clsReplicaHead.KPrice1 = ThatsNull(dtHead.Rows(c)("KPrice1"))
                clsReplicaHead.KTotal1 = ThatsNull(dtHead.Rows(c)("KTotal1"))
                clsReplicaHead.KPrice2 = ThatsNull(dtHead.Rows(c)("KPrice2"))
                clsReplicaHead.KTotal2 = ThatsNull(dtHead.Rows(c)("KTotal2"))
                clsReplicaHead.KPrice3 = ThatsNull(dtHead.Rows(c)("KPrice3"))
                clsReplicaHead.KTotal3 = ThatsNull(dtHead.Rows(c)("KTotal3"))
                clsReplicaHead.KPrice4 = ThatsNull(dtHead.Rows(c)("KPrice4"))
                clsReplicaHead.KTotal4 = ThatsNull(dtHead.Rows(c)("KTotal4"))

            End If
        Next

        ' MoveFirst is called even when no rows were added.
        clsReplicaHead.MoveFirst()

    End Sub

End Class
