' Upgrades expense data carried over from earlier yearly editions to the current coding, and
' builds the form caption. ConvertVer80Exp works on shared globals: gclsDataExp.FindFirst locates
' an item by Big/Mdl numbers, and Result then reads or writes the item most recently found, so
' every write lands on the latest successful FindFirst. gclsDbExp and gclsDbWork run SQL against
' the expense and work databases. Both procedures run under On Error Resume Next, so a failing
' step is skipped and the later steps still run.
Option Strict Off
Option Explicit On
Partial Friend Class FormHead
    Inherits System.Windows.Forms.Form

    Friend Function ConvertVer80Exp() As String

        On Error Resume Next

        '過年度対応　平成２２年版　以前のデータが引き継がれている場合はパスを切る
        If gclsDataExp.FindFirst(1, 27, -999999, -1, 0) = True Then
            ' Only when item 1/27 is positive and item 1/5 holds 4 is 1/5 reset to 1 and the book
            ' record's LclStr2 rewritten.
            If gclsDataExp.Result > 0 Then
                If gclsDataExp.FindFirst(1, 5, -999999, -1, 0) = True Then
                    If gclsDataExp.Result = 4 Then
                        gclsDataExp.Result = 1
                        gclsDbWork.Execute("UPDATE LpExp_Book SET LclStr2='市街地' WHERE [ID]=1")
                    End If
                End If
            End If
        End If

        '過年度対応　平成２２年版　以前のデータが引き継がれている場合の処置
        If gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=1 AND Mdl=5 AND Sml=-1") = "補正係数" Then
            '過年度対応　平成２４年
            If gclsDbExp.ExecuteScalarString("SELECT Field1 FROM Expenses WHERE Big=1 AND Mdl=27 AND Sml=-1") = "" Then
                ' Minus one means no mapping. A value of 2 in item 1/27 maps to 6, and 1 maps to
                ' 7. Any other value leaves 1/5 unchanged.
                Dim iSn27 As Integer = -1
                If gclsDataExp.FindFirst(1, 27, -999999, -1, 0) = True Then
                    Select Case gclsDataExp.Result
                        Case 2
                            iSn27 = 6   '車道幅員(修正価額で使用：２級として取り扱う)
                        Case 1
                            iSn27 = 7   '車道幅員(修正価額で使用：国道として取り扱う)
                    End Select

                    If iSn27 > -1 Then
                        ' Finding 1/5 moves Result onto that item, so the mapped value is written
                        ' to 1/5, not 1/27.
                        If gclsDataExp.FindFirst(1, 5, -999999, -1, 0) = True Then
                            gclsDataExp.Result = iSn27
                        End If
                    End If
                End If

                ' Runs after the mapping, so when 1/38 is 1 the value 8 overrides the 6 or 7 set
                ' above.
                If gclsDataExp.FindFirst(1, 38, -999999, -1, 0) = True Then
                    If gclsDataExp.Result = 1 Then
                        If gclsDataExp.FindFirst(1, 5, -999999, -1, 0) = True Then
                            gclsDataExp.Result = 8 '前面奥行を反映しない
                        End If
                    End If
                End If
            End If
        End If

        '過年度対応　平成２５年　ＮＥＸＣＯの場合（用途地域と国土区分）
        If geExp = GEnumExpCalcMode.eNexco Then
            If gclsDataExp.FindFirst(4, 1, -999999, -1, 0) = True Then
                Dim iKuiki As Integer
                iKuiki = gclsDataExp.Result

                '5欄にデータが入っていなければ国土区分のデータがあるはず　逆に考える
                Dim iCnt As Integer
                ' A result of 0 is taken to mean that no Expenses row matches the stored area
                ' value.
                iCnt = gclsDbExp.ExecuteScalarInteger("SELECT Sml FROM Expenses WHERE Big=4 AND Mdl=1 AND Sml=" & iKuiki.ToString)

                If iCnt = 0 Then 'iKuikiは国土区分のデータで考える
                    ' The value is shifted by 20 in either direction: 5 becomes 25 and 23 becomes
                    ' 3. The result is written back to 4/1 and also to 4/2.
                    If iKuiki < 20 Then
                        iKuiki = iKuiki + 20
                    Else
                        iKuiki = iKuiki - 20
                    End If
                    gclsDataExp.Result = iKuiki

                    If gclsDataExp.FindFirst(4, 2, -999999, -1, 0) = True Then
                        gclsDataExp.Result = iKuiki
                    End If
                End If
            End If
        End If

        '過年度対応　平成２５年　宅地比準のデフォルト設定変更
        If gclsDataExp.FindFirst(1, 45, -999999, -999999, 0) = False Then
            Dim iOrgValue As Integer
            iOrgValue = 1
            If gclsDataExp.FindFirst(1, 4, -1, -1, 0) = True Then
                If gclsDataExp.Result = 1 Then iOrgValue = 2
                gclsDataExp.Add(1, 45, -1, -1)
                gclsDataExp.Result = iOrgValue
            End If
        End If

        ' Section 5 inverts the rule: if 5/4 is 1 the default is 1, otherwise 2.
        If gclsDataExp.FindFirst(5, 45, -999999, -999999, 0) = False Then
            Dim iOrgValue As Integer
            iOrgValue = 2
            If gclsDataExp.FindFirst(5, 4, -1, -1, 0) = True Then
                If gclsDataExp.Result = 1 Then iOrgValue = 1
                gclsDataExp.Add(5, 45, -1, -1)
                gclsDataExp.Result = iOrgValue
            End If
        End If

        ' Section 6 follows the same rule as section 1.
        If gclsDataExp.FindFirst(6, 45, -999999, -999999, 0) = False Then
            Dim iOrgValue As Integer
            iOrgValue = 1
            If gclsDataExp.FindFirst(6, 4, -1, -1, 0) = True Then
                If gclsDataExp.Result = 1 Then iOrgValue = 2
                gclsDataExp.Add(6, 45, -1, -1)
                gclsDataExp.Result = iOrgValue
            End If
        End If

        If Err.Number Then Err.Clear()

    End Function

    Private Sub SetTitleText()

        On Error Resume Next

        ' The caption keeps only the major and minor version numbers, so version 8.0 gives
        ' "Ver.8.0".
        Dim strTitle As String = My.Application.Info.Title & " Ver." & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString

        Dim bFlag As Boolean = False
        Dim strBase As String = GetDBSettingStrValue(GEnumSettingType.eDBSetting, "制限価格DbPath2", bFlag, "")
        ' The bracketed expense-data path is appended only when the stored setting is non-empty.
        If strBase.Length > 0 Then
            strTitle = strTitle & " - [ 経費データ：" & strBase & " ]"
        End If

        Me.Text = strTitle

        If Err.Number Then Err.Clear()

    End Sub

End Class
