' Lets the user edit three add-on amounts in a dialog, then rebuilds the matching grid rows and
' recalculates. SetGridHeadTumiage first deletes every earlier add-on row from GridHead0 and from
' the paired rows in GridHead1 and GridHead2. It then inserts one row for each nonzero amount,
' directly under its parent code. The click handler runs the quantity, save, target-price, merge
' and minimum-price steps in a fixed order and marks the form as edited. Runtime errors are
' suppressed and cleared at the end.
Option Strict Off
Option Explicit On

Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

#Region "【移動する】"

    Private Sub ButtonExpTumiage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExpTumiage.Click
        On Error Resume Next
        Using DialofExpTumiage As New DialofExpTumiage
            DialofExpTumiage.KPrice = mcTumiageKPrice
            DialofExpTumiage.GPrice = mcTumiageGPrice
            DialofExpTumiage.IPrice = mcTumiageIPrice
            DialofExpTumiage.ShowDialog()
            ' The amounts are copied back and the grids are rebuilt only on confirm; on cancel,
            ' the stored amounts and the grids stay as they were.
            If DialofExpTumiage.Cancel = False Then
                mcTumiageKPrice = DialofExpTumiage.KPrice
                mcTumiageGPrice = DialofExpTumiage.GPrice
                mcTumiageIPrice = DialofExpTumiage.IPrice
                DialofExpTumiage.Close()

                SetGridHeadTumiage()

                '内訳書/見積書の数量をつくる
                LetGridHeadQuantAll()
                gSave_工種内訳書(-3)
                '最低制限価格に計算
                CalcExpTargetPrice()
                ' The quantity build and save run again after CalcExpTargetPrice, so both pick up
                ' the prices it has just computed.
                LetGridHeadQuantAll()
                gSave_工種内訳書(-3)
                SetGridHead1KousyuMerge(GridHead0)
                CalcMinPrice()
                SetLabelInfomation()
                mbEdited = True
            End If
        End Using
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub SetGridHeadTumiage()
        On Error Resume Next
        Dim i As Integer
        Dim alCheck As Boolean
        Dim lcPrice As Decimal
        Dim j As Integer
        Dim strC2Code As String = ""
        Dim strC1Code As String = ""
        Dim strC2List As String = ""
        Dim strC1Name As String = ""

        With GridHead0
            'まず最初に積上げ分を削除する
            For i = .Rows.Count - 1 To .Rows.Fixed Step -1
                ' Codes 1101–1998, 2101–2998 and 3101–3998 mark add-on rows. The codes inserted
                ' below (1101, 2101, 3101) fall inside these ranges, so each run clears the
                ' previous run's rows.
                Select Case ThatsNullNum(.Item(i, 2), 0D)
                    Case 1101 To 1998
                        alCheck = True
                    Case 2101 To 2998
                        alCheck = True
                    Case 3101 To 3998
                        alCheck = True
                    Case Else
                        alCheck = False
                End Select
                If alCheck = True Then
                    GridHead0.RemoveItem(i)
                    ' GridHead1 and GridHead2 hold two rows for each GridHead0 row: row i maps to
                    ' rows i*2-1 and i*2. Removing i*2-1 twice deletes both, because the second
                    ' row moves up; for example, i=3 removes rows 5 and 6.
                    GridHead1.RemoveItem(i * 2 - 1)
                    GridHead1.RemoveItem(i * 2 - 1)
                    GridHead2.RemoveItem(i * 2 - 1)
                    GridHead2.RemoveItem(i * 2 - 1)
                End If
            Next i

            For j = 1 To 3
                Select Case j
                    Case 1
                        lcPrice = mcTumiageKPrice
                        strC2Code = "1001"
                        strC1Code = "996000001"
                        strC2List = "1101"
                        strC1Name = "共通仮設費積上分"
                    Case 2
                        lcPrice = mcTumiageGPrice
                        strC2Code = "2001"
                        strC1Code = "996000002"
                        strC2List = "2101"
                        strC1Name = "現場管理費積上分"
                    Case 3
                        lcPrice = mcTumiageIPrice
                        strC2Code = "3001"
                        strC1Code = "996000003"
                        strC2List = "3101"
                        strC1Name = "一般管理費積上分"
                End Select
                ' An amount of zero adds no row.
                If lcPrice <> 0 Then
                    For i = .Rows.Fixed To .Rows.Count - 1
                        If .Item(i, 2) = strC2Code Then
                            ' The new row goes directly below the parent code row.
                            i += 1
                            Call AddGridHeadRow(i)
                            .Item(i, 1) = strC1Code
                            .Item(i, 2) = strC2List
                            .Item(i, 6) = strC1Name
                            .Item(i, 7) = strC1Name
                            .Item(i, 8) = strC1Name
                            .Item(i, 9) = ""
                            .Item(i, 10) = "式"
                            ' The amount is written as quantity 1 times unit price lcPrice, giving
                            ' total lcPrice, into both column sets 4–6 and 10–12.
                            GridHead1.Item(i * 2 - 1, 4) = 1
                            GridHead1.Item(i * 2 - 1, 5) = lcPrice
                            GridHead1.Item(i * 2 - 1, 6) = lcPrice
                            GridHead1.Item(i * 2 - 1, 10) = 1
                            GridHead1.Item(i * 2 - 1, 11) = lcPrice
                            GridHead1.Item(i * 2 - 1, 12) = lcPrice
                            Call SetGridForeColor(GridHead1, i * 2 - 1, 6, Color.Black)
                            Call SetGridForeColor(GridHead1, i * 2 - 1, 12, Color.Black)
                            ' Only the first matching parent row gets a row; if no parent code is
                            ' found, nothing is added.
                            Exit For
                        End If
                    Next i
                End If
            Next j
        End With
        If Err.Number <> 0 Then Err.Clear()

    End Sub

#End Region

End Class
