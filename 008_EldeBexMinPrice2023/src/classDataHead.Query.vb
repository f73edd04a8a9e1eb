' Works in place on the class's dtHead table and its dvHead view: it resets one row to default
' values, copies one column into another down every row, tests for or fetches rows matching a
' filter expression, and scans HeadNo for its highest and lowest values. dvHead is shared with the
' rest of the class, so the filter that IsExistQuery sets stays in force after the call returns.
' Both HeadNo scans start from 0, so an empty table gives 0.
Partial Public Class classDataHead

    ''' <summary>
    ''' Overwrites the listed columns of the existing row at nInitIndex, so that row must already be
    ''' in dtHead and every column named here must exist. Key and flag columns get 0 or False, and
    ''' the rest get an empty string.
    ''' </summary>
    Private Sub Init(ByVal nInitIndex As Integer)
        dtHead.Rows(nInitIndex).Item("HeadNo") = 0
        dtHead.Rows(nInitIndex).Item("ID") = 0
        dtHead.Rows(nInitIndex).Item("Code") = ""
        dtHead.Rows(nInitIndex).Item("ReCode") = ""
        dtHead.Rows(nInitIndex).Item("NowCode") = ""

        dtHead.Rows(nInitIndex).Item("Level0") = ""
        dtHead.Rows(nInitIndex).Item("Level1") = ""
        dtHead.Rows(nInitIndex).Item("Level2") = ""
        dtHead.Rows(nInitIndex).Item("Level3") = ""

        dtHead.Rows(nInitIndex).Item("hName") = ""
        dtHead.Rows(nInitIndex).Item("hStand") = ""
        dtHead.Rows(nInitIndex).Item("hUnit") = ""

        ' Quantity, price and total columns are blanked with an empty string, not 0, so code that
        ' reads them back must handle the empty value before treating them as numbers.
        dtHead.Rows(nInitIndex).Item("Quantity1") = ""
        dtHead.Rows(nInitIndex).Item("Price1") = ""
        dtHead.Rows(nInitIndex).Item("Total1") = ""
        dtHead.Rows(nInitIndex).Item("Quantity2") = ""
        dtHead.Rows(nInitIndex).Item("Price2") = ""
        dtHead.Rows(nInitIndex).Item("Total2") = ""
        dtHead.Rows(nInitIndex).Item("Quantity3") = ""
        dtHead.Rows(nInitIndex).Item("Price3") = ""
        dtHead.Rows(nInitIndex).Item("Total3") = ""
        dtHead.Rows(nInitIndex).Item("Quantity4") = ""
        dtHead.Rows(nInitIndex).Item("Price4") = ""
        dtHead.Rows(nInitIndex).Item("Total4") = ""

        dtHead.Rows(nInitIndex).Item("FPrice1") = ""
        dtHead.Rows(nInitIndex).Item("FTotal1") = ""
        dtHead.Rows(nInitIndex).Item("FPrice2") = ""
        dtHead.Rows(nInitIndex).Item("FTotal2") = ""
        dtHead.Rows(nInitIndex).Item("FPrice3") = ""
        dtHead.Rows(nInitIndex).Item("FTotal3") = ""
        dtHead.Rows(nInitIndex).Item("FPrice4") = ""
        dtHead.Rows(nInitIndex).Item("FTotal4") = ""
        dtHead.Rows(nInitIndex).Item("SPrice1") = ""
        dtHead.Rows(nInitIndex).Item("STotal1") = ""
        dtHead.Rows(nInitIndex).Item("SPrice2") = ""
        dtHead.Rows(nInitIndex).Item("STotal2") = ""
        dtHead.Rows(nInitIndex).Item("SPrice3") = ""
        dtHead.Rows(nInitIndex).Item("STotal3") = ""
        dtHead.Rows(nInitIndex).Item("SPrice4") = ""
        dtHead.Rows(nInitIndex).Item("STotal4") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice1") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal1") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice2") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal2") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice3") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal3") = ""
        dtHead.Rows(nInitIndex).Item("ZPrice4") = ""
        dtHead.Rows(nInitIndex).Item("ZTotal4") = ""

        dtHead.Rows(nInitIndex).Item("Outline1") = ""
        dtHead.Rows(nInitIndex).Item("Outline2") = ""
        dtHead.Rows(nInitIndex).Item("Outline3") = ""
        dtHead.Rows(nInitIndex).Item("Outline4") = ""
        dtHead.Rows(nInitIndex).Item("Outline5") = ""
        dtHead.Rows(nInitIndex).Item("Outline6") = ""
        dtHead.Rows(nInitIndex).Item("Outline7") = ""
        dtHead.Rows(nInitIndex).Item("Outline8") = ""

        dtHead.Rows(nInitIndex).Item("hStand1") = ""
        dtHead.Rows(nInitIndex).Item("hStand2") = ""

        dtHead.Rows(nInitIndex).Item("UserCode") = ""
        dtHead.Rows(nInitIndex).Item("Reference") = ""
        dtHead.Rows(nInitIndex).Item("Makeday") = ""
        dtHead.Rows(nInitIndex).Item("NewReCode") = ""
        dtHead.Rows(nInitIndex).Item("NewNowCode") = ""
        dtHead.Rows(nInitIndex).Item("ChangeFlg") = 0
        dtHead.Rows(nInitIndex).Item("表示") = False                 '表示・非表示更新機能で使用

        dtHead.Rows(nInitIndex).Item("UKPrice1") = ""        '実行系で使用
        dtHead.Rows(nInitIndex).Item("UGPrice1") = ""
        dtHead.Rows(nInitIndex).Item("UKPrice2") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice2") = ""
        dtHead.Rows(nInitIndex).Item("UKPrice3") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice3") = ""
        dtHead.Rows(nInitIndex).Item("UKPrice4") = ""
        dtHead.Rows(nInitIndex).Item("UGPrice4") = ""

        dtHead.Rows(nInitIndex).Item("KPrice1") = ""
        dtHead.Rows(nInitIndex).Item("KTotal1") = ""
        dtHead.Rows(nInitIndex).Item("KPrice2") = ""
        dtHead.Rows(nInitIndex).Item("KTotal2") = ""
        dtHead.Rows(nInitIndex).Item("KPrice3") = ""
        dtHead.Rows(nInitIndex).Item("KTotal3") = ""
        dtHead.Rows(nInitIndex).Item("KPrice4") = ""
        dtHead.Rows(nInitIndex).Item("KTotal4") = ""
    End Sub

    ''' <summary>
    ''' Overwrites sTargetField with sSourceField on every row of dtHead. Both names must be columns
    ''' of dtHead, and an empty table leaves nothing to do.
    ''' </summary>
    Public Sub CopyField(sSourceField As String, sTargetField As String)
        Dim nCurRow As Integer

        For nCurRow = 0 To dtHead.Rows.Count - 1
            dtHead.Rows(nCurRow).Item(sTargetField) = dtHead.Rows(nCurRow).Item(sSourceField)
        Next
    End Sub

    Public Function IsExistQuery(sWhere As String) As Boolean

        ' The filter is set on the shared dvHead and left there, so this call also changes what
        ' later readers of dvHead see. sWhere uses DataView filter expression syntax.
        dvHead.RowFilter = sWhere

        IsExistQuery = (dvHead.Count > 0)

    End Function

    Public Function GetDataRows(sWhere As String) As DataRow()

        ' Select takes the same expression syntax but leaves dvHead untouched. With no match it
        ' returns an empty array, not Nothing.
        Dim drData() As DataRow = dtHead.Select(sWhere)

        GetDataRows = drData

    End Function

    ' HeadNo の最大値取得
    Public Function GetHeadNoMax() As Integer

        Dim lngI As Integer
        Dim lngMax As Integer

        ' Starting at 0 means the result is never below 0. HeadNo values 3, 7 and 2 give 7, and an
        ' empty table or all-negative values give 0.
        lngMax = 0
        For lngI = 0 To dtHead.Rows.Count - 1
            If (lngMax < dtHead.Rows(lngI).Item("HeadNo")) Then
                lngMax = dtHead.Rows(lngI).Item("HeadNo")
            End If
        Next

        GetHeadNoMax = lngMax

    End Function

    ' HeadNo の最小値取得
    Public Function GetHeadNoMin() As Integer

        Dim lngI As Integer
        Dim lngMin As Integer

        ' Starting at 0 means the result is never above 0. HeadNo values 3, 7 and 2 give 0, while
        ' -4 and 2 give -4.
        lngMin = 0
        For lngI = 0 To dtHead.Rows.Count - 1
            If (lngMin > dtHead.Rows(lngI).Item("HeadNo")) Then
                lngMin = dtHead.Rows(lngI).Item("HeadNo")
            End If
        Next

        GetHeadNoMin = lngMin

    End Function

End Class
