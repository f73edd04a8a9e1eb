' Exports the rows of the class's dtHead table to clsHead.csv on the current user's desktop.
' SaveFile writes a header line of 81 column names first, replacing any existing file, then
' appends one line per row, reading the same columns by name in the same order. Some columns pass
' through CsvField and the rest are written as their plain string form. dtHead must already be
' filled before the call, and each listed column must exist in it, since DataRow.Item throws
' ArgumentException for an unknown column name.
Partial Public Class classDataHead

    Public Sub SaveFile()

        ' Holds the CSV text of one line at a time, first the header and then each data row,
        ' despite its name.
        Dim strSQL As String
        Dim strFile As String
        ' DesktopDirectory is the current user's physical desktop folder, so the export always
        ' lands there and no file dialog or setting is consulted.
        Dim strPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' The file name is fixed, so each call writes to the same path and the previous export is
        ' overwritten, not kept beside the new one.
        strFile = AddYenMark(strPath) & "clsHead.csv"

        strSQL = ""
        strSQL = ""

        ' The order of these names must match the order of the Item reads in the loop below one
        ' for one: inserting or moving a column in only one of the two lists shifts every later
        ' value under the wrong heading.
        strSQL = strSQL & "HeadNo,"
        strSQL = strSQL & "ID,"
        strSQL = strSQL & "Code,"
        strSQL = strSQL & "ReCode,"
        strSQL = strSQL & "NowCode,"
        strSQL = strSQL & "Level0,"
        strSQL = strSQL & "Level1,"
        strSQL = strSQL & "Level2,"
        strSQL = strSQL & "Level3,"
        strSQL = strSQL & "hName,"
        strSQL = strSQL & "hStand,"
        strSQL = strSQL & "hUnit,"
        strSQL = strSQL & "Quantity1,"
        strSQL = strSQL & "Price1,"
        strSQL = strSQL & "Total1,"
        strSQL = strSQL & "Quantity2,"
        strSQL = strSQL & "Price2,"
        strSQL = strSQL & "Total2,"
        strSQL = strSQL & "Quantity3,"
        strSQL = strSQL & "Price3,"
        strSQL = strSQL & "Total3,"
        strSQL = strSQL & "Quantity4,"
        strSQL = strSQL & "Price4,"
        strSQL = strSQL & "Total4,"
        strSQL = strSQL & "FPrice1,"
        strSQL = strSQL & "FTotal1,"
        strSQL = strSQL & "FPrice2,"
        strSQL = strSQL & "FTotal2,"
        strSQL = strSQL & "FPrice3,"
        strSQL = strSQL & "FTotal3,"
        strSQL = strSQL & "FPrice4,"
        strSQL = strSQL & "FTotal4,"
        strSQL = strSQL & "SPrice1,"
        strSQL = strSQL & "STotal1,"
        strSQL = strSQL & "SPrice2,"
        strSQL = strSQL & "STotal2,"
        strSQL = strSQL & "SPrice3,"
        strSQL = strSQL & "STotal3,"
        strSQL = strSQL & "SPrice4,"
        strSQL = strSQL & "STotal4,"
        strSQL = strSQL & "ZPrice1,"
        strSQL = strSQL & "ZTotal1,"
        strSQL = strSQL & "ZPrice2,"
        strSQL = strSQL & "ZTotal2,"
        strSQL = strSQL & "ZPrice3,"
        strSQL = strSQL & "ZTotal3,"
        strSQL = strSQL & "ZPrice4,"
        strSQL = strSQL & "ZTotal4,"
        strSQL = strSQL & "Outline1,"
        strSQL = strSQL & "Outline2,"
        strSQL = strSQL & "Outline3,"
        strSQL = strSQL & "Outline4,"
        strSQL = strSQL & "Outline5,"
        strSQL = strSQL & "Outline6,"
        strSQL = strSQL & "Outline7,"
        strSQL = strSQL & "Outline8,"
        strSQL = strSQL & "hStand1,"
        strSQL = strSQL & "hStand2,"
        strSQL = strSQL & "UserCode,"
        strSQL = strSQL & "Reference,"
        strSQL = strSQL & "Makeday,"
        strSQL = strSQL & "NewReCode,"
        strSQL = strSQL & "NewNowCode,"
        strSQL = strSQL & "ChangeFlg,"
        ' Written as-is; the file is written as UTF-8, the default encoding for
        ' My.Computer.FileSystem.WriteAllText, so the non-ASCII name survives.
        strSQL = strSQL & "表示,"
        strSQL = strSQL & "UKPrice1,"
        strSQL = strSQL & "UGPrice1,"
        strSQL = strSQL & "UKPrice2,"
        strSQL = strSQL & "UGPrice2,"
        strSQL = strSQL & "UKPrice3,"
        strSQL = strSQL & "UGPrice3,"
        strSQL = strSQL & "UKPrice4,"
        strSQL = strSQL & "UGPrice4,"
        strSQL = strSQL & "KPrice1,"
        strSQL = strSQL & "KTotal1,"
        strSQL = strSQL & "KPrice2,"
        strSQL = strSQL & "KTotal2,"
        strSQL = strSQL & "KPrice3,"
        strSQL = strSQL & "KTotal3,"
        strSQL = strSQL & "KPrice4,"
        ' The header ends with a trailing comma, like each data line, so both split into 82 fields
        ' with an empty last one and their columns stay aligned.
        strSQL = strSQL & "KTotal4,"

        ' The header text holds no CR+LF, so the Replace leaves it unchanged; the appended vbCrLf
        ' ends the header line.
        strSQL = Replace(strSQL, vbCrLf, " ") & vbCrLf
        ' Append is False here, which truncates or creates the file; this call must come before
        ' the loop, otherwise rows would be added onto whatever an earlier export left behind.
        My.Computer.FileSystem.WriteAllText(strFile, strSQL, False)

        Dim i As Integer
        ' With zero rows the loop body never runs and the file holds only the header line.
        For i = 0 To dtHead.Rows.Count - 1
            ' Cleared for each row so that only this row's text is appended at the end of the
            ' iteration.
            strSQL = ""
            ' With & (and in CsvField), a DBNull value becomes an empty string, so null cells export
            ' as empty fields rather than throwing. Text fields go through CsvField, which quotes a
            ' value holding a comma, a quote or a line break.
            strSQL = strSQL & dtHead.Rows(i).Item("HeadNo") & ","
            ' HeadNo and ID are written without CsvField, so their text appears exactly as the
            ' value's default string conversion gives it.
            strSQL = strSQL & dtHead.Rows(i).Item("ID") & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Code")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("ReCode")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("NowCode")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Level0")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Level1")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Level2")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Level3")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("hName")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("hStand")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("hUnit")) & ","
            ' The quantity, price and total columns for groups 1 to 4, and the F, S and Z groups
            ' after them, are concatenated raw; their order here mirrors the header block from
            ' Quantity1 to ZTotal4.
            strSQL = strSQL & dtHead.Rows(i).Item("Quantity1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Price1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Total1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Quantity2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Price2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Total2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Quantity3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Price3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Total3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Quantity4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Price4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("Total4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FPrice1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FTotal1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FPrice2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FTotal2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FPrice3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FTotal3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FPrice4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("FTotal4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("SPrice1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("STotal1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("SPrice2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("STotal2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("SPrice3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("STotal3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("SPrice4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("STotal4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZPrice1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZTotal1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZPrice2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZTotal2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZPrice3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZTotal3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZPrice4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("ZTotal4") & ","
            ' Outline1 through NewNowCode go back through CsvField, so these free-text fields can
            ' hold separators without splitting the record.
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline1")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline2")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline3")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline4")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline5")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline6")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline7")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Outline8")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("hStand1")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("hStand2")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("UserCode")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Reference")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("Makeday")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("NewReCode")) & ","
            strSQL = strSQL & CsvField(dtHead.Rows(i).Item("NewNowCode")) & ","
            ' ChangeFlg and 表示 are written raw, as the text form of whatever value the cell holds.
            strSQL = strSQL & dtHead.Rows(i).Item("ChangeFlg") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("表示") & ","
            ' The UK/UG pairs and the K price/total pairs follow the same 1-to-4 order as the
            ' header, interleaved by index rather than grouped by prefix.
            strSQL = strSQL & dtHead.Rows(i).Item("UKPrice1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UGPrice1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UKPrice2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UGPrice2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UKPrice3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UGPrice3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UKPrice4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("UGPrice4") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KPrice1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KTotal1") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KPrice2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KTotal2") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KPrice3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KTotal3") & ","
            strSQL = strSQL & dtHead.Rows(i).Item("KPrice4") & ","
            ' This last field also ends with a comma, keeping the row's field count equal to the
            ' header's: 81 values plus one empty trailing field.
            strSQL = strSQL & dtHead.Rows(i).Item("KTotal4") & ","

            ' Only CR+LF pairs are replaced, so text such as "A" & vbCrLf & "B" exports as "A B"
            ' and the record stays on one line. A lone CR or LF is not replaced; CsvField has quoted
            ' its field, so the record still reads as one.
            strSQL = Replace(strSQL, vbCrLf, " ") & vbCrLf
            ' Append is True, so each row is added after the header and the rows before it; the
            ' file is opened and closed once per row, and a write that fails partway leaves a file
            ' holding the header and the rows written so far.
            My.Computer.FileSystem.WriteAllText(strFile, strSQL, True)
        Next

    End Sub

End Class
