' Handles option-box and combo-box selection events and turns the form's control state into a
' history string. Both selection handlers copy the chosen index, item data and text into every
' slot of that control's properties in mcCtr, then refresh the control. Both handlers do nothing
' while mbEventPass is set. GetHistory joins this form's own records with the own records of each
' open child form, taken in sorted code order. GetHistoryMine builds this form's records from
' header values and from property values in mcCtr, and GetPropDefault decides which values are
' left out.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class FormSpe
    Inherits System.Windows.Forms.Form

    Private Sub UserOpt_Click(Sender As Object, eventArgs As EventArgs)
        Dim UserOpt As userOptionBox = Sender
        gsProcName = "formSpe.UserOpt_Click(" & UserOpt.Name & ")"
        ' While mbEventPass is set, the click only records the procedure name and changes no
        ' values.
        If Not mbEventPass Then
            Dim n As Integer = CInt(UserOpt.Tag)
            Dim nListIndex As Integer = UserOpt.ListIndex
            Dim m As Integer
            ' Tag holds the control's row in mcCtr. Slots 0 through Count all get the same list
            ' index, so every stored value of the property follows the new selection.
            For m = 0 To mcCtr(n, genmProperty.eListIndex).Count
                mcCtr(n, genmProperty.eListIndex).RealValue(m) = nListIndex
            Next
            Dim nItemData As Integer = UserOpt(nListIndex)
            For m = 0 To mcCtr(n, genmProperty.eNum).Count
                mcCtr(n, genmProperty.eNum).RealValue(m) = nItemData
            Next
            For m = 0 To mcCtr(n, genmProperty.eText).Count
                mcCtr(n, genmProperty.eText).RealValue(m) = UserOpt.ItemText(nListIndex)
            Next
            ' The refresh runs only after all three properties hold the new selection.
            RefreshCtr(n, genmProperty.eNo)
        End If
    End Sub

    Private Sub ComboList_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs)
        Dim ComboList As ComboBox = TryCast(eventSender, ComboBox)
        Dim I As Integer = ComboLists.IndexOf(ComboList)
        gsProcName = "formSpe.ComboList_SelectedIndexChanged(" & I & ")"
        If mbEventPass Then Exit Sub
        Dim n As Integer = ComboList.Tag
        Dim nListIndex As Integer = ComboList.SelectedIndex
        Dim m As Integer
        For m = 0 To mcCtr(n, genmProperty.eListIndex).Count
            mcCtr(n, genmProperty.eListIndex).RealValue(m) = nListIndex
        Next
        ' ItemData is read late-bound from the selected item, which Option Strict Off allows.
        Dim nItemData As Integer = ComboList.Items(nListIndex).ItemData
        For m = 0 To mcCtr(n, genmProperty.eNum).Count
            mcCtr(n, genmProperty.eNum).RealValue(m) = nItemData
        Next
        For m = 0 To mcCtr(n, genmProperty.eText).Count
            ' Unlike the option box, the stored text comes from the combo's Text property rather
            ' than from an item lookup.
            mcCtr(n, genmProperty.eText).RealValue(m) = ComboList.Text
        Next
        RefreshCtr(n, genmProperty.eNo)
    End Sub

    ''' <summary>
    ''' Non-numeric input returns "". Six integer digits are followed by four fraction digits,
    ''' the fraction in whole thousandths and a "0". For "12.5": "000012" &amp; "500" &amp; "0" =
    ''' "0000125000"; for "12.05": "000012" &amp; "050" &amp; "0".
    ''' </summary>
    Private Function GetNumToCode(sNum As String) As String

        Dim nNum As Double, nInt As Decimal
        Dim sDec As String, sInt As String
        Dim sCode As String = ""

        gsProcName = "formSpe.GetNumToCode"
        If IsNumeric(sNum) Then
            nNum = CDbl(sNum)
            nInt = Int(nNum)
            ' Right keeps only the last six characters, so an integer part of 1234567 is written
            ' as "234567".
            sInt = VB.Right("000000" & nInt, 6)
            ' The fraction is taken in Decimal and floored, so 12.3456 gives Int(345.6) = 345 and
            ' the digits "345".
            sDec = VB.Format(Int((CDec(nNum) - nInt) * 1000), "000")
            sDec = sDec & "0"
            sCode = sInt & sDec
        End If
        GetNumToCode = sCode
    End Function

    Private Function GetHistory() As String
        Dim sMine As String
        Dim sChild As String
        sMine = Me.GetHistoryMine
        sChild = Me.GetHistoryChild
        ' Each child segment already begins with gsSep, so the two parts are joined without a
        ' separator. An empty child part leaves only this form's records.
        If Len(sChild) = 0 Then
            GetHistory = sMine
        Else
            GetHistory = sMine & sChild
        End If
    End Function

    Private Function GetHistoryMine() As String
        gsProcName = "formSpe.GetHistoryMine"
        Dim n As Integer
        Dim eControl As genmControl
        Dim eProp As genmProperty
        Dim m, ml As Integer
        Dim sHistory As String
        Dim sValue As String
        Dim line As Boolean

        ' Header records -01 to -06 each hold the tag, eOther's number as three digits, six zeros,
        ' then a value. The values are the spe code, the first 17 characters of gsValCode, the
        ' parent code, each argument, gbMakeVals as a number and the harbor level.
        sHistory = "-01" & FormatPaddingZero(genmProperty.eOther, "000") & "000000" & gsSpeCode
        sHistory = sHistory & gsSep & "-02" & FormatPaddingZero(genmProperty.eOther, "000") & "000000" & VB.Left(gsValCode, 17)
        sHistory = sHistory & gsSep & "-03" & FormatPaddingZero(genmProperty.eOther, "000") & "000000" & gsParentCode
        ' This finds the last non-empty argument, so trailing empty arguments are dropped and
        ' inner empty ones are kept. If every argument is empty, the loop ends with ml at -1 and
        ' no -04 record is written.
        For ml = UBound(mvArgv) To 0 Step -1
            If Len(mvArgv(ml)) <> 0 Then Exit For
        Next
        For m = 0 To ml
            sHistory = sHistory & gsSep & "-04" & FormatPaddingZero(genmProperty.eOther, "000") & "000000" & mvArgv(m)
        Next
        sHistory = sHistory & gsSep & "-05" & FormatPaddingZero(genmProperty.eOther, "000") & "000000" & GetBlnToNum(gbMakeVals)
        If mbUsedHarborLevel Then
            sHistory = sHistory & gsSep & "-06" & FormatPaddingZero(genmProperty.eOther, "000") & "000000" & GetHarborLevel()
        Else
            ' Without a harbor level, the record carries the value "0" after the six zeros.
            sHistory = sHistory & gsSep & "-06" & FormatPaddingZero(genmProperty.eOther, "000") & "0000000"
        End If

        ' Rows are scanned in order, and the first eValInfo or eValContent control ends the whole
        ' scan, so later rows are never recorded. Only rows whose eHistory value is true are
        ' written.
        For n = 0 To mnAlready
            eControl = mcCtr(n, genmProperty.eType)(0)
            Select Case eControl
                Case genmControl.eValInfo, genmControl.eValContent
                    Exit For
            End Select
            If GetToBln(mcCtr(n, genmProperty.eHistory).TrueValue) Then
                ' Properties from eType through eHistory are visited in enum order, and those the
                ' control type lacks are skipped.
                For eProp = genmProperty.eType To genmProperty.eHistory
                    If IsExistProperty(eControl, eProp) Then
                        line = False
                        For m = 0 To mcCtr(n, eProp).Count
                            ' Each conditional slot with a non-default value gives a record of
                            ' row, property, the flag "1", slot index and value. For example, row
                            ' 2, property 5, slot 3 and value "abc" give "002005100003abc".
                            ' Flag-like properties are written as integers, with null becoming 0.
                            If mcCtr(n, eProp).RealCondition(m) And Not GetPropDefault(eProp, mcCtr(n, eProp).RealValue(m)) Then
                                Select Case eProp
                                    Case genmProperty.eNumOnly, genmProperty.eVisible, genmProperty.eTitleBold, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eLocked
                                        sValue = CStr(ThatsNullInt(mcCtr(n, eProp).RealValue(m), 0))
                                    Case Else
                                        sValue = mcCtr(n, eProp).RealValue(m)
                                End Select
                                line = True
                                sHistory = sHistory & gsSep & FormatPaddingZero(n, "000") & FormatPaddingZero(eProp, "000") & "1" & FormatPaddingZero(m, "00000") & sValue
                            End If
                        Next
                        ' If no conditional record was written and mcCtr(n, eProp)(0) is empty, a
                        ' non-default slot-0 value is written with "000000". That is the same
                        ' six-zero form the header records use.
                        If Not line And Len(mcCtr(n, eProp)(0)) = 0 And Not GetPropDefault(eProp, mcCtr(n, eProp).RealValue(0)) Then
                            Select Case eProp
                                Case genmProperty.eNumOnly, genmProperty.eVisible, genmProperty.eTitleBold, genmProperty.eEnabled, genmProperty.eLimit, genmProperty.eLocked
                                    sValue = CStr(ThatsNullInt(mcCtr(n, eProp).RealValue(0), 0))
                                Case Else
                                    sValue = mcCtr(n, eProp).RealValue(0)
                            End Select
                            sHistory = sHistory & gsSep & FormatPaddingZero(n, "000") & FormatPaddingZero(eProp, "000") & "000000" & sValue
                        End If
                    End If
                Next
            End If
        Next n
        GetHistoryMine = sHistory
    End Function

    ''' <summary>
    ''' Returns True when a value equals its property's default, so no record is needed. The first
    ''' group defaults to empty, "0" or FALSE, and eVisible, eEnabled and eHistory default to empty,
    ''' "-1" or TRUE, ignoring case. Text properties default only to empty. An unlisted property
    ''' falls through to False, so its value is always recorded.
    ''' </summary>
    Private Function GetPropDefault(ByRef eProperty As genmProperty, ByRef sValue As String) As Boolean
        Select Case eProperty
            Case genmProperty.eType, genmProperty.eRound, genmProperty.eValue, genmProperty.eTitleBold, genmProperty.eLimit, genmProperty.eMaxBytes, genmProperty.eLocked, genmProperty.eListIndex, genmProperty.eNumOnly, genmProperty.eHeadBold, genmProperty.eLines, genmProperty.eEditable, genmProperty.ePosition
                If sValue = "" Or sValue = "0" Or UCase(sValue) = "FALSE" Then Return True
            Case genmProperty.eVisible, genmProperty.eEnabled, genmProperty.eHistory
                If sValue = "" Or sValue = "-1" Or UCase(sValue) = "TRUE" Then Return True
            Case genmProperty.eItem, genmProperty.eGridItem, genmProperty.eCaption, genmProperty.eText, genmProperty.eHead, genmProperty.eTitle, genmProperty.eHip, genmProperty.eArgv, genmProperty.ecCode, genmProperty.eCName, genmProperty.ecStand, genmProperty.eCUnit, genmProperty.eCPrice, genmProperty.eAnother, genmProperty.eAnother2, genmProperty.eAnother3, genmProperty.eAnother4, genmProperty.eAnother5, genmProperty.eAnother6, genmProperty.eAnother7, genmProperty.eAnother8, genmProperty.eAnother9, genmProperty.eAnother10, genmProperty.eOther, genmProperty.eOther2, genmProperty.eInfo1, genmProperty.eInfo2, genmProperty.eWidth
                Return Len(sValue) = 0
        End Select
    End Function

    ''' <summary>
    ''' Cuts the history at the first gsSep followed by "-01", which is where an appended child
    ''' block starts, so only the form's own records remain. Without that marker, the whole string
    ''' is returned.
    ''' </summary>
    Private Function GetHistoryLeft(ByRef sHistory As String) As String
        Dim n As Integer
        n = InStr(sHistory, gsSep & "-01")
        If n <> 0 Then
            GetHistoryLeft = VB.Left(sHistory, n - 1)
        Else
            GetHistoryLeft = sHistory
        End If
    End Function

    Private Function GetHistoryChild() As String
        Dim sHistory() As String
        Dim n As Integer, m As Integer
        ' Child codes arrive tab-separated and are sorted, so children are appended in a fixed
        ' order.
        sHistory = Split(GetChildSpeCode(gsSpeCode), vbTab)
        SortArray(sHistory)
        For m = 0 To UBound(sHistory)
            n = GetFormNumber(sHistory(m))
            ' A child with no open form becomes an empty string, which Join with "" drops. Each
            ' open child carries its own leading gsSep.
            If Not frmSpecials(n) Is Nothing Then
                sHistory(m) = gsSep & GetHistoryLeft(frmSpecials(n).gsHistory)
            Else
                sHistory(m) = ""
            End If
        Next
        GetHistoryChild = Join(sHistory, "")
    End Function
End Class
