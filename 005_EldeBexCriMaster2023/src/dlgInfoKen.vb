' Shows an HTML, text or image file in the Wbinfo browser control and remembers the dialog's
' window bounds between sessions in the SetPlace table, in the row whose FormName is 'Dlg県単価Info'.
' SetPath must be called before the form loads, because Load reads msPath once. Load restores and
' clamps the saved bounds, then navigates. FormClosing writes the current bounds back to that same
' row. Resize keeps the browser filling the client area.
Imports EldeBex.CriMaster2023.mdlMain
Friend Class dlgInfoKen
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Holds a file name relative to the InfoCri folder. When it is empty, Load does not navigate
    ''' at all.
    ''' </summary>
    Private msPath As String
    Friend Sub SetPath(ByVal sPath As String)
        msPath = sPath
    End Sub

    Private Sub dlgInfoKen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lLef As Integer
        Dim lTop As Integer
        Dim lWid As Integer
        Dim lHi As Integer

        On Error Resume Next

        Dim sql As String = "SELECT * FROM SetPlace WHERE [FormName] = 'Dlg県単価Info';"
        ' At most the first row is read. If there is no row, the four values stay 0 and the
        ' corrections below replace them.
        Using dtMaster As DataTable = gclsDBSet.DataTable(sql)

            ''''前回値
            If dtMaster IsNot Nothing AndAlso dtMaster.Rows.Count > 0 Then
                lTop = ThatsNullInt(dtMaster.Rows(0)("PosTop"))
                lLef = ThatsNullInt(dtMaster.Rows(0)("PosLeft"))
                lWid = ThatsNullInt(dtMaster.Rows(0)("PosWidth"))
                lHi = ThatsNullInt(dtMaster.Rows(0)("PosHeight"))
            End If
        End Using

        ''''位置補正
        If lWid <= 0 Then
            lWid = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2)
        Else
            If lWid > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
                lWid = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
            End If
        End If

        If lHi <= 0 Then
            lHi = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2)
        Else
            If lHi > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                lHi = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            End If
        End If

        ' For example, with a saved left of 2000, a corrected width of 960 and a 1920-pixel
        ' screen, the left becomes 960, so the window ends flush with the right edge.
        If lLef > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
            ' SetBounds has not run yet, so the corrected lWid is used here rather than
            ' Me.Width.
            lLef = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - lWid
        ElseIf lLef < 0 Then
            lLef = 0
        End If

        If lTop > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
            lTop = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - lHi
        ElseIf lTop < 0 Then
            lTop = 0
        End If

        Me.SetBounds(lLef, lTop, lWid, lHi)

        ' The else branch of SetWbInfo is never reached from here, because it runs only for a
        ' non-empty path.
        If Len(msPath) > 0 Then
            Call SetWbInfo(msPath)
        End If
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub SetWbInfo(ByRef sHtml As String)
        Dim sPath As String
        Dim sType As String

        On Error Resume Next
        If Len(sHtml) > 0 Then
            ' The file is looked up under the application path, in File, then the trimmed gsMdbDir
            ' folder, then InfoCri.
            sPath = gsAppPath & "File\" & Trim(gsMdbDir) & "\InfoCri\"
            sType = GetFileType(sHtml)
            Select Case sType
                ' Any other extension, or none, skips navigation, but the browser is still made
                ' visible below.
                Case "HTML", "HTM", "BMP", "JPEG", "JPG", "GIF", "PNG", "TXT"
                    Wbinfo.Navigate(New System.Uri(sPath & sHtml))
            End Select
        Else
            sPath = gsAppPath & "File\" & Trim(gsMdbDir) & "Info2\None.Html"
            Wbinfo.Navigate(New System.Uri(sPath))
        End If
        Wbinfo.Visible = True
        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub dlgInfoKen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nHeight As Integer
        Dim nWidth As Integer

        On Error Resume Next
        Dim rcPos As System.Drawing.Rectangle = Me.Bounds
        ' When the form is minimized, Bounds would give the minimized placement, so the
        ' normal-state bounds are saved instead.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            rcPos = Me.RestoreBounds
        End If
        nTop = mdlProc.ThatsNullInt(rcPos.Top)
        nLeft = mdlProc.ThatsNullInt(rcPos.Left)
        nHeight = mdlProc.ThatsNullInt(rcPos.Height)
        nWidth = mdlProc.ThatsNullInt(rcPos.Width)

        Dim sql As String = "SELECT * FROM SetPlace WHERE [FormName] = 'Dlg県単価Info';"
        Using dtMaster As DataTable = gclsDBSet.DataTable(sql)

            ''''変更で書き込み
            If dtMaster IsNot Nothing AndAlso dtMaster.Rows.Count > 0 Then
                sql = "UPDATE SetPlace "

                sql += "SET "
                sql += " PosTop = " & nTop & ","
                sql += " PosLeft = " & nLeft & ","
                sql += " PosHeight = " & nHeight & ","
                sql += " PosWidth = " & nWidth & " "
                sql += "WHERE FormName = 'Dlg県単価Info'"
            Else
                sql = "INSERT INTO SetPlace "
                sql += "(FormName,PosTop,PosLeft,PosHeight,PosWidth) "
                sql += "VALUES"
                sql += "('Dlg県単価Info'," & nTop & "," & nLeft & "," & nHeight & "," & nWidth & ")"
            End If

            gclsDBSet.Execute(sql)
        End Using

        If Err.Number <> 0 Then
            Err.Clear()
        End If

    End Sub

    Private Sub dlgInfoKen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error GoTo Err_Renamed

        ' Below 34 pixels in either dimension, the browser keeps its previous bounds.
        If Me.ClientRectangle.Width > 33 And Me.ClientRectangle.Height > 33 Then
            Wbinfo.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        End If

Err_Renamed:
        If Err.Number <> 0 Then
            Err.Clear()
        End If
    End Sub

    Private Function GetFileType(ByRef sFileName As String) As String
        Dim sChr As String
        Dim i As Integer
        Dim ii As Integer

        Dim sExt As String = ""
        GetFileType = ""

        ' Scans at most five characters backwards and stops at a dot or path separator. For
        ' example, "a\b.html" gives "HTML". A five-letter extension, or no dot within the last
        ' five characters, returns "".
        For i = Len(sFileName) To 1 Step -1
            ii = ii + 1
            If ii > 5 Then Exit For
            sChr = Mid(sFileName, i, 1)
            If sChr = "." Or sChr = "\" Or sChr = "/" Then
                GetFileType = UCase(sExt)
                Exit For
            Else
                sExt = sChr & sExt
            End If

        Next i
    End Function
End Class
