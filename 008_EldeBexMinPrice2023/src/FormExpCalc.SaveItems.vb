' Copies the option values chosen on the calculation form into the shared gclsDataExp store, with
' one Save routine per option. Each routine reads a value with GetExpDetailValue and keeps it in
' the matching mValue member. When the value is above -1, or the control's Tag is "1", it calls
' gclsDataExp.Add with the current meExpTemp mode and a key, then sets Result and the LclStr
' fields right after that Add. Several options are written under two keys with identical data.
' SaveImageUp and Save一般管理費 read mValue.工種区分, so Save工種区分 has to run before them in the same pass.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid.Classic

Partial Friend Class FormExpCalc
    Inherits System.Windows.Forms.Form

    '共通

    Private Sub SaveImageUp()
        ' With Resume Next, a failing call jumps to the next statement, so a partly filled entry
        ' can stay in gclsDataExp. Err is cleared at the end so callers never see the error; every
        ' routine below follows this pattern.
        On Error Resume Next
        mValue.ImageUp.Value = GetExpDetailValue(17)
        ' mValue.ImageUp.Value is refreshed regardless of the Tag, but entries are written only
        ' when the Tag compares equal to "1".
        If mdlProc.ThatsNull(Me.CheckImageUp.Tag) = "1" Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Image, -1, -1) ' CheckImageUp
            gclsDataExp.Result = mValue.ImageUp.Value
            gclsDataExp.LclStr1 = mValue.ImageUp.Name1
            gclsDataExp.LclStr2 = mValue.ImageUp.Name2
            ' Key 8 is added only when the image value is exactly 1, and its Result depends on the
            ' mode.
            If mValue.ImageUp.Value = 1 Then
                gclsDataExp.Add(CInt(meExpTemp), 8, -1, -1) ' 労務対象区分
                Select Case meExpTemp
                    Case GEnumExpCalcMode.eKouwan
                        ' For eKouwan the result reuses mValue.工種区分.Value, which is only current
                        ' if Save工種区分 already ran in this pass.
                        gclsDataExp.Result = mValue.工種区分.Value

                    Case GEnumExpCalcMode.eKokudo _
                       , GEnumExpCalcMode.eTosi _
                       , GEnumExpCalcMode.eNexco _
                       , GEnumExpCalcMode.eRindou _
                       , GEnumExpCalcMode.eSuidou _
                       , GEnumExpCalcMode.eUser2017

                        ' For the listed modes, a place-correction type of 2020 or 2017 takes the
                        ' result from detail 45. Any other type, for example 2023, stores 1.
                        If (mnPlaceHoseiType = 2020) _
                        OrElse (mnPlaceHoseiType = 2017) Then
                            gclsDataExp.Result = GetExpDetailValue(45)
                        Else
                            gclsDataExp.Result = 1
                        End If
                    Case Else
                        gclsDataExp.Result = 1
                End Select
            End If
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the optional corrections, this entry is always written, with no -1 check, under the
    ''' caller-supplied key nMdl, which is also the detail index read. It carries three name
    ''' strings.
    ''' </summary>
    Private Sub Save工種区分(ByVal nMdl As Integer)
        On Error Resume Next
        mValue.工種区分.Value = GetExpDetailValue(nMdl)
        gclsDataExp.Add(CInt(meExpTemp), nMdl, -1, -1) ' 工種区分率
        gclsDataExp.Result = mValue.工種区分.Value
        gclsDataExp.LclStr1 = mValue.工種区分.Name1
        gclsDataExp.LclStr2 = mValue.工種区分.Name2
        gclsDataExp.LclStr3 = mValue.工種区分.Name3
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as Save工種区分 but with two name strings. The caller picks both the detail read
    ''' and the key written.
    ''' </summary>
    Private Sub Save工事場所(ByVal nMdl As Integer)
        On Error Resume Next
        mValue.工事場所.Value = GetExpDetailValue(nMdl)
        gclsDataExp.Add(CInt(meExpTemp), nMdl, -1, -1)
        gclsDataExp.Result = mValue.工事場所.Value
        gclsDataExp.LclStr1 = mValue.工事場所.Name1
        gclsDataExp.LclStr2 = mValue.工事場所.Name2
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save砂防工事()
        On Error Resume Next
        mValue.砂防補正.Value = GetExpDetailValue(13)
        ' A value of -1 means the correction is not chosen and nothing is added; 0 or above writes
        ' the entry.
        If mValue.砂防補正.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_HoseiSabou, -1, -1) ' CheckSabou
            gclsDataExp.Result = mValue.砂防補正.Value
            gclsDataExp.LclStr1 = mValue.砂防補正.Name1
            gclsDataExp.LclStr2 = mValue.砂防補正.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save大都市補正()
        On Error Resume Next
        mValue.大都市補正.Value = GetExpDetailValue(27)
        If mValue.大都市補正.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Daitoshi, -1, -1) ' 補正区分
            gclsDataExp.Result = mValue.大都市補正.Value
            gclsDataExp.LclStr1 = mValue.大都市補正.Name1
            gclsDataExp.LclStr2 = mValue.大都市補正.Name2

            ' The same value and names are written again under key 28, so both keys hold identical
            ' data.
            gclsDataExp.Add(CInt(meExpTemp), 28, -1, -1) ' 大都市補正
            gclsDataExp.Result = mValue.大都市補正.Value
            gclsDataExp.LclStr1 = mValue.大都市補正.Name1
            gclsDataExp.LclStr2 = mValue.大都市補正.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save被災地労働()
        On Error Resume Next
        mValue.被災地労働.Value = GetExpDetailValue(33)
        If mValue.被災地労働.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtHisaiRoumu, -1, -1) ' 補正区分
            gclsDataExp.Result = mValue.被災地労働.Value
            gclsDataExp.LclStr1 = mValue.被災地労働.Name1
            gclsDataExp.LclStr2 = mValue.被災地労働.Name2

            ' As in Save大都市補正, key 34 mirrors the first entry.
            gclsDataExp.Add(CInt(meExpTemp), 34, -1, -1) ' 被災地労働
            gclsDataExp.Result = mValue.被災地労働.Value
            gclsDataExp.LclStr1 = mValue.被災地労働.Name1
            gclsDataExp.LclStr2 = mValue.被災地労働.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save市街地特別()
        On Error Resume Next
        mValue.市街地特別.Value = GetExpDetailValue(38)
        If mValue.市街地特別.Value > -1 Then
            ' The first key equals the detail index read (38), and key 39 repeats the same value
            ' and names.
            gclsDataExp.Add(CInt(meExpTemp), 38, -1, -1) ' 補正区分
            gclsDataExp.Result = mValue.市街地特別.Value
            gclsDataExp.LclStr1 = mValue.市街地特別.Name1
            gclsDataExp.LclStr2 = mValue.市街地特別.Name2

            gclsDataExp.Add(CInt(meExpTemp), 39, -1, -1) ' 市街地特別工事
            gclsDataExp.Result = mValue.市街地特別.Value
            gclsDataExp.LclStr1 = mValue.市街地特別.Name1
            gclsDataExp.LclStr2 = mValue.市街地特別.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save週休２日()
        On Error Resume Next
        mValue.週休２日.Value = GetExpDetailValue(46)
        If mValue.週休２日.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtHosei2019, -1, -1) ' 補正区分
            gclsDataExp.Result = mValue.週休２日.Value
            gclsDataExp.LclStr1 = mValue.週休２日.Name1
            gclsDataExp.LclStr2 = mValue.週休２日.Name2

            gclsDataExp.Add(CInt(meExpTemp), 47, -1, -1)
            gclsDataExp.Result = mValue.週休２日.Value
            gclsDataExp.LclStr1 = mValue.週休２日.Name1
            gclsDataExp.LclStr2 = mValue.週休２日.Name2
        End If

        ' The second detail is read and saved on its own, so it is written even when detail 46
        ' gave -1.
        mValue.週休２日種別.Value = GetExpDetailValue(1101)
        If mValue.週休２日種別.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtHoseiHoliday, -1, -1)
            gclsDataExp.Result = mValue.週休２日種別.Value
            gclsDataExp.LclStr1 = mValue.週休２日種別.Name1
            gclsDataExp.LclStr2 = mValue.週休２日種別.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub SaveHoseiICT()
        On Error Resume Next
        mValue.ICT.Value = GetExpDetailValue(31)
        If mValue.ICT.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtIct, -1, -1) ' 補正区分
            gclsDataExp.Result = mValue.ICT.Value
            gclsDataExp.LclStr1 = mValue.ICT.Name1
            gclsDataExp.LclStr2 = mValue.ICT.Name2

            ' Key 32 mirrors the eMdl_DtIct entry.
            gclsDataExp.Add(CInt(meExpTemp), 32, -1, -1)
            gclsDataExp.Result = mValue.ICT.Value
            gclsDataExp.LclStr1 = mValue.ICT.Name1
            gclsDataExp.LclStr2 = mValue.ICT.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub SaveCheckAnything1()
        On Error Resume Next
        mValue.CheckAnything1.Value = GetExpDetailValue(1103)
        ' Skipped when detail 1103 returns -1; SaveCheckAnything2 does the same with detail 1104
        ' and its own module key.
        If mValue.CheckAnything1.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Anything1, -1, -1)
            gclsDataExp.Result = mValue.CheckAnything1.Value
            gclsDataExp.LclStr1 = mValue.CheckAnything1.Name1
            gclsDataExp.LclStr2 = mValue.CheckAnything1.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub SaveCheckAnything2()
        On Error Resume Next
        mValue.CheckAnything2.Value = GetExpDetailValue(1104)
        If mValue.CheckAnything2.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Anything2, -1, -1)
            gclsDataExp.Result = mValue.CheckAnything2.Value
            gclsDataExp.LclStr1 = mValue.CheckAnything2.Name1
            gclsDataExp.LclStr2 = mValue.CheckAnything2.Name2
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save機器間接費()
        On Error Resume Next
        mValue.機器間接費.Value = GetExpDetailValue(29)
        If mValue.機器間接費.Value > -1 Then
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_KikiKansetu, -1, -1) ' 機器間接費
            gclsDataExp.Result = mValue.機器間接費.Value
            gclsDataExp.LclStr1 = mValue.機器間接費.Name1
            gclsDataExp.LclStr2 = mValue.機器間接費.Name2

            ' The header entry under key -1 stores the selected equipment index, and the list
            ' entries follow under more negative keys.
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtSetubi, -1, -1) ' 機器リスト（国交省・運輸局データ）
            gclsDataExp.Result = mudtKiki.lSetubiIndex
            ' Key -2000 records UBound of sCode, so an array with one element stores 0.
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtSetubi, -2000, -1) ' 機器リスト（国交省・運輸局データ）
            gclsDataExp.Result = UBound(mudtKiki.sCode)
            Dim i As Integer
            For i = 0 To UBound(mudtKiki.sCode)
                ' The test i - 1999 < -1000 holds only for i below 999, so the loop writes at most
                ' 999 codes. Keys run from -1999 (i = 0) to -1001 (i = 998). Blank codes are
                ' skipped but keep their slot number.
                If i - 1999 < -1000 Then
                    If Len(mudtKiki.sCode(i)) > 0 Then
                        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtSetubi, i - 1999, -1)
                        gclsDataExp.LclStr1 = mudtKiki.sCode(i)
                        ' Result and Total take cQuantA and cQuantB at the same index as the code.
                        gclsDataExp.Result = mudtKiki.cQuantA(i)
                        gclsDataExp.Total = mudtKiki.cQuantB(i)
                    End If
                Else
                    Exit For
                End If
            Next
            ' The second list stores its UBound under key -1000.
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtSetubi, -1000, -1) ' 機器リスト（東直データ）
            gclsDataExp.Result = UBound(mudtKiki.sCodeSI)
            For i = 0 To UBound(mudtKiki.sCodeSI)
                ' i - 999 < 0 again limits the loop to i below 999, giving keys from -999 (i = 0)
                ' through -1 (i = 998).
                If i - 999 < 0 Then
                    If Len(mudtKiki.sCodeSI(i)) > 0 Then
                        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtSetubi, i - 999, -1)
                        gclsDataExp.LclStr1 = mudtKiki.sCodeSI(i)
                        gclsDataExp.Result = mudtKiki.cQuantSIA(i)
                        gclsDataExp.Total = mudtKiki.cQuantSIB(i)
                    End If
                Else
                    Exit For
                End If
            Next
            ' The surcharge index goes under key -1 of eMdl_DtKiki and the surcharge rate under
            ' key -2.
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtKiki, -1, -1) ' 機器割り増し
            gclsDataExp.Result = mudtKiki.lKikiIndex
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtKiki, -2, -1) ' 機器割り増し率
            gclsDataExp.Result = mudtKiki.cKikiHosei

        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save一般管理費()
        On Error Resume Next
        mValue.一般管理費率.Value = GetExpDetailValue(3)
        gclsDataExp.Add(CInt(meExpTemp), 3, -1, -1) ' 一般管理
        gclsDataExp.LclStr3 = mValue.一般管理費率.Name3

        ' Result is a selector. In Nexco mode it stores 2 when 工種区分 is 7 or 27 and 1 otherwise,
        ' and every other mode stores 1. 工種区分 is not read here, so it must already hold this
        ' pass's value.
        Select Case meExpTemp
            Case GEnumExpCalcMode.eNexco
                If mValue.工種区分.Value = 7 Or mValue.工種区分.Value = 27 Then
                    gclsDataExp.Result = 2
                Else
                    gclsDataExp.Result = 1
                End If
            Case Else
                gclsDataExp.Result = 1
        End Select
        ' LclStr2 is cleared and LclStr3 carries the third name, while LclStr1 is left untouched
        ' for this key.
        gclsDataExp.LclStr2 = ""
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save契約保証()
        On Error Resume Next
        mValue.契約保証.Value = GetExpDetailValue(10)
        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Keiyaku, -1, -1) ' CheckPercentKeiyaku
        gclsDataExp.Result = mValue.契約保証.Value
        gclsDataExp.LclStr1 = mValue.契約保証.Name1
        gclsDataExp.LclStr2 = mValue.契約保証.Name2
        ' Name3 goes into LclStr4 here, not LclStr3 as in the other routines.
        gclsDataExp.LclStr4 = mValue.契約保証.Name3

        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_DtHosyo, -1, -1) ' チェック
        ' The second entry encodes mbHosyoSeparateLine as 1 or 0 and stores the rounding position
        ' as text in LclStr1.
        If mbHosyoSeparateLine Then
            gclsDataExp.Result = 1
        Else
            gclsDataExp.Result = 0
        End If
        gclsDataExp.LclStr1 = mbHosyoRoundPos.ToString
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save前払金()
        On Error Resume Next

        ' The prepayment ratio is written unconditionally, with all three names.
        mValue.前払割合.Value = GetExpDetailValue(7)
        gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Maebarai, -1, -1) ' CheckMaePer
        gclsDataExp.Result = mValue.前払割合.Value
        gclsDataExp.LclStr1 = mValue.前払割合.Name1
        gclsDataExp.LclStr2 = mValue.前払割合.Name2
        gclsDataExp.LclStr3 = mValue.前払割合.Name3
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub Save法定福利費()
        On Error Resume Next
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Sub SaveGridAnything()
        On Error Resume Next

        ' When the Tag is not "1", nothing is written and mValue.GridAnything.Value keeps its
        ' previous value.
        If mdlProc.ThatsNull(Me.GridAnything.Tag) = "1" Then

            mValue.GridAnything.Value = GetExpDetailValue(45)
            gclsDataExp.Add(CInt(meExpTemp), GEnumOptMdl2023.eMdl_Any, -1, -1) ' 外国人安定指導日数
            gclsDataExp.Result = mValue.GridAnything.Value
            gclsDataExp.LclStr1 = mValue.GridAnything.Name1
            gclsDataExp.LclStr2 = mValue.GridAnything.Name2
            gclsDataExp.LclStr3 = mValue.GridAnything.Name3

            ' In eTotikairyo mode the same value is also stored under key 6; other modes write
            ' only the first entry.
            Select Case meExpTemp
                Case GEnumExpCalcMode.eTotikairyo
                    gclsDataExp.Add(CInt(meExpTemp), 6, -1, -1) ' 施工延長
                    gclsDataExp.Result = mValue.GridAnything.Value
            End Select
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

End Class
