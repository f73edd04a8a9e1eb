Option Strict Off
Option Explicit On

Partial Friend Class ClassStream

    ''' <summary>
    ''' Places each character of a shown string: rows 5 and 6 of sTjChar get the page position of
    ''' the character's origin (rotated, Y counted from the top as for lines), and the text matrix
    ''' moves on by the character's width, the character and word spacing, the horizontal scaling
    ''' and any TJ adjustment in row 4.
    ''' </summary>
    Private Sub TjCharToTjXY(ByRef lWIndex As Integer, ByRef sTjChar(,) As String, ByRef lTjCharCnt As Integer, ByRef eCmapId As genmCmap)
        Dim i As Integer
        Dim cTfs As Decimal = CDec(ThatsNullNum(mvPara(GEnumPara.epTfs), 0))
        Dim cTc As Decimal = CDec(ThatsNullNum(mvPara(GEnumPara.epTc), 0))
        Dim cTw As Decimal = CDec(ThatsNullNum(mvPara(GEnumPara.epTw), 0))
        Dim cTh As Decimal = CDec(ThatsNullNum(mvPara(GEnumPara.epTh), 100)) / 100
        Dim matUser(2, 2) As Decimal
        Dim cX As Decimal
        Dim cY As Decimal
        Dim cTx As Decimal
        Dim lCid As Integer
        Dim lW As Integer
        Dim clsW As ClassW = Nothing

        On Error Resume Next

        If gcW IsNot Nothing AndAlso lWIndex >= 0 AndAlso lWIndex <= UBound(gcW) Then clsW = gcW(lWIndex)

        For i = 0 To lTjCharCnt - 1
            ' A TJ number before this character moves it back by thousandths of the font size.
            Dim cTume As Decimal = CDec(ThatsNullNum(sTjChar(GEnumTjItem.etjiTume, i), 0))
            If cTume <> 0 Then MoveTm(-cTume / 1000 * cTfs * cTh)

            MulMatrix(mmatTm, mmatCtm, matUser)
            cX = matUser(2, 0)
            cY = matUser(2, 1)
            CalcRotate(cX, cY)
            cY = SitaYToUeY(cY)
            sTjChar(GEnumTjItem.etjiX1, i) = CStr(Math.Round(cX, 4))
            sTjChar(GEnumTjItem.etjiY1, i) = CStr(Math.Round(cY, 4))

            lCid = 0
            If Len(sTjChar(GEnumTjItem.etjiCid, i)) > 0 Then lCid = CInt("&H" & sTjChar(GEnumTjItem.etjiCid, i))
            If clsW IsNot Nothing Then
                lW = clsW.CidToW(lCid, ThatsNull(sTjChar(GEnumTjItem.etjiCode, i)), eCmapId)
            Else
                lW = 1000
            End If
            cTx = CDec(lW) / 1000 * cTfs + cTc
            If sTjChar(GEnumTjItem.etjiMoji, i) = " " Then cTx += cTw
            MoveTm(cTx * cTh)
        Next

        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>Tm = [1 0 0 1 cTx 0] x Tm.</summary>
    Private Sub MoveTm(ByVal cTx As Decimal)
        mmatTm(2, 0) = mmatTm(2, 0) + cTx * mmatTm(0, 0)
        mmatTm(2, 1) = mmatTm(2, 1) + cTx * mmatTm(0, 1)
    End Sub

End Class
