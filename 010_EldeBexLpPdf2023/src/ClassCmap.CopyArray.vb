' Replaces this map's CID-to-Unicode or source-to-CID lookup arrays with another map's, with
' errors suppressed; if any read of that group fails, all four of its arrays are reset to minimal
' shapes and the error is cleared.
Partial Class ClassCmap

    Private mlSourceToCidRangeIndex(,) As Integer
    Private msSourceToCidRange() As String
    Private mlCidToUnicodeRangeIndex(,) As Integer
    Private msCidToUnicodeRange() As String

    Friend Sub CopyBfArray(ByRef clsSource As EldeBex.LpPdf2023.ClassCmap)
        On Error Resume Next
        ' Clearing first means a read that fails leaves its field Nothing rather than holding the
        ' previous map's data.
        mlCidToUnicodeCharIndex = Nothing
        msCidToUnicodeChar = Nothing
        mlCidToUnicodeRangeIndex = Nothing
        msCidToUnicodeRange = Nothing

        mlCidToUnicodeCharIndex = clsSource.ArrayCidToUnicodeCharIndex
        msCidToUnicodeChar = clsSource.ArrayCidToUnicodeChar
        mlCidToUnicodeRangeIndex = clsSource.ArrayCidToUnicodeRangeIndex
        msCidToUnicodeRange = clsSource.ArrayCidToUnicodeRange

        ' Err.Number is checked once after all four reads, so one failure also resets arrays that
        ' were read successfully.
        If (Err.Number <> 0) Then
            ReDim mlCidToUnicodeCharIndex(0, 0)
            ReDim msCidToUnicodeChar(0)
            ' The range index gets bounds (1, 0), two rows by one column, unlike the (0, 0) char
            ' index.
            ReDim mlCidToUnicodeRangeIndex(1, 0)
            ReDim msCidToUnicodeRange(0)

            Err.Clear()
        End If
    End Sub

    Friend Sub CopyCmapArray(ByRef clsSource As EldeBex.LpPdf2023.ClassCmap)
        On Error Resume Next
        mlSourceToCidCharIndex = Nothing
        msSourceToCidChar = Nothing
        mlSourceToCidRangeIndex = Nothing
        msSourceToCidRange = Nothing

        mlSourceToCidCharIndex = clsSource.ArraySourceToCidCharIndex
        msSourceToCidChar = clsSource.ArraySourceToCidChar
        mlSourceToCidRangeIndex = clsSource.ArraySourceToCidRangeIndex
        msSourceToCidRange = clsSource.ArraySourceToCidRange
        ' Same single check as in CopyBfArray, applied to the source-to-CID group.
        If (Err.Number <> 0) Then
            ReDim mlSourceToCidCharIndex(0, 0)
            ReDim msSourceToCidChar(0)
            ReDim mlSourceToCidRangeIndex(1, 0)
            ReDim msSourceToCidRange(0)

            Err.Clear()
        End If
    End Sub

End Class
