' Migrates database tables and settings files from an older yearly edition into a newer one.
' OldToNew picks a database copy routine by source year, then patches option rows in the target
' database, copies INI or XML settings into XML settings files, copies the minimum-price settings
' database for 2012 and later sources, and finally rewrites a checker INI. Callers set every path,
' year, flag and progress window through the properties before calling OldToNew, since nothing
' checks them until it runs. Progress from the database routines is mapped into the caller's
' window of the shared wait form. The compaction flag is raised only by a database copy that runs
' to its end.
Option Strict Off
Option Explicit On

Friend Class ClassSet
    ''' <summary>
    ''' Database file read by the year routines; the settings helpers never open it.
    ''' </summary>
    Private msSourcePath As String
    ''' <summary>
    ''' Target database file: written by the year routines, then reopened by ConvertTo2006 and
    ''' ConvertTo2008 to patch option rows.
    ''' </summary>
    Private msTargetPath As String
    ''' <summary>
    ''' Selects the year routine and every settings branch in OldToNew. It also changes section
    ''' handling in CopySettingIniToXml and drives the folder rewrite in CopySettingLpNetIni.
    ''' </summary>
    Private mnSourceYear As Integer
    ''' <summary>
    ''' Compared with the source year in OldToNewFrom2005 and OldToNewSetMinPriceFrom2012 to choose
    ''' between a full copy and a filtered one.
    ''' </summary>
    Private mnTargetYear As Integer
    ''' <summary>
    ''' Passed ByRef into the year routines, which set it to True only after both connections have
    ''' closed normally.
    ''' </summary>
    Private mbNeedCompact As Boolean
    ''' <summary>
    ''' Ends of the progress window, in the wait form's percent scale, onto which ShowPercent maps a
    ''' local 0 to 100.
    ''' </summary>
    Private mnPerArea1 As Integer
    Private mnPerArea2 As Integer

    '旧ファイルのパス
    Private msOldLpHeader As String
    ''' <summary>
    ''' Settings paths come in old/new pairs: each old file is read and its sections are written
    ''' into the matching new file, which must already exist or the copy is skipped.
    ''' </summary>
    Private msNewSettingFile As String
    Private msOldSettingFile As String
    Private msNewCsvConv As String
    Private msOldCsvConv As String
    ''' <summary>
    ''' Minimum-price databases, opened as a source and target pair by OldToNewSetMinPriceFrom2012
    ''' for source years 2012 and later.
    ''' </summary>
    Private msNewSetMinPrice As String
    Private msOldSetMinPrice As String
    ''' <summary>
    ''' Gate for the settings tables (environment, options, print widths and similar) in the year
    ''' routines; when False those tables keep the target's contents.
    ''' </summary>
    Private mbHikitugiSettei As Boolean
    ''' <summary>
    ''' Gate for copying the word and word-index tables in the year routines.
    ''' </summary>
    Private mbHikitugiKousyu As Boolean

    Friend Property IsHikitugiSettei As Boolean
        Get
            Return mbHikitugiSettei
        End Get
        Set(value As Boolean)
            mbHikitugiSettei = value
        End Set
    End Property

    Friend Property IsHikitugiKousyu As Boolean
        Get
            Return mbHikitugiKousyu
        End Get
        Set(value As Boolean)
            mbHikitugiKousyu = value
        End Set
    End Property

    Friend Property SourcePath As String
        Get
            Return msSourcePath
        End Get
        Set(value As String)
            msSourcePath = value
        End Set
    End Property

    Friend Property TargetPath As String
        Get
            Return msTargetPath
        End Get
        Set(value As String)
            msTargetPath = value
        End Set
    End Property

    Friend Property SourceYear As Integer
        Get
            Return mnSourceYear
        End Get
        Set(value As Integer)
            mnSourceYear = value
        End Set
    End Property

    Friend Property TargetYear As Integer
        Get
            Return mnTargetYear
        End Get
        Set(value As Integer)
            mnTargetYear = value
        End Set
    End Property

    ''' <summary>
    ''' Read after OldToNew to decide on compaction. Inside the class it is only ever set to True,
    ''' so a False held before the run stays False when every year routine exits early or fails.
    ''' </summary>
    Friend Property NeedCompact As Boolean
        Get
            Return mbNeedCompact
        End Get
        Set(value As Boolean)
            mbNeedCompact = value
        End Set
    End Property

    ''' <summary>
    ''' Text file of header entries, read only by OldToNewFrom2003; an empty or missing path skips
    ''' that step without an error.
    ''' </summary>
    Friend Property OldLpHeaderPath As String
        Get
            Return msOldLpHeader
        End Get
        Set(value As String)
            msOldLpHeader = value
        End Set
    End Property

    ''' <summary>
    ''' Only OldToNew and its helpers read these paths. The old and new settings paths also supply
    ''' the two folders compared in CopySettingLpNetIni.
    ''' </summary>
    Friend WriteOnly Property OldSettingFilePath As String
        Set(value As String)
            msOldSettingFile = value
        End Set
    End Property

    Friend WriteOnly Property NewSettingFilePath As String
        Set(value As String)
            msNewSettingFile = value
        End Set
    End Property

    Friend WriteOnly Property OldCsvConvPath As String
        Set(value As String)
            msOldCsvConv = value
        End Set
    End Property

    Friend WriteOnly Property NewCsvConvPath As String
        Set(value As String)
            msNewCsvConv = value
        End Set
    End Property

    Friend WriteOnly Property OldSetMinPricePath As String
        Set(value As String)
            msOldSetMinPrice = value
        End Set
    End Property

    Friend WriteOnly Property NewSetMinPricePath As String
        Set(value As String)
            msNewSetMinPrice = value
        End Set
    End Property

    ''' <summary>
    ''' PerRange1 is the value shown at 0 percent and PerRange2 the value at 100 percent; nothing
    ''' requires PerRange1 to be the smaller.
    ''' </summary>
    Friend WriteOnly Property PerRange1 As Integer
        Set(value As Integer)
            mnPerArea1 = value
        End Set
    End Property

    Friend WriteOnly Property PerRange2 As Integer
        Set(value As Integer)
            mnPerArea2 = value
        End Set
    End Property

    '--------------------------------------------------------------------
    'PURPOSE:進捗率の表示
    '--------------------------------------------------------------------
    Private Sub ShowPercent(ByVal nPercent As Integer)
        ' Maps the local percent linearly into the window; Int truncates the scaled part before
        ' the lower end is added. Example: window 10 to 13 at 50 percent gives 3*50/100 = 1.5,
        ' truncated to 1, plus 10 shows 11.
        mdlMain.frmWait.SetPercent(CInt(Int((mnPerArea2 - mnPerArea1) * nPercent / 100) + mnPerArea1))
    End Sub

    '--------------------------------------------------------------------
    'PURPOSE:移行の実行
    '--------------------------------------------------------------------
    Friend Sub OldToNew()
        ' Every later step still runs when an earlier one fails. The first error of the two
        ' database steps is passed on at the end.
        Dim exErr As Exception = Nothing
        ' Resume Next lets a failing year routine hand control back here: its rethrown exception
        ' only sets Err, and execution goes on with the next statement.
        On Error Resume Next
        '-----------------------------------------------------------
        '２００２までの旧バージョン支払明細DB情報の移行
        '-----------------------------------------------------------
        Select Case mnSourceYear
            ' Years outside 2000 to 2099 match no case, so no database data is copied and no error
            ' is raised; the settings steps below still run for whatever ranges they match.
            Case 2000 To 2002
                OldToNewFrom2002(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            Case 2003 To 2004
                OldToNewFrom2003(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
            Case 2005 To 2099
                OldToNewFrom2005(mnSourceYear, mnTargetYear, msSourcePath, msTargetPath, mbNeedCompact)
        End Select
        ' GetException keeps the exception object itself, so the caller later sees the type and
        ' message thrown inside the year routine.
        If Err.Number <> 0 Then exErr = Err.GetException()
        '-----------------------------------------------------------
        '２００５までの旧バージョン用設定ＤＢにコード等の情報を移行
        '-----------------------------------------------------------
        Select Case mnSourceYear
            ' Both patches act on the target database after the copy, and the 2006 patch always
            ' precedes the 2008 one. They also run when the copy failed, or was skipped because a
            ' file was missing.
            Case 2000 To 2005
                Call ConvertTo2006()
                Call ConvertTo2008()
            Case 2006, 2007
                Call ConvertTo2008()
        End Select
        ' Settings files are read as INI for sources from 2003 to 2011 and as XML from 2012 on;
        ' sources from 2000 to 2002 get no settings file copy at all.
        Select Case mnSourceYear
            Case 2003 To 2011
                CopySettingIniToXml(msOldSettingFile, msNewSettingFile)
            Case 2012 To 2099
                Call CopySettingXmlToXml(msOldSettingFile, msNewSettingFile)
        End Select
        ' CSV conversion settings are copied only for sources from 2005 on; earlier sources leave
        ' the new CSV conversion file untouched.
        Select Case mnSourceYear
            Case 2005 To 2011
                CopySettingIniToXml(msOldCsvConv, msNewCsvConv)
            Case 2012 To 2099
                Call CopySettingXmlToXml(msOldCsvConv, msNewCsvConv)
        End Select
        Select Case mnSourceYear
            Case 2012 To 2099
                ' Of the settings steps, only this one lets an exception reach this level, since
                ' it rethrows from its handler while the other helpers clear their own errors.
                Call OldToNewSetMinPriceFrom2012(mnSourceYear, mnTargetYear, msOldSetMinPrice, msNewSetMinPrice)
        End Select
        ' An error caught here is kept only when the earlier check kept nothing, so a year routine
        ' failure takes precedence.
        If Err.Number <> 0 AndAlso exErr Is Nothing Then exErr = Err.GetException()
        ' Runs for every source year, after all other steps. It receives the settings file paths
        ' only to take their folders.
        CopySettingLpNetIni(msOldSettingFile, msNewSettingFile)
        ' Trapping is switched off before the throw; under Resume Next the Throw would itself be
        ' resumed and the failure lost.
        On Error GoTo 0
        If exErr IsNot Nothing Then Throw exErr
    End Sub

    '--------------------------------------------------------------------
    'PURPOSE:設定内容を旧の設定（INIファイル）から新しい設定（XMLファイル）へ変換
    'PARAMETER:    sSourcePath - I - 入力設定ファイルパス
    '              sTargetPath - I - 出力設定ファイルパス
    '--------------------------------------------------------------------
    Private Sub CopySettingIniToXml(sSourcePath As String, sTargetPath As String)
        ' A failing read or write does not stop the copy: execution resumes at the next statement,
        ' so later keys and sections are still processed, and the error is cleared at the end.
        On Error Resume Next
        Dim nLenSections As Integer
        Dim nLenKeys As Integer
        Dim Sections() As String
        Dim nIdxSec As Integer
        Dim Keys() As String
        Dim nIdxKey As Integer
        Dim sValue As String
        Dim sSetValue As String
        Dim bNext As Boolean

        Dim clsIniFile As ClassHandleIniFile

        ' Both files must already exist. The target is never created here, so a missing new
        ' settings file makes the whole copy a silent no-op.
        If Microsoft.VisualBasic.Len(sSourcePath) <= 0 OrElse System.IO.File.Exists(sSourcePath) = False Then
            Exit Sub
        End If
        If Microsoft.VisualBasic.Len(sTargetPath) <= 0 OrElse System.IO.File.Exists(sTargetPath) = False Then
            Exit Sub
        End If
        clsIniFile = New ClassHandleIniFile
        clsIniFile.FileName = sSourcePath
        ' EnumSection fills Sections and returns the count; the loop bound comes from that count,
        ' not from the array.
        nLenSections = clsIniFile.EnumSection(Sections)
        For nIdxSec = 0 To nLenSections - 1
            ' bNext True keeps a section out of the key-by-key copy below, because it is either
            ' dropped or converted here; False copies every key. Matching is on upper-cased names,
            ' so section names are case-insensitive.
            Select Case UCase(Sections(nIdxSec))
                Case UCase("ValVariable")
                    bNext = True
                Case UCase("単価摘要")
                    ' This section is dropped for sources before 2011 and copied key by key from
                    ' 2011 on.
                    bNext = (mnSourceYear < 2011)
                ' A file counts as a CSV conversion file when its full path contains CSVCONV in
                ' any case. Only in such a file are these o-prefixed sections left out, since
                ' their WIDTH serves below as the comparison value; in other settings files they
                ' are copied as they are.
                Case "OSYOSIKI", "OFONT", "OVAL", "OHEAD", "OREPORT", "OENTRY",
                    "OHEADUNITPRICE", "OPLANTPRICE", "OVALCHECK"
                    'オプション確認：設定ＤＢへ移行する項目（「CSVConv変換」処理用の設定ファイルの１項目名がＣＳＶ変換設定ＤＢのテーブル名と同じであった場合）
                    bNext = (sSourcePath.ToUpper().IndexOf("CSVCONV") > -1)
                ' In a CSV conversion file these sections are never copied key by key: their WIDTH
                ' is rescaled into the ColWidth section instead. In other settings files they take
                ' the normal key copy.
                Case "VAL", "HEAD", "REPORT", "HEADUNITPRICE",
                    "PLANTPRICE", "VALCHECK", "ENTRY"
                    If sSourcePath.ToUpper().IndexOf("CSVCONV") > -1 Then
                        ' For sources before 2011, ENTRY is dropped outright, without the width
                        ' conversion.
                        If UCase(Sections(nIdxSec)) = "ENTRY" AndAlso mnSourceYear < 2011 Then
                            bNext = True
                        Else
                            bNext = True
                            clsIniFile.Section = Sections(nIdxSec)
                            sValue = clsIniFile.GetString("WIDTH")
                            ' Strips one pair of surrounding double quotes and keeps the inner
                            ' spaces, so a quoted value such as " 5,6 " stays padded. A bare pair
                            ' of quotes becomes empty, and an unquoted value is trimmed.
                            If sValue.Length >= 2 AndAlso sValue.Substring(0, 1) = """" AndAlso sValue.Substring(sValue.Length - 1, 1) = """" Then
                                If sValue.Length = 2 Then
                                    sValue = ""
                                Else
                                    sValue = sValue.Substring(1, sValue.Length - 2)
                                End If
                            Else
                                sValue = sValue.Trim()
                            End If
                            '総合単価行の設定
                            Dim sOprSec As String = ""
                            Dim sPriSec As String = ""
                            ' Each width section has an o-prefixed counterpart in the same file.
                            ' Its WIDTH is read and unquoted the same way and is used only for the
                            ' comparison.
                            Select Case Microsoft.VisualBasic.UCase(Sections(nIdxSec))
                                Case "VAL"
                                    sOprSec = "oVal"
                                Case "HEAD"
                                    sOprSec = "oHead"
                                Case "REPORT"
                                    sOprSec = "oReport"
                                Case "ENTRY"
                                    sOprSec = "oEntry"
                                Case "HEADUNITPRICE"
                                    sOprSec = "oHeadUnitPrice"
                                Case "PLANTPRICE"
                                    sOprSec = "oPlantPrice"
                                Case "VALCHECK"
                                    sOprSec = "oValCheck"
                            End Select
                            ' Moving the reader to the counterpart section does not disturb the
                            ' key copy, because these sections never reach it.
                            clsIniFile.Section = sOprSec
                            sPriSec = clsIniFile.GetString("WIDTH")
                            If sPriSec.Length >= 2 AndAlso sPriSec.Substring(0, 1) = """" AndAlso sPriSec.Substring(sPriSec.Length - 1, 1) = """" Then
                                If sPriSec.Length = 2 Then
                                    sPriSec = ""
                                Else
                                    sPriSec = sPriSec.Substring(1, sPriSec.Length - 2)
                                End If
                            Else
                                sPriSec = sPriSec.Trim()
                            End If
                            '旧エントリの内容が異なる場合
                            If sValue <> "" AndAlso (sPriSec = "" OrElse (sPriSec <> "" AndAlso sPriSec <> sValue)) Then
                                CopySettingConvertCsvConvFrom2019(sTargetPath, Sections(nIdxSec), sValue)
                            End If
                        End If
                    Else
                        bNext = False
                    End If
                Case Else
                    bNext = False
            End Select
            If bNext = False Then
                ' GetString below reads from the section selected here, so the section must be set
                ' before the keys are enumerated and read.
                clsIniFile.Section = Sections(nIdxSec)
                nLenKeys = clsIniFile.EnumSectionKey(Keys)
                For nIdxKey = 0 To nLenKeys - 1
                    ' Five key names that contain the numero sign are written with No in its
                    ' place; every other key keeps its name. The value is still read under the
                    ' original key.
                    Select Case Keys(nIdxKey)
                        Case "工事№" : sSetValue = "工事No"
                        Case "工事№前" : sSetValue = "工事No前"
                        Case "工事№後" : sSetValue = "工事No後"
                        Case "工事№表示" : sSetValue = "工事No表示"
                        Case "工事№Style" : sSetValue = "工事NoStyle"
                        Case Else : sSetValue = Keys(nIdxKey)
                    End Select
                    sValue = clsIniFile.GetString(Keys(nIdxKey))
                    If sValue.Length >= 2 AndAlso sValue.Substring(0, 1) = """" AndAlso sValue.Substring(sValue.Length - 1, 1) = """" Then
                        If sValue.Length = 2 Then
                            sValue = ""
                        Else
                            sValue = sValue.Substring(1, sValue.Length - 2)
                        End If
                    Else
                        sValue = sValue.Trim()
                    End If
                    ' Written under the same section name in the target file; sections are never
                    ' renamed.
                    PutXmlSetting(sTargetPath, Sections(nIdxSec), sSetValue, sValue)
                Next
            End If
        Next
        Erase Sections
        Erase Keys
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Mirrors CopySettingIniToXml for XML sources, with these differences. There is no source-year
    ''' test, so ENTRY is always converted and the section dropped for old INI sources is copied.
    ''' Width sections outside a CSV conversion file are skipped rather than copied. Values are
    ''' copied verbatim, with no quote stripping or key renaming. The ByRef paths are never
    ''' reassigned.
    ''' </summary>
    Private Sub CopySettingXmlToXml(ByRef sSourcePath As String, ByRef sTargetPath As String)
        On Error Resume Next
        Dim Sections() As String
        Dim nIdxSec As Integer
        Dim Keys() As String
        Dim nIdxKey As Integer
        Dim sKey As String
        Dim sValue As String
        Dim bNext As Boolean

        ' An empty or missing path on either side ends the copy before anything is written.
        If Microsoft.VisualBasic.Len(sSourcePath) <= 0 Then Exit Sub
        If Microsoft.VisualBasic.Len(sTargetPath) <= 0 Then Exit Sub
        If Not System.IO.File.Exists(sSourcePath) Then Exit Sub
        If Not System.IO.File.Exists(sTargetPath) Then Exit Sub
        ' The section list comes back as an array, so its Length drives the loop.
        Sections = GetXmlSettingSections(sSourcePath)
        For nIdxSec = 0 To Sections.Length - 1
            Select Case UCase(Sections(nIdxSec))
                Case UCase("ValVariable")
                    bNext = True
                Case "OSYOSIKI", "OFONT", "OVAL", "OHEAD", "OREPORT", "OENTRY",
                    "OHEADUNITPRICE", "OPLANTPRICE", "OVALCHECK"
                    'オプション確認：設定ＤＢへ移行する項目（「CSVConv変換」処理用の設定ファイルの１項目名がＣＳＶ変換設定ＤＢのテーブル名と同じであった場合）
                    bNext = (sSourcePath.ToUpper().IndexOf("CSVCONV") > -1)
                ' In a CSV conversion file the WIDTH of these sections is rescaled; in any other
                ' file the sections are skipped entirely.
                Case "VAL", "HEAD", "REPORT", "ENTRY",
                    "HEADUNITPRICE", "PLANTPRICE", "VALCHECK"
                    If sSourcePath.ToUpper().IndexOf("CSVCONV") > -1 Then
                        bNext = True
                        sValue = GetXmlSettingStr(sSourcePath, Sections(nIdxSec), "WIDTH")
                        '総合単価行の設定
                        Dim sOprSec As String = ""
                        Dim sPriSec As String = ""
                        Select Case Microsoft.VisualBasic.UCase(Sections(nIdxSec))
                            Case "VAL"
                                sOprSec = "oVal"
                            Case "HEAD"
                                sOprSec = "oHead"
                            Case "REPORT"
                                sOprSec = "oReport"
                            Case "ENTRY"
                                sOprSec = "oEntry"
                            Case "HEADUNITPRICE"
                                sOprSec = "oHeadUnitPrice"
                            Case "PLANTPRICE"
                                sOprSec = "oPlantPrice"
                            Case "VALCHECK"
                                sOprSec = "oValCheck"
                        End Select
                        ' The counterpart WIDTH is compared as stored, without trimming or quote
                        ' handling.
                        sPriSec = GetXmlSettingStr(sSourcePath, sOprSec, "WIDTH")
                        '旧エントリが空以外で新と異なる場合
                        If sValue <> "" AndAlso (sPriSec = "" OrElse (sPriSec <> "" AndAlso sPriSec <> sValue)) Then
                            CopySettingConvertCsvConvFrom2019(sTargetPath, Sections(nIdxSec), sValue)
                        End If
                    Else
                        bNext = True
                    End If
                Case Else
                    bNext = False
            End Select
            If bNext = False Then
                ' Keys and values keep their source names and text exactly.
                Keys = GetXmlSettingKeys(sSourcePath, Sections(nIdxSec))
                For nIdxKey = 0 To Keys.Length - 1
                    sKey = GetXmlSettingStr(sSourcePath, Sections(nIdxSec), Keys(nIdxKey))
                    PutXmlSetting(sTargetPath, Sections(nIdxSec), Keys(nIdxKey), sKey)
                Next
            End If
        Next
        Erase Sections
        Erase Keys
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Turns a comma list of widths into proportional column widths and writes them as key sSection
    ''' in section ColWidth of the target. The sum is taken only over the entries from index nLens
    ''' on, but every entry is scaled by the section's total divided by that sum, and nLens zero
    ''' columns are put in front.
    ''' </summary>
    Private Sub CopySettingConvertCsvConvFrom2019(sTargetPath As String, sSourceSection As String, sSourceValue As String)
        On Error Resume Next
        Dim sSection As String = ""
        Dim nWidth As Integer
        Dim nLens As Integer
        ' Section names match case-insensitively. Each one fixes the output key, the total width
        ' and how many leading entries are left out of the sum; ENTRY maps to a key of a different
        ' name.
        Select Case sSourceSection.ToUpper()
            Case "HEAD"
                sSection = "Head"
                nWidth = 270
                nLens = 0
            Case "VAL"
                sSection = "Val"
                nWidth = 270
                nLens = 2
            Case "REPORT"
                sSection = "Report"
                nWidth = 270
                nLens = 1
            Case "ENTRY"
                sSection = "PriceCheck"
                nWidth = 270
                nLens = 1
            Case "HEADUNITPRICE"
                sSection = "HeadUnitPrice"
                nWidth = 270
                nLens = 0
            Case "PLANTPRICE"
                sSection = "PlantPrice"
                nWidth = 270
                nLens = 0
            Case "VALCHECK"
                sSection = "ValCheck"
                nWidth = 394
                nLens = 0
        End Select
        ' Any other section leaves sSection empty and writes nothing.
        If sSection = "" Then Exit Sub
        Dim suTemps() As String = sSourceValue.Split(CChar(","))
        Dim dblZenkei As Decimal
        ' A list with no more than nLens entries leaves the sum at 0, and the next check exits.
        For nIdxLen As Integer = nLens To suTemps.Length - 1
            dblZenkei += (ThatsNullNum(suTemps(nIdxLen)))
        Next
        ' Guards the division below; when the summed entries total zero, no ColWidth entry is
        ' written.
        If dblZenkei = 0 Then Exit Sub
        Dim sValue As String = ""
        For nIdxLen As Integer = 1 To nLens
            sValue += ",0"
        Next
        For nIdxLen As Integer = 0 To suTemps.Length - 1
            ' Adds 0.01 before Int truncates, so a quotient just under a whole number still
            ' reaches it. Example for VAL (total 270, two leading entries): 1,2,3,4 sums 3+4 = 7
            ' and yields 0,0,38,77,115,154, because 270/7 is about 38.57 and 1080/7 is about
            ' 154.29.
            sValue += ("," & Int((CDec(ThatsNullNum(suTemps(nIdxLen)) * nWidth) / dblZenkei) + 0.01).ToString())
        Next
        ' Substring(1) drops the leading comma. Split always returns at least one element, so
        ' sValue is never empty here.
        If sValue <> "" Then PutXmlSetting(sTargetPath, "ColWidth", sSection, sValue.Substring(1))
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    '--------------------------------------------------------------------
    'PURPOSE:2002までの支払明細データベースをmdb(Jetデータベース)に変換
    'PARAMETER:    sSourcePath - I - 入力データベースパス
    '              sTargetPath - I - 出力データベースパス
    '              bNeedCompact- O - 変換後にデータベース圧縮コマンドを実行する場合にTrue
    '--------------------------------------------------------------------
    Private Sub OldToNewFrom2002(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim clsSour As ClassHandleDatabase
        Dim clsDest As ClassHandleDatabase
        ' Both handlers exist before error trapping is armed, so the cleanup in ErrorHand always
        ' finds both objects.
        clsSour = New ClassHandleDatabase
        clsDest = New ClassHandleDatabase

        On Error GoTo ErrorHand
        ShowPercent(0)
        ' Or evaluates both tests; either file missing skips the copy without an error and leaves
        ' bNeedCompact unchanged.
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ShowPercent(100)
            Exit Sub
        End If
        ShowPercent(10)
        clsSour.ConnectionPath = sSourcePath
        clsSour.ConnectionOpen()
        clsDest.ConnectionPath = sTargetPath
        clsDest.ConnectionOpen()
        Dim sql As String, sSc As String, sTable As String, sFName As String
        '-----------------------------------------------------------
        'テーブルデータの移行 設定ＤＢ
        '-----------------------------------------------------------
        If mbHikitugiSettei Then
            ShowPercent(20)
            sTable = "CorpoName" : sSc = "" : sFName = ""
            ' The target handler's last error is checked after each CopyTable call and raised as a
            ' VB error. That sends control to ErrorHand and stops the remaining copies.
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(30)
            ' Environ is copied in three steps: row 1, then the file history drawn from rows 2 to
            ' 10, then rows 41 to 50. Rows 2 to 10 themselves are not copied into Environ here.
            sTable = "Environ" : sSc = "ID=1" : sFName = ""
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            'ファイル履歴も移行
            Call OldToNewFileOpenHistory(clsSour, clsDest)

            sTable = "Environ" : sSc = "(ID>=41 AND ID<=50)" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            '設定名の変換
            sql = clsDest.ExecuteScalarString("SELECT SetName FROM Environ WHERE [ID]=1;")
            clsDest.Execute("UPDATE Environ SET SetName='" + EscapeSql(UCase$(Microsoft.VisualBasic.Left$(sql, 1)) + Microsoft.VisualBasic.Mid$(sql, 2)) + "' WHERE [ID]=1;")
        End If
        '-----------------------------------------------------------
        '各バージョンより異なった箇所をコピー（バージョン指定）
        '-----------------------------------------------------------
        Select Case nSourceYear
            Case 2000

            Case 2002
                ShowPercent(40)
                'キーワード 単語テーブル
                If mbHikitugiKousyu Then
                    sTable = "SumWord" : sSc = "" : sFName = "ID"
                    CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                End If

                ShowPercent(60)
                '工種B区分 目次インデックス
                If mbHikitugiKousyu Then
                    sTable = "WordIndex" : sSc = "" : sFName = ""
                    CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                End If

                ShowPercent(80)
                '摘要
                If mbHikitugiKousyu Then
                    sTable = "Word" : sSc = "" : sFName = ""
                    CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                End If
        End Select

        ShowPercent(90)
        clsSour.ConnectionClose()
        clsSour.ConnectionDispose()
        clsDest.ConnectionClose()
        clsDest.ConnectionDispose()
        ShowPercent(100)
        bNeedCompact = True
        Exit Sub
' Any failure closes both connections, fills the progress range and is passed on to the caller.
' bNeedCompact is set only by a run that reaches the end.
ErrorHand:
        Dim exErr As Exception = Err.GetException()
        If Not clsSour Is Nothing Then clsSour.ConnectionClose() : clsSour.ConnectionDispose()
        If Not clsDest Is Nothing Then clsDest.ConnectionClose() : clsDest.ConnectionDispose()
        ShowPercent(100)
        Throw exErr
    End Sub

    '--------------------------------------------------------------------
    'PURPOSE:2003,2004までの支払明細データベースをmdb(Jetデータベース)に変換
    'PARAMETER:    sSourcePath - I - 入力データベースパス
    '              sTargetPath - I - 出力データベースパス
    '              bNeedCompact- O - 変換後にデータベース圧縮コマンドを実行する場合にTrue
    '--------------------------------------------------------------------
    Private Sub OldToNewFrom2003(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim clsSour As ClassHandleDatabase
        Dim clsDest As ClassHandleDatabase
        Dim strSQL As String
        Dim sValues() As String
        Dim nFileNum As Integer
        Dim Work As String = ""
        ' snPrintWidthCount is filled from the source PrintWidth column names and bounds every
        ' generated pDataN column list.
        Dim sId As Integer, snPrintWidthCount As Short

        clsSour = New ClassHandleDatabase
        clsDest = New ClassHandleDatabase

        On Error GoTo ErrorHand
        ShowPercent(0)
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ShowPercent(100)
            Exit Sub
        End If
        ShowPercent(10)
        clsSour.ConnectionPath = sSourcePath
        clsSour.ConnectionOpen()
        clsDest.ConnectionPath = sTargetPath
        clsDest.ConnectionOpen()
        Dim sSc As String, sTable As String, sFName As String
        '-----------------------------------------------------------
        'テーブルデータの移行 設定ＤＢ
        '-----------------------------------------------------------
        If mbHikitugiKousyu Then
            ShowPercent(15)
            '摘要定型 摘要
            If mbHikitugiKousyu Then
                sTable = "Word" : sSc = "" : sFName = ""
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            End If
            ShowPercent(20)
            '対象固有区分
            If mbHikitugiKousyu Then
                sTable = "WordIndex" : sSc = "" : sFName = ""
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            End If
        End If
        If mbHikitugiSettei Then
            ShowPercent(25)
            '積算データ 積算データ
            sTable = "190SetData" : sSc = "" : sFName = "SCode"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(30)
            sTable = "Chart" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(35)
            '会社名
            sTable = "CorpoName" : sSc = "" : sFName = ""
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(40)
            '設定 環境設定
            sTable = "Environ" : sSc = "(ID=1)" : sFName = ""
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            'ファイル履歴も移行
            Call OldToNewFileOpenHistory(clsSour, clsDest)

            sTable = "Environ" : sSc = "(ID>=41 AND ID<=50)" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(45)
            'エディットカバー表サイズ
            sTable = "SetEditCover" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(50)
            '全体キーワード単語定型 キーワード単語
            sTable = "SumWord" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(55)
            'オプション選択
            sTable = "SetOption" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ' After the copy, a few option values are normalised: ID 611 goes from 0 to 1, and IDs
            ' 639 and 665 are set to fixed values when above 300.
            clsDest.Execute("UPDATE SetOption SET Result=1 WHERE [ID]=611 AND Result=0;")
            clsDest.Execute("UPDATE SetOption SET Result=70 WHERE [ID]=639 AND Result>300;")
            clsDest.Execute("UPDATE SetOption SET Result=100 WHERE [ID]=665 AND Result>300;")
            ShowPercent(60)
            ' ID 29 is remapped from 0 to 213 and then from 1 to 123. Neither new value is 0 or 1,
            ' so the second update cannot catch rows changed by the first.
            clsDest.Execute("UPDATE SetOption SET Result=213 WHERE [ID]=29 AND Result=0;")
            clsDest.Execute("UPDATE SetOption SET Result=123 WHERE [ID]=29 AND Result=1;")
            ShowPercent(65)
            Dim hIdx As Integer
            '見出し関連
            If Len(msOldLpHeader) > 0 AndAlso System.IO.File.Exists(msOldLpHeader) Then
                nFileNum = FreeFile()
                FileOpen(nFileNum, msOldLpHeader, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do Until EOF(nFileNum)
                    Input(nFileNum, sId)
                    Input(nFileNum, Work)
                    Select Case sId
                        Case 0 To 6
                            hIdx = 615 + sId
                        Case 100
                            hIdx = 622
                        Case 900
                            hIdx = 623
                        Case 901
                            hIdx = 624
                        Case 902
                            hIdx = 625
                        Case Else
                            hIdx = -1
                    End Select
                    If hIdx >= 0 Then
                        clsDest.Execute("UPDATE SetOption Set Result=" & sId & ", Contents='" & EscapeSql(Work) & "' WHERE [ID]=" & hIdx)
                    End If
                Loop
                FileClose(nFileNum)
                ' Reset so that ErrorHand does not close a file number that is already closed.
                nFileNum = 0

            End If
            ShowPercent(75)
            'オプション確認
            If clsSour.IsExistTable("SetOptions") Then
                sTable = "SetOptions" : sSc = "" : sFName = ""
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            Else
                strSQL = ""
                strSQL = strSQL & "UPDATE "
                strSQL = strSQL & "SetOption INNER JOIN SetOptions ON SetOption.[ID]=SetOptions.[ID] "
                strSQL = strSQL & "SET SetOptions.Result=SetOption.Result, SetOptions.Contents=SetOption.Contents "
                strSQL = strSQL & "WHERE SetOptions.Ptn=1 AND SetOption.[ID]>=601 AND SetOption.[ID]<=699;"
                clsDest.Execute(strSQL)
                clsDest.Execute("UPDATE SetOption SET Result=1,Contents='設定1' WHERE ([ID]=611 OR [ID]=612);")
                clsDest.Execute("UPDATE SetOptions SET Result=1,Contents='設定1' WHERE Ptn=1 AND ([ID]=611 OR [ID]=612);")
            End If
            ShowPercent(80)
            '桁数指定
            sValues = clsSour.GetDbFieldNames("PrintWidth")
            For hIdx = sValues.Length - 1 To 0 Step -1
                If UCase$(Microsoft.VisualBasic.Left$(sValues(hIdx), 5)) = "PDATA" Then
                    snPrintWidthCount = CShort(Microsoft.VisualBasic.Right$(sValues(hIdx), Len(sValues(hIdx)) - 5))
                    Exit For
                End If
            Next
            ' For sources of 2005 or later, one joined UPDATE copies pData1 up to the counted
            ' column. For earlier sources, each row is rebuilt below from the source values.
            Select Case nSourceYear
                Case Is >= 2005
                    Dim strSQL2 As String
                    strSQL = ""
                    strSQL = strSQL & "UPDATE "
                    strSQL = strSQL & "LinkHikitugi INNER JOIN PrintWidth ON LinkHikitugi.[ID]=PrintWidth.[ID] "
                    strSQL = strSQL & "SET PrintWidth.pData1=LinkHikitugi.pData1"
                    For hIdx = 2 To snPrintWidthCount
                        strSQL2 = "pData" & hIdx
                        strSQL = strSQL & ",PrintWidth." & strSQL2 & "=LinkHikitugi." & strSQL2
                    Next
                    sTable = "PrintWidth"
                    Call ExecuteSQL(clsSour, clsDest, sTable, {strSQL})
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                Case Else
                    ShowPercent(90)
                    ' Each source row becomes at most one UPDATE of the target row with the same
                    ' ID. A case that adds no assignments produces no statement.
                    Using hTbl As System.Data.DataTable = clsSour.DataTable("SELECT * FROM PrintWidth")
                        For nRow As Integer = 0 To hTbl.Rows.Count - 1
                            strSQL = ""
                            Select Case ThatsNullNum(hTbl.Rows(nRow)("ID"))
                                ' Multiples of 10 up to 110 are left as the target has them. VB
                                ' cases do not fall through, so this empty case ends there.
                                Case 10, 20, 30, 40, 50, 60, 70, 80, 90, 100, 110
                                ' Source pData1 fills pData1 to pData5, and pDataK for K from 2 to
                                ' 11 moves to pData(K+4), so eleven source columns become fifteen.
                                Case 11, 13, 21, 23, 31, 33
                                    'fDataX→pDataX+5
                                    For hIdx = 1 To 11
                                        If hIdx = 1 Then
                                            strSQL = strSQL & "pData1='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData1"))) & "',"
                                            strSQL = strSQL & "pData2='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData1"))) & "',"
                                            strSQL = strSQL & "pData3='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData1"))) & "',"
                                            strSQL = strSQL & "pData4='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData1"))) & "',"
                                            strSQL = strSQL & "pData5='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData1"))) & "',"
                                        Else
                                            strSQL = strSQL & "pData" & (hIdx + 4).ToString & "='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData" & hIdx.ToString))) & "',"
                                        End If
                                    Next
                                Case 12, 14, 22, 24, 32, 34, 112, 114
                                    'fDataX→pDataX+5 cDatA1→pData1,2,3,4
                                    Dim dblc As Decimal
                                    dblc = ThatsNullNum(hTbl.Rows(nRow)("pData1"))
                                    ' The source pData1 value v is split into a level repeated in
                                    ' pData1 to pData4 and a remainder in pData5. Above 8 gives
                                    ' level 2 and v-8; above 4 gives 1 and v-4; otherwise 0 and v.
                                    ' Example: 10 gives 2,2,2,2,2; 6 gives 1,1,1,1,2; 3 gives
                                    ' 0,0,0,0,3.
                                    If dblc > 8 Then
                                        strSQL = strSQL & "pData1 = '2',"
                                        strSQL = strSQL & "pData2 = '2',"
                                        strSQL = strSQL & "pData3 = '2',"
                                        strSQL = strSQL & "pData4 = '2',"
                                        strSQL = strSQL & "pData5 = '" & (ThatsNullNum(hTbl.Rows(nRow)("pData1")) - 8).ToString() & "',"
                                    ElseIf dblc > 4 Then
                                        strSQL = strSQL & "pData1 = '1',"
                                        strSQL = strSQL & "pData2 = '1',"
                                        strSQL = strSQL & "pData3 = '1',"
                                        strSQL = strSQL & "pData4 = '1',"
                                        strSQL = strSQL & "pData5 = '" & (ThatsNullNum(hTbl.Rows(nRow)("pData1")) - 4).ToString() & "',"
                                    Else
                                        strSQL = strSQL & "pData1 = '0',"
                                        strSQL = strSQL & "pData2 = '0',"
                                        strSQL = strSQL & "pData3 = '0',"
                                        strSQL = strSQL & "pData4 = '0',"
                                        strSQL = strSQL & "pData5 = '" & ThatsNullNum(hTbl.Rows(nRow)("pData1")) & "',"
                                    End If
                                    For hIdx = 2 To 11
                                        strSQL = strSQL & "pData" & (hIdx + 4).ToString & " = '" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData" & hIdx.ToString))) & "',"
                                    Next
                                ' These two lists have empty bodies and do not fall through, so
                                ' IDs 61 to 64 and 82, 84, 92 and 94 are left unchanged.
                                Case 61, 62, 63, 64
                                Case 82, 84, 92, 94
                                ' pData1 to pData4 are cleared and each source pDataK moves to
                                ' pData(K+4).
                                Case 111, 113, 115, 116
                                    'pDataX→pDataX+4
                                    For hIdx = 1 To 11
                                        If hIdx = 1 Then
                                            strSQL = strSQL & "pData1 ='',"
                                            strSQL = strSQL & "pData2 ='',"
                                            strSQL = strSQL & "pData3 ='',"
                                            strSQL = strSQL & "pData4 ='',"
                                            strSQL = strSQL & "pData5 ='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData1"))) & "',"
                                        Else
                                            strSQL = strSQL & "pData" & (hIdx + 4).ToString & " = '" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData" & hIdx.ToString))) & "',"
                                        End If
                                    Next
                                ' Any other ID gets its own eleven source values written back in
                                ' the same positions.
                                Case Else
                                    For hIdx = 1 To 11
                                        strSQL = strSQL & "pData" & hIdx.ToString & "='" & EscapeSql(ThatsNull(hTbl.Rows(nRow)("pData" & hIdx.ToString))) & "',"
                                    Next
                            End Select
                            If strSQL.Length > 0 Then
                                ' Removes the trailing comma left by the last assignment.
                                strSQL = strSQL.Substring(0, strSQL.Length - 1)
                                clsDest.Execute("UPDATE PrintWidth SET " & strSQL & " WHERE [ID]=" & ThatsNullNum(hTbl.Rows(nRow)("ID")).ToString)
                            End If
                        Next
                        hTbl.Dispose()
                    End Using
            End Select
            ' Every target PrintWidth row ends with Ptn 0 after the layout step, whichever branch
            ' ran.
            clsDest.Execute("UPDATE PrintWidth SET Ptn=0;")
            '桁数オプションの移行
            If clsSour.IsExistTable("PrintWidths") Then
                sTable = "PrintWidths" : sSc = "" : sFName = ""
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            Else
                strSQL = ""
                strSQL = strSQL & "UPDATE "
                strSQL = strSQL & "PrintWidth INNER JOIN PrintWidths ON PrintWidth.[ID]=PrintWidths.[ID] "
                strSQL = strSQL & "SET PrintWidths.pData1=PrintWidth.pData1"
                For hIdx = 2 To snPrintWidthCount
                    strSQL = strSQL & ",PrintWidths.pData" & hIdx & "=PrintWidth.pData" & hIdx
                Next
                strSQL = strSQL & " "
                strSQL = strSQL & "WHERE PrintWidths.Ptn=1;"
                clsDest.Execute(strSQL)
            End If
        End If
        ShowPercent(95)
        clsSour.ConnectionClose()
        clsSour.ConnectionDispose()
        clsDest.ConnectionClose()
        clsDest.ConnectionDispose()
        ShowPercent(100)
        bNeedCompact = True
        Exit Sub
ErrorHand:
        Dim exErr As Exception = Err.GetException()
        ' nFileNum is nonzero only while the header file is open.
        If nFileNum <> 0 Then FileClose(nFileNum)
        If Not clsSour Is Nothing Then clsSour.ConnectionClose() : clsSour.ConnectionDispose()
        If Not clsDest Is Nothing Then clsDest.ConnectionClose() : clsDest.ConnectionDispose()
        ShowPercent(100)
        Throw exErr
    End Sub

    '--------------------------------------------------------------------
    'PURPOSE:2005以降の支払明細データベースをmdb(Jetデータベース)に変換
    'PARAMETER:    sSourcePath - I - 入力データベースパス
    '              sTargetPath - I - 出力データベースパス
    '              bNeedCompact- O - 変換後にデータベース圧縮コマンドを実行する場合にTrue
    '--------------------------------------------------------------------
    Private Sub OldToNewFrom2005(ByRef nSourceYear As Integer, ByRef nTargetYear As Integer, ByRef sSourcePath As String, ByRef sTargetPath As String, ByRef bNeedCompact As Boolean)
        Dim clsSour As ClassHandleDatabase
        Dim clsDest As ClassHandleDatabase

        clsSour = New ClassHandleDatabase
        clsDest = New ClassHandleDatabase

        On Error GoTo ErrorHand
        ShowPercent(0)
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            ShowPercent(100)
            Exit Sub
        End If
        ShowPercent(10)
        clsSour.ConnectionPath = sSourcePath
        clsSour.ConnectionOpen()
        clsDest.ConnectionPath = sTargetPath
        clsDest.ConnectionOpen()
        Dim sSc As String, sTable As String, sFName As String
        '-----------------------------------------------------------
        '移行 設定ＤＢ
        '-----------------------------------------------------------
        If mbHikitugiSettei Then
            ShowPercent(15)
            'クロス集計定型 クロス集計
            sTable = "190SetData" : sSc = "" : sFName = "SCode"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(20)
            '単位
            sTable = "Chart" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(25)
            '会社名
            sTable = "CorpoName" : sSc = "" : sFName = ""
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(30)
            ' Within the same edition, the whole Environ table is copied keyed by ID. Across
            ' editions, only row 1 and rows 41 to 50 are taken, and rows 2 to 10 become file
            ' history entries.
            If nSourceYear = nTargetYear Then
                '設定 環境設定
                sTable = "Environ" : sSc = "" : sFName = "ID"
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            Else
                sTable = "Environ" : sSc = "ID=1" : sFName = ""
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)

                'ファイル履歴も移行
                Call OldToNewFileOpenHistory(clsSour, clsDest)

                sTable = "Environ" : sSc = "(ID>=41 AND ID<=50)" : sFName = "ID"
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            End If

            ShowPercent(40)
            '見出し単位(見出し単位)
            sTable = "FileOpenFind" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ' FileOpenHistory is copied only for sources from 2006 on. When the years differ, it
            ' runs after the history rows from Environ were already inserted into the target.
            If nSourceYear >= 2006 Then
                ShowPercent(50)
                'データベースファイルオープン履歴
                sTable = "FileOpenHistory" : sSc = "" : sFName = ""
                CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            End If
            ShowPercent(55)
            '書式設定
            sTable = "SetPlace" : sSc = "" : sFName = "FormName"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(60)
            'エディットカバー表サイズ
            sTable = "SetEditCover" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(65)
            'キーワード単語定型(キーワード)
            sTable = "SumWord" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(70)
            'オプション選択(オプション選択)
            sTable = "SetOption" : sSc = "" : sFName = "ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            'オプション確認(オプション確認)
            sTable = "SetOptions" : sSc = "" : sFName = "Ptn,ID"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(80)
            '名前付き(桁数指定)
            Dim strSQL As String
            strSQL = ""
            ' Differing PrintWidth field counts exclude IDs 60 to 64, and an empty pData12 in
            ' source row 121 also excludes IDs 121 to 124. Example: both together give (ID<60 OR
            ' ID>64) AND ([ID]<121 OR [ID]>124). With equal counts and a filled pData12 the filter
            ' is empty and every row is copied.
            If clsSour.GetDbFieldCount("PrintWidth") = clsDest.GetDbFieldCount("PrintWidth") Then
            Else
                strSQL = "(ID<60 OR ID>64)"
            End If
            ' Without a source row 121, the exclusion of IDs 121 to 124 is not added.
            Using hTbl As System.Data.DataTable = clsSour.DataTable("SELECT * FROM PrintWidth WHERE [ID]=121;")
                If hTbl.Rows.Count > 0 Then
                    If ThatsNull(hTbl.Rows(0)("pData12")) = "" Then
                        strSQL = strSQL & Microsoft.VisualBasic.IIf(strSQL <> "", " AND ", "").ToString & "([ID]<121 OR [ID]>124)"
                    End If
                End If
                hTbl.Dispose()
            End Using
            ' The filter built above is passed in place of sSc, and PrintWidths below uses the
            ' same filter.
            sTable = "PrintWidth" : sFName = "Ptn,ID"
            CopyTable(clsSour, clsDest, sTable, strSQL, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            sTable = "PrintWidths" : sFName = "Ptn,ID"
            CopyTable(clsSour, clsDest, sTable, strSQL, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(83)
            '単価摘要 見出し内容指定
            sTable = "Setting" : sSc = "" : sFName = "Type,Name"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)

            '２０１８ フィルタ宣言
            If nSourceYear >= 2018 Then
                If clsSour.IsExistTable("FavoriteCriIndex") Then
                    sTable = "FavoriteCriIndex" : sSc = "" : sFName = ""
                    CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                End If
                If clsSour.IsExistTable("FavoriteValIndex") Then
                    sTable = "FavoriteValIndex" : sSc = "" : sFName = ""
                    CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                End If
                If clsSour.IsExistTable("FavoriteSpecial") Then
                    sTable = "FavoriteSpecial" : sSc = "" : sFName = ""
                    CopyTable(clsSour, clsDest, sTable, sSc, sFName)
                    If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
                End If
            End If
        End If
        If mbHikitugiKousyu Then
            ShowPercent(85)
            '摘要マスタ
            sTable = "Word" : sSc = "" : sFName = ""
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
            ShowPercent(90)
            '目次インデックス
            sTable = "WordIndex" : sSc = "" : sFName = ""
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
            If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
        End If
        ShowPercent(95)
        clsSour.ConnectionClose()
        clsSour.ConnectionDispose()
        clsDest.ConnectionClose()
        clsDest.ConnectionDispose()
        ShowPercent(100)
        bNeedCompact = True
        Exit Sub
ErrorHand:
        Dim exErr As Exception = Err.GetException()
        If Not clsSour Is Nothing Then clsSour.ConnectionClose() : clsSour.ConnectionDispose()
        If Not clsDest Is Nothing Then clsDest.ConnectionClose() : clsDest.ConnectionDispose()
        ShowPercent(100)
        Throw exErr
    End Sub

    ''' <summary>
    ''' Turns rows 2 to 10 of the source Environ into target file history. After MakeLinkTable,
    ''' existing history IDs are raised by 10, then the ID and SetName rows read from LinkHikitugi
    ''' are inserted with SetName as FilePath. Example: history IDs 1 to 5 become 11 to 15 and the
    ''' new rows take 2 to 10, so existing IDs of 1 or more cannot clash with them. Errors are not
    ''' trapped here; they reach the calling routine's ErrorHand.
    ''' </summary>
    Private Sub OldToNewFileOpenHistory(ByRef clsDbSource As ClassHandleDatabase, ByRef clsDbTarget As ClassHandleDatabase)
        Call MakeLinkTable(clsDbSource, clsDbTarget, "Environ", "LinkHikitugi")
        ' WHERE 1 matches every row.
        Call clsDbTarget.Execute("UPDATE FileOpenHistory SET [ID]=[ID]+10 WHERE 1")
        Call clsDbTarget.Execute("INSERT INTO FileOpenHistory([ID],FilePath) SELECT [ID], SetName FROM LinkHikitugi WHERE [ID]>=2 AND [ID]<=10;")
        ' The link table is dropped only if present, leaving the target without it.
        If clsDbTarget.IsExistTable("LinkHikitugi") Then clsDbTarget.Execute("DROP Table LinkHikitugi;")
    End Sub

    '--------------------------------------------------------------------
    'PURPOSE:出力データベースのオプション設定を2006形式に変換
    '--------------------------------------------------------------------
    Private Sub ConvertTo2006()
        ' Every step is best-effort: a failing query moves on, and the connection is still closed
        ' at the end.
        On Error Resume Next
        Dim cDB As ClassHandleDatabase
        Dim cRows() As DataRow
        Dim nCnt As Integer
        cDB = New ClassHandleDatabase
        cDB.ConnectionPath = msTargetPath
        cDB.ConnectionOpen()
        ' Rows are read into a DataTable first and changed through separate UPDATE statements, so
        ' the checks see the values from before any update.
        Using cTbl As System.Data.DataTable = cDB.DataTable("SELECT * FROM SetOption")
            'オプション選択
            cRows = cTbl.Select("[ID]=623")
            If cRows.Length > 0 Then
                ' Contents without a semicolon gets ;0 appended, so 12 becomes 12;0. A value that
                ' already has one is left alone, so a second run changes nothing.
                If InStr(ThatsNull(cRows(0)("Contents")), ";") = 0 Then
                    cDB.Execute("UPDATE SetOption SET Contents='" & EscapeSql(ThatsNull(cRows(0)("Contents"))) & ";0' WHERE [ID]=623")
                End If
            End If
            cRows = cTbl.Select("[ID]=690")
            If cRows.Length > 0 Then
                ' The comment text is written only when the stored Comment is empty, so an
                ' existing comment is kept.
                If ThatsNull(cRows(0)("Comment")).Length = 0 Then
                    cDB.Execute("UPDATE SetOption SET Comment='　代　価　検　査　" & vbTab & "　代価検査(市場単価)　' WHERE [ID]=690")
                End If
            End If
            cTbl.Dispose()
        End Using
        Using cTbl As System.Data.DataTable = cDB.DataTable("SELECT * FROM SetOptions")
            'オプション確認
            cRows = cTbl.Select("[ID]=623")
            ' SetOptions can hold one row per Ptn for the same ID, so each row is patched
            ' separately with its own Ptn in the WHERE.
            For nCnt = 0 To cRows.Length - 1
                If InStr(ThatsNull(cRows(nCnt)("Contents")), ";") = 0 Then
                    cDB.Execute("UPDATE SetOptions SET Contents='" & EscapeSql(ThatsNull(cRows(nCnt)("Contents"))) & ";0' WHERE [Ptn]=" & ThatsNull(cRows(nCnt)("Ptn")) & " AND [ID]=623")
                End If
            Next
            cRows = cTbl.Select("[ID]=690")
            For nCnt = 0 To cRows.Length - 1
                If ThatsNull(cRows(nCnt)("Comment")).Length = 0 Then
                    cDB.Execute("UPDATE SetOptions SET Comment='　代　価　検　査　" & vbTab & "　代価検査(市場単価)　' WHERE [Ptn]=" & ThatsNull(cRows(nCnt)("Ptn")) & " AND [ID]=690")
                End If
            Next
            cTbl.Dispose()
        End Using
        cDB.ConnectionClose()
        cDB.ConnectionDispose()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' All updates are unconditional, so running twice gives the same result. Errors are handled
    ''' here, so the remaining updates run and the connection is closed.
    ''' </summary>
    Private Sub ConvertTo2008()
        On Error Resume Next
        Dim cDB As ClassHandleDatabase
        cDB = New ClassHandleDatabase
        cDB.ConnectionPath = msTargetPath
        cDB.ConnectionOpen()
        cDB.Execute("UPDATE SetOption SET Result=1 WHERE [ID]=2;")
        cDB.Execute("UPDATE SetOption SET Comment='代価金額丸め 100円未満,0,1' WHERE [ID]=49;")
        cDB.Execute("UPDATE SetOption SET Comment='代価金額丸め 100円未満,0,1' WHERE [ID]=64;")
        cDB.ConnectionClose()
        cDB.ConnectionDispose()
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    ''' <summary>
    ''' Copies SetOption and Setting from the old minimum-price database into the new one. Unlike
    ''' the year routines, it reports no progress and leaves bNeedCompact alone; a missing file on
    ''' either side ends it without an error.
    ''' </summary>
    Private Sub OldToNewSetMinPriceFrom2012(nSourceYear As Integer, nTargetYear As Integer, sSourcePath As String, sTargetPath As String)
        Dim clsSour As ClassHandleDatabase
        Dim clsDest As ClassHandleDatabase
        clsSour = New ClassHandleDatabase
        clsDest = New ClassHandleDatabase

        On Error GoTo ErrorHand
        If System.IO.File.Exists(sSourcePath) = False Or System.IO.File.Exists(sTargetPath) = False Then
            Exit Sub
        End If
        clsSour.ConnectionPath = sSourcePath
        clsSour.ConnectionOpen()
        clsDest.ConnectionPath = sTargetPath
        clsDest.ConnectionOpen()
        Dim sSc As String, sTable As String, sFName As String
        '-----------------------------------------------------------
        'テーブルデータの移行 設定ＤＢ
        '-----------------------------------------------------------
        sTable = "SetOption" : sSc = "" : sFName = "ID"
        CopyTable(clsSour, clsDest, sTable, sSc, sFName)
        If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)
        ' Within the same edition every Setting row is copied. Across editions, the row whose Name
        ' is given in the filter is left out, so the target keeps its own value.
        If nSourceYear = nTargetYear Then
            '制限価格参照DB設定
            sTable = "Setting" : sSc = "" : sFName = "Type,Name"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
        Else
            '制限価格参照DB設定
            sTable = "Setting" : sSc = "Name<>'制限価格DbPath2'" : sFName = "Type,Name"
            CopyTable(clsSour, clsDest, sTable, sSc, sFName)
        End If
        ' One check covers whichever Setting copy ran.
        If clsDest.GetLastErrNumber <> 0 Then Err.Raise(clsDest.GetLastErrNumber, , clsDest.GetLastErrDescription)

        clsSour.ConnectionClose()
        clsSour.ConnectionDispose()
        clsDest.ConnectionClose()
        clsDest.ConnectionDispose()
        Exit Sub
ErrorHand:
        Dim exErr As Exception = Err.GetException()
        If Not clsSour Is Nothing Then clsSour.ConnectionClose() : clsSour.ConnectionDispose()
        If Not clsDest Is Nothing Then clsDest.ConnectionClose() : clsDest.ConnectionDispose()
        Throw exErr
    End Sub

    ''' <summary>
    ''' Copies the checker INI into the new settings folder only when it points at a source-edition
    ''' database folder whose rewritten counterpart exists and passes the version check. Both
    ''' folders come from the settings file paths.
    ''' </summary>
    Private Sub CopySettingLpNetIni(sSourcePath As String, sTargetPath As String)
        On Error Resume Next
        Dim nFlieNo As Integer
        Dim nTemp As Integer
        Dim sDBPath As String
        ' Only folders are used; the ByVal parameters are overwritten locally. The AddYenMark
        ' result is joined directly to the relative name Checker\LpNet.ini.
        sTargetPath = AddYenMark(System.IO.Path.GetDirectoryName(sTargetPath))
        sSourcePath = AddYenMark(System.IO.Path.GetDirectoryName(sSourcePath))
        ' When both sides share a folder there is nothing to copy, since the file would be its own
        ' source.
        If sTargetPath <> sSourcePath Then
            If System.IO.File.Exists(sSourcePath & "Checker\LpNet.ini") Then
                sDBPath = String.Empty
                nFlieNo = FreeFile()
                'もし、読み込みLpNet.iniが古い再構築システムよりVerが前年度ならば
                FileOpen(nFlieNo, sSourcePath & "Checker\LpNet.ini", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                ' Only the first two comma-delimited fields are read: a database folder and a
                ' number.
                Input(nFlieNo, sDBPath)
                Input(nFlieNo, nTemp)
                FileClose(nFlieNo)
                ' Three conditions must hold before writing. The old folder must have LpSet.mdb.
                ' Its path must contain Land followed by the source year, matched
                ' case-sensitively, with every occurrence replaced by the fixed new segment. The
                ' rewritten folder's LpSet.mdb must pass CheckVersionLpSet.
                If System.IO.File.Exists(sDBPath & "LpSet.mdb") Then
                    '旧年度のパスを比較
                    If sDBPath.IndexOf("Land" & mnSourceYear.ToString) > -1 Then
                        '新年度のパスに変換
                        sDBPath = AddYenMark(sDBPath.Replace("Land" & mnSourceYear.ToString, "Land2023"))
                        '変換したパスにデータベースが存在する時に処理を実行
                        If System.IO.File.Exists(sDBPath & "LpSet.mdb") Then
                            'LpSet.mdb のバージョンのチェック
                            If CheckVersionLpSet(sDBPath & "LpSet.mdb") Then
                                ' The Checker folder is created in the new settings folder only
                                ' when it is absent.
                                If System.IO.Directory.Exists(sTargetPath & "Checker") = False Then
                                    System.IO.Directory.CreateDirectory(sTargetPath & "Checker")
                                End If
                                '出力LpNet.iniを作成
                                nFlieNo = FreeFile()
                                ' OpenMode.Output replaces any existing target INI. WriteLine
                                ' writes the rewritten folder as a quoted field and the number as
                                ' read, the same layout that Input read above.
                                FileOpen(nFlieNo, sTargetPath & "Checker\LpNet.ini", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                                WriteLine(nFlieNo, sDBPath)
                                WriteLine(nFlieNo, nTemp)
                                FileClose(nFlieNo)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    'LpSet.mdbが2023のversionであれば、Trueを返すチェック関数（無ければFalse)
    Private Function CheckVersionLpSet(sPath As String) As Boolean
        ' Any failure leaves the result at its default of False and is cleared before returning.
        On Error Resume Next
        Dim clsDb As ClassHandleDatabase
        clsDb = New ClassHandleDatabase
        clsDb.ConnectionPath = sPath
        ' Ver is split on commas, and only its first field is compared.
        Dim sVer As String = clsDb.ExecuteScalarString("SELECT Ver FROM Version;")
        If sVer.Length > 0 Then
            Dim sData() As String = Split(sVer, ",")
            ' At least three fields are required. With Option Strict Off, the first field is
            ' converted for a numeric comparison: N,1,0, where N equals the number in the code,
            ' returns True, while N,1 returns False.
            If UBound(sData) > 1 Then
                If sData(0) = 2023 Then
                    CheckVersionLpSet = True
                End If
            End If
        End If
        clsDb.ConnectionClose("", True)
        clsDb.ConnectionDispose()
        clsDb = Nothing
        If Err.Number <> 0 Then Err.Clear()
    End Function

    'SQL文字列リテラル用に単一引用符を二重化
    Private Function EscapeSql(sValue As String) As String
        ' Example: it's becomes it''s, so the value stays a single literal inside single quotes.
        Return Replace(sValue, "'", "''")
    End Function
End Class
