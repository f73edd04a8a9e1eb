''' <summary>
''' Tests ClassInfo's two info windows, found through Application.OpenForms: the sheet shown before
''' a price (FormBeforeVal) and the text window (FormInfo2). Each test shows a window over a
''' throwaway parent form, reads its controls, and ends with UnloadForm. The asserts show that
''' UnloadForm disposes the window, while a user's Close only hides it. A repeated Show call reuses
''' the one open form, as Single() confirms.
''' </summary>
Public Class InfoTests

    <Fact>
    Public Sub ShowFormBeforeVal_ShowsSheetAndHidesOnUserClose()
        Dim info As New ClassInfo
        ' Each array row holds name, spec, unit and quantity, and lands one grid row lower, under
        ' the header row 0: rows(1,0) shows at (2,0).
        Dim rows(1, 3) As String
        rows(0, 0) = "普通作業員" : rows(0, 2) = "人" : rows(0, 3) = "0.5"
        rows(1, 0) = "トラック運搬" : rows(1, 1) = "2t" : rows(1, 3) = "1"
        Using parent As New Form
            info.ShowFormBeforeVal("特殊掘削", "硬土", "1m3当り", rows, parent)
            Dim frm As FormBeforeVal = Application.OpenForms.OfType(Of FormBeforeVal)().Single()
            Assert.True(frm.Visible)
            Assert.Equal("1m3当り", frm.LabelMakeValUnit.Text)
            Assert.Equal("トラック運搬", frm.GridMakeVal(2, 0))
            Assert.Equal("0.5", frm.GridMakeVal(1, 3))
            ' The row with a spec ("2t") is drawn at twice the header row's height.
            Assert.Equal(frm.GridMakeVal.Rows(0).HeightDisplay * 2, frm.GridMakeVal.Rows(2).HeightDisplay)
            ' A second, one-row sheet refills the same form, so the earlier second row must read
            ' empty.
            info.ShowFormBeforeVal("特殊掘削", "軟岩", "1m3当り", New String(,) {{"特殊作業員", "", "人", "0.2"}}, parent)
            Assert.Equal("特殊作業員", frm.GridMakeVal(1, 0))
            Assert.Equal("", frm.GridMakeVal.GetDataDisplay(2, 0))   ' the earlier sheet's row is gone
            frm.Close()                      ' the user's close only hides it
            Assert.False(frm.IsDisposed)
            Assert.False(frm.Visible)
            info.UnloadForm()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ShowForm_ShowsInfo2FileOrText()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "info2-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(dir)
        ' Written in code page 932, which ShowForm must decode to match the expected text.
        IO.File.WriteAllText(IO.Path.Combine(dir, "soil.txt"), "硬土の説明", Text.Encoding.GetEncoding(932))
        Dim info As New ClassInfo With {.InfoDir = dir & IO.Path.DirectorySeparatorChar, .TempDir = ""}
        Using parent As New Form
            Assert.True(info.ShowForm("soil.txt", "土質", parent))
            Dim frm As FormInfo2 = Application.OpenForms.OfType(Of FormInfo2)().Single()
            Assert.Equal("硬土の説明", frm.TextInfo.Text)
            Assert.Equal("土質", frm.LabelCaption.Text)
            ' A name that is no file in InfoDir is shown as the text itself.
            info.ShowForm("そのまま表示する説明", "数量", parent)
            Assert.Equal("そのまま表示する説明", frm.TextInfo.Text)
            info.UnloadForm()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub FormBeforeVal_KeepsItsSizeInLocalSettings()
        Dim sPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ClassInfo).Assembly.Location), "LandSetting.xml")
        ' The settings start with only an empty Other element; the resize then writes
        ' SpeInfoBeforeValWidth at once, before any close.
        IO.File.WriteAllText(sPath, "<?xml version=""1.0"" encoding=""utf-8""?><Root><Other /></Root>")
        Dim info As New ClassInfo
        Try
            Using parent As New Form
                info.ShowFormBeforeVal("", "", "", New String(0, 3) {}, parent)
                Application.OpenForms.OfType(Of FormBeforeVal)().Single().Size = New Drawing.Size(420, 380)
                Assert.Equal("420", GetLocalSettingStr("Other", "SpeInfoBeforeValWidth", False))
                info.UnloadForm()
                info.ShowFormBeforeVal("", "", "", New String(0, 3) {}, parent)
                Assert.Equal(380, Application.OpenForms.OfType(Of FormBeforeVal)().Single().Height)
            End Using
        Finally
            ' Unloading again in Finally leaves no form open after a failed assert, and deleting
            ' the file keeps the stored size from other tests.
            info.UnloadForm()
            IO.File.Delete(sPath)
        End Try
    End Sub

End Class
