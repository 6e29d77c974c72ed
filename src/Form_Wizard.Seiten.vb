' Drives the pages of a multi-page wizard form. It registers project names through an external
' prjtool.exe, converts numbers to and from dotted version strings, wraps text to a pixel width,
' and runs the licence and package pages. LicCheck reads a tab-separated licence list over SFTP
' into the LicStrings dictionary. CheckLic matches the serial number and code fields against that
' dictionary, then fills LicInfo, rows 12 to 15 of a3_LV and the enabled state of But_fore.
' Several handlers return early while the shared flag einlesen is set. The long-running steps wrap
' their work in Sperren(True)/Sperren(False) with a wait cursor and the Info label.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports syrora.BIMeasy.Wizard.ListViewEmbeddedControls
Imports Chilkat
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Form_Wizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when nZipFileType is "prj" in any case and nTeile has at least two parts, with
    ''' nTeile(1) as the project name. AllplanProjekte is a CRLF-separated list of names already
    ''' handled; it is ByRef so the caller keeps the growing list across calls. Any exception is
    ''' swallowed after a debug print.
    ''' </summary>
    Private Sub AllplanCheck(ByVal nZipFileType As String, ByVal nTeile() As String, ByRef AllplanProjekte As String)
        Try
            If nZipFileType.ToLower & "\" = "prj\".ToLower AndAlso UBound(nTeile) >= 1 Then
                Dim Projekt As String = nTeile(1).Trim
                ' A trailing ".prj" in any case is cut off, so "Haus.PRJ" becomes "Haus".
                If Strings.Right(Projekt, 4).ToLower = ".prj".ToLower Then Projekt = Strings.Left(Projekt, Projekt.Length - 4)
                ' Wrapping both the list and the name in CRLF makes the search match whole lines
                ' only, so "Haus" is not found inside "Haus2". The doubled CRLF around the list
                ' lets its first and last entries match too, and the text comparison ignores case.
                If InStr(vbCrLf & vbCrLf & AllplanProjekte & vbCrLf & vbCrLf, vbCrLf & Projekt & vbCrLf, CompareMethod.Text) <= 0 Then
                    ' Removing the old output file keeps the following read from picking up the
                    ' path of a previously checked project.
                    If File.Exists(PfadTmp & "\Prj.txt") Then File.Delete(PfadTmp & "\Prj.txt")
                    Dim startInfo As New ProcessStartInfo()
                    startInfo.FileName = Allpl_PathProgram & "\Prg\prjtool.exe"
                    ' Quotes are stripped from the name so it cannot end the quoted argument
                    ' early; -getpath makes the tool write the project path into Prj.txt.
                    startInfo.Arguments = """" & Projekt.Replace("""", "") & """ -getpath """ & PfadTmp & "\Prj.txt"""
                    startInfo.WindowStyle = ProcessWindowStyle.Hidden
                    Dim proc As Process = Process.Start(startInfo)
                    ' The wait ensures the tool has finished writing Prj.txt before it is read.
                    proc.WaitForExit()
                    Dim PathTextArray() As String = Split(File.ReadAllText(PfadTmp & "\Prj.txt", System.Text.Encoding.Default), vbCrLf, , CompareMethod.Text)
                    ' An empty first line means the tool reported no path, which is taken as the
                    ' project not existing, so it is created with -create for Allpl_NameMachine.
                    If PathTextArray(0).Trim = "" Then
                        Debug.Print("Alplan-Prj NEW: """ & Projekt & """ -create " & Allpl_NameMachine & " -name")
                        Dim startInfoNT As New ProcessStartInfo()
                        startInfoNT.FileName = Allpl_PathProgram & "\Prg\prjtool.exe"
                        startInfoNT.Arguments = """" & Projekt.Replace("""", "") & """ -create " & Allpl_NameMachine & " -name"
                        startInfoNT.WindowStyle = ProcessWindowStyle.Hidden
                        Dim prozNT As Process = Process.Start(startInfoNT)
                        prozNT.WaitForExit()
                    Else
                        Debug.Print("Alplan-Prj EXIST: " & Projekt)
                    End If
                    ' The name is recorded whether it was found or created, so later entries for
                    ' the same project skip the tool.
                    AllplanProjekte &= Projekt & vbCrLf
                End If
            End If
        Catch ex As Exception
            Debug.Print("Fehler: Allplan PrjTool")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the first dot as the decimal point by masking it with Chr(0), deleting all other
    ''' dots and restoring it. It then swaps the dot for DezimalTrennZeichen before CDbl. For
    ''' example, "2.0.5" becomes "2.05" and, with "," as separator, "2,05", giving 2.05. Blank input
    ''' yields 0, and any conversion failure also returns 0.
    ''' </summary>
    Private Function NumericToDouble(ByVal nValue As String) As Double
        Dim Value As Double = 0
        Try
            If nValue.Trim = "" Then nValue = "0"
            Dim TrennStelle As Integer = InStr(nValue, ".", CompareMethod.Text)
            If TrennStelle > 0 Then
                nValue = Strings.Left(nValue, TrennStelle - 1) & Chr(0) & Strings.Right(nValue, nValue.Length - TrennStelle)
                nValue = Replace(nValue, ".", "", , , CompareMethod.Text)
                nValue = Replace(nValue, Chr(0), ".", , , CompareMethod.Text)
            End If
            If IsNumeric(CDbl(nValue.Replace(".", DezimalTrennZeichen))) Then Value = CDbl(nValue.Replace(".", DezimalTrennZeichen))
        Catch ex As Exception
        End Try
        Return Value
    End Function

    ''' <summary>
    ''' Formats a number as a three-part version by splitting its text on DezimalTrennZeichen. 4
    ''' gives "4.0.0" and 3.1 gives "3.1.0". With two or more decimals only the first two digits are
    ''' used, so 2.05 and 2.057 both give "2.0.5". Any other split shape leaves the result "0".
    ''' </summary>
    Private Function ToPointVersion(ByVal nValue As Double) As String
        Dim erg As String = "0"
        Try
            Dim CheckArray() As String = Split(nValue.ToString, DezimalTrennZeichen, , CompareMethod.Text)
            If UBound(CheckArray) = 0 Then
                erg = CheckArray(0) & ".0.0"
            ElseIf UBound(CheckArray) = 1 Then
                If CheckArray(1).Length = 1 Then
                    erg = CheckArray(0) & "." & CheckArray(1) & ".0"
                Else
                    erg = CheckArray(0) & "." & Mid(CheckArray(1), 1, 1) & "." & Mid(CheckArray(1), 2, 1)
                End If
            End If
        Catch ex As Exception
        End Try
        Return erg
    End Function

    ''' <summary>
    ''' Wraps text into lines no wider than nWidth pixels, measuring each prefix through the width
    ''' TextSize reports for it in nControlFont. The result is the lines as an array; existing line
    ''' breaks are kept as line ends.
    ''' </summary>
    Private Function TextToArray(ByVal nText As String, ByVal nControlFont As Font, ByVal nWidth As Integer) As String()
        On Error Resume Next
        TextSize.Font = nControlFont
        Dim LastSpace As Integer
        Dim UmbruchText As String = ""
        ' Every break form is turned into a single Chr(0) marker. Two-character pairs are replaced
        ' before lone CR or LF, so one CRLF does not become two breaks.
        nText = Replace(nText, vbCrLf, Chr(0), , , CompareMethod.Text)
        nText = Replace(nText, Chr(10) & Chr(13), Chr(0), , , CompareMethod.Text)
        nText = Replace(nText, Chr(13), Chr(0), , , CompareMethod.Text)
        nText = Replace(nText, Chr(10), Chr(0), , , CompareMethod.Text)
        Do
            LastSpace = 0
            ' Each pass of the Do loop rescans the shortened remainder from its first character
            ' until a marker or an overflow cuts off one line.
            For i = 1 To nText.Length
                If Mid(nText, i, 1) = Chr(0) Then
                    If UmbruchText = "" Then
                        UmbruchText = Strings.Left(nText, i - 1)
                    Else
                        UmbruchText &= vbCrLf & Strings.Left(nText, i - 1)
                    End If
                    nText = Strings.Right(nText, nText.Length - i)
                    GoTo LBL_nextLine
                End If
                ' LastSpace remembers the most recent break opportunity on the current line.
                If Mid(nText, i, 1) = " " Then LastSpace = i
                TextSize.Text = Strings.Left(nText, i)
                If TextSize.Width > nWidth Then
                    ' A word without a space before it on the line is broken before the character
                    ' that no longer fits.
                    If LastSpace = 0 Then nText = Strings.Left(nText, i - 1) & " " & Mid(nText, i) : LastSpace = i
                    If UmbruchText = "" Then
                        ' The line ends before the last space and the space itself is dropped with
                        ' the consumed text. With "ab cd" where "ab c" is too wide, the line is
                        ' "ab" and the rest "cd".
                        UmbruchText = Strings.Left(nText, LastSpace - 1)
                    Else
                        UmbruchText &= vbCrLf & Strings.Left(nText, LastSpace - 1)
                    End If
                    nText = Strings.Right(nText, nText.Length - LastSpace)
                    GoTo LBL_nextLine
                End If
            Next
            ' The rest fits on one line and ends without a break.
            If nText <> "" Then UmbruchText &= If(UmbruchText = "", "", vbCrLf) & nText
            Exit Do
LBL_nextLine:
        Loop
        Return Split(UmbruchText, vbCrLf, , CompareMethod.Text)
    End Function

    ''' <summary>
    ''' Returns sFTPfolder with a trailing "/" added when missing, so file names can be appended
    ''' directly; "lic" becomes "lic/" while "lic/" stays unchanged.
    ''' </summary>
    Private Function sFTPdir() As String
        On Error Resume Next
        sFTPdir = sFTPfolder
        If sFTPdir.EndsWith("/") Then
        Else
            sFTPdir &= "/"
        End If
    End Function

    ''' <summary>
    ''' The selection is cleared as soon as it is made, so rows of this list can never stay
    ''' selected; the a2 and a3 lists do the same.
    ''' </summary>
    Private Sub a1_LV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles a1_LV.SelectedIndexChanged
        On Error Resume Next
        If a1_LV.SelectedItems.Count = 0 Then Exit Sub
        With a1_LV.SelectedItems(0)
            .Selected = False
        End With
    End Sub

    Private Sub a2_LV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles a2_LV.SelectedIndexChanged
        On Error Resume Next
        If a2_LV.SelectedItems.Count = 0 Then Exit Sub
        With a2_LV.SelectedItems(0)
            .Selected = False
        End With
    End Sub

    ''' <summary>
    ''' Both options share this handler: the forward button is enabled exactly while a2_LicTrue is
    ''' checked, except while einlesen is set.
    ''' </summary>
    Private Sub a2_Lic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles a2_LicFalse.CheckedChanged, a2_LicTrue.CheckedChanged
        On Error Resume Next
        If einlesen Then Exit Sub
        But_fore.Enabled = a2_LicTrue.Checked
    End Sub

    Private Sub a3_LV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles a3_LV.SelectedIndexChanged
        On Error Resume Next
        If a3_LV.SelectedItems.Count = 0 Then Exit Sub
        With a3_LV.SelectedItems(0)
            .Selected = False
        End With
    End Sub

    ''' <summary>
    ''' The sender's Tag holds a folder path, which is opened through the shell only if that folder
    ''' exists.
    ''' </summary>
    Private Sub a3_Folder_MouseClick(sender As Object, e As MouseEventArgs)
        On Error Resume Next
        If (Directory.Exists(sender.tag.ToString)) Then
            Process.Start(sender.tag.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Every edit in either the serial number or the code field re-runs the licence check.
    ''' </summary>
    Private Sub a3_Lic_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles a3_SN.TextChanged, a3_FC.TextChanged
        On Error Resume Next
        CheckLic()
    End Sub

    ''' <summary>
    ''' Looks up the trimmed serial number in LicStrings, whose value holds tab-separated fields:
    ''' code, a value for LicInfo(0), three values for LicInfo(3) to LicInfo(5), then an optional
    ''' type and count. A match needs the stored code to equal the entered one; the pair is then
    ''' saved to the ini file under Settings and LicOK is set. The result drives rows 12 to 15 and
    ''' But_fore; these rows must already exist in a3_LV.
    ''' </summary>
    Public Sub CheckLic()
        On Error Resume Next
        If einlesen Then Exit Sub
        LicOK = False
        Dim LicModeId As String = "Lizenz"
        Dim LicModeKey As String = ""
        Dim LicModeAnzahl As String = ""
        If a3_SN.Text.Trim <> "" AndAlso a3_FC.Text.Trim <> "" Then
            If LicStrings.ContainsKey(a3_SN.Text.Trim) Then
                Dim TestArray() As String = Split(LicStrings(a3_SN.Text.Trim), vbTab, , CompareMethod.Text)
                If TestArray(0).Trim = a3_FC.Text.Trim Then
                    LicInfo(0) = TestArray(1).Trim
                    LicInfo(1) = a3_SN.Text.Trim
                    LicInfo(2) = TestArray(0).Trim
                    If UBound(TestArray) >= 2 Then LicInfo(3) = TestArray(2).Trim
                    If UBound(TestArray) >= 3 Then LicInfo(4) = TestArray(3).Trim
                    If UBound(TestArray) >= 4 Then LicInfo(5) = TestArray(4).Trim
                    If UBound(TestArray) >= 5 Then LicModeKey = TestArray(5).Trim
                    If UBound(TestArray) >= 6 Then LicModeAnzahl = TestArray(6).Trim
                    ' Type and count choose the label of row 12 and its value. Type "Pro" with
                    ' count "5" gives "Lizenz-Typ, -Anzahl" and "Pro, 5", while only one of them
                    ' picks the matching single label.
                    If LicModeKey <> "" AndAlso LicModeAnzahl <> "" Then
                        LicModeId = "Lizenz-Typ, -Anzahl"
                        LicInfo(6) = LicModeKey & ", " & LicModeAnzahl
                    Else
                        If LicModeKey <> "" Then
                            LicModeId = "Lizenz-Typ"
                            LicInfo(6) = LicModeKey
                        ElseIf LicModeAnzahl <> "" Then
                            LicModeId = "Lizenz-Anzahl"
                            LicInfo(6) = LicModeAnzahl
                        End If
                    End If
                    iniWindows.WertSchreiben("Settings", "LicenseID", a3_SN.Text.Trim)
                    iniWindows.WertSchreiben("Settings", "LicenseCode", a3_FC.Text.Trim)
                    LicOK = True
                End If
            End If
        End If
        If LicOK Then
            ' Each property is written only when it differs from the target value, so repeated
            ' checks on each keystroke leave unchanged rows untouched.
            If a3_LV.Items(12).Text <> LicModeId Then a3_LV.Items(12).Text = LicModeId
            If a3_LV.Items(12).SubItems(2).Text <> LicInfo(6) Then a3_LV.Items(12).SubItems(2).Text = LicInfo(6)
            If a3_LV.Items(13).Text <> "Lizenznehmer" Then a3_LV.Items(13).Text = "Lizenznehmer"
            If a3_LV.Items(13).SubItems(2).Text <> LicInfo(3) Then a3_LV.Items(13).SubItems(2).Text = LicInfo(3)
            If a3_LV.Items(14).SubItems(2).Text <> LicInfo(4) Then a3_LV.Items(14).SubItems(2).Text = LicInfo(4)
            If a3_LV.Items(15).SubItems(2).Text <> LicInfo(5) Then a3_LV.Items(15).SubItems(2).Text = LicInfo(5)
            If But_fore.Enabled = False Then But_fore.Enabled = True
        Else
            ' On a failed check the licence rows are blanked and the forward button is disabled,
            ' so nothing from an earlier match stays visible.
            If a3_LV.Items(12).Text <> "" Then a3_LV.Items(12).Text = ""
            If a3_LV.Items(12).SubItems(2).Text <> "" Then a3_LV.Items(12).SubItems(2).Text = ""
            If a3_LV.Items(13).Text <> "" Then a3_LV.Items(13).Text = ""
            If a3_LV.Items(13).SubItems(2).Text <> "" Then a3_LV.Items(13).SubItems(2).Text = ""
            If a3_LV.Items(14).SubItems(2).Text <> "" Then a3_LV.Items(14).SubItems(2).Text = ""
            If a3_LV.Items(15).SubItems(2).Text <> "" Then a3_LV.Items(15).SubItems(2).Text = ""
            If But_fore.Enabled = True Then But_fore.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Hovering the PWDview control reveals the code by clearing PasswordChar; leaving restores the
    ''' "*" mask. The early exits skip a refresh when the state already matches.
    ''' </summary>
    Private Sub PWDview_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PWDview.MouseEnter
        On Error Resume Next
        If a3_FC.PasswordChar = Nothing Then Exit Sub
        a3_FC.PasswordChar = Nothing
        a3_FC.Refresh()
    End Sub
    Private Sub PWDview_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PWDview.MouseHover
        On Error Resume Next
        If a3_FC.PasswordChar = Nothing Then Exit Sub
        a3_FC.PasswordChar = Nothing
        a3_FC.Refresh()
    End Sub
    Private Sub PWDview_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PWDview.MouseLeave
        On Error Resume Next
        If a3_FC.PasswordChar = "*" Then Exit Sub
        a3_FC.PasswordChar = "*"
        a3_FC.Refresh()
    End Sub

    ''' <summary>
    ''' Loads the licence list only when LicStrings is still empty, so later calls return True at
    ''' once. Unlock, connect and reading the file named after ProgrammVersion run in that order,
    ''' each only after the previous one succeeded, and the disconnect runs in every case. False is
    ''' returned only when the dictionary is still empty afterwards, after a message to the user.
    ''' </summary>
    Private Function LicCheck() As Boolean
        On Error Resume Next
        LicCheck = True
        If LicStrings.Count = 0 Then
            Info.Text = "Verbindung zum FTP-Server wird geprüft ..."
            Info.Visible = True
            Me.Cursor = Cursors.WaitCursor
            Sperren(True)
            Dim erg As Boolean = False
            erg = sFTPServer.sFTPunlock("")
            If erg Then
                erg = False
                erg = sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, sFTPpwd, ProxyType, ProxyHost, ProxyPort, ProxyUser, ProxyPassword, "")
            End If
            If erg Then
                erg = False
                Dim Text As String = ""
                erg = sFTPServer.sFTPtoString(Text, sFTPdir() & ProgrammVersion & ".txt", "unicode")
                If erg AndAlso Text <> "" Then
                    Dim TextArray() As String = Split(Text, vbCrLf, , CompareMethod.Text)
                    ' Index 1 is the start, so the first line of the file is never read as an
                    ' entry.
                    For i As Integer = 1 To UBound(TextArray)
                        If TextArray(i).Trim <> "" Then
                            ' The key is the text before the first tab and the value everything
                            ' after it, further tabs included. "SN1<tab>CODE<tab>X" gives key
                            ' "SN1" and value "CODE<tab>X", which CheckLic splits again; for a
                            ' duplicate key the first line wins.
                            Dim key As String = Strings.Left(TextArray(i), InStr(TextArray(i), vbTab, CompareMethod.Text) - 1).Trim
                            Dim value As String = Strings.Right(TextArray(i), TextArray(i).Length - key.Length - 1).Trim
                            If Not LicStrings.ContainsKey(key) Then LicStrings.Add(key, value)
                        End If
                    Next
                End If
            End If
            Dim Ergebnis As Boolean = sFTPServer.sFTPdisconnect("")
            Debug.Print(Ergebnis.ToString)
            Info.Visible = False
            Me.Cursor = Cursors.Default
            Sperren(False)
            If LicStrings.Count = 0 Then
                MsgBox("Es konnte keine Verbindung zum FTP-Server hergestellt werden!" & vbCrLf & _
                       "Bitte überprüfen Sie Ihre Internetverbindung" & vbCrLf & _
                       "bzw, konfigurieren Sie den Proxy-Server!", MsgBoxStyle.Information, ProgrammName)
                LicCheck = False
            End If
        End If
    End Function

    Private Sub a3_LGweb_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles a3_LGweb.MouseClick
        On Error Resume Next
        ' Opens a fixed web page in the default browser, with ProduktKurz added as the query
        ' string.
        Dim sPfad As String = "https://www.syrora.de/menu/software/software.shtml?" & ProduktKurz
        Process.Start(sPfad)
    End Sub

    ''' <summary>
    ''' Hover styling: the link turns black and gets a border on enter, and returns to gray without
    ''' a border on leave.
    ''' </summary>
    Private Sub a3_LGweb_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles a3_LGweb.MouseEnter
        On Error Resume Next
        a3_LGweb.ForeColor = Color.Black
        a3_LGweb.FlatAppearance.BorderSize = 1
    End Sub

    Private Sub a3_LGweb_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles a3_LGweb.MouseLeave
        On Error Resume Next
        a3_LGweb.ForeColor = Color.Gray
        a3_LGweb.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Toggles the package row under the mouse through the icon embedded in column 0, whose Tag
    ''' stores the row state. Rows tagged "lic_of" or "pas_of" are locked. Any other tag flips
    ''' between "akt_on" and "akt_of", so "akt_of" becomes "akt_on", and then SummeBerechnen
    ''' recomputes the total.
    ''' </summary>
    Private Sub a4_LV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles a4_LV.MouseDown
        On Error Resume Next
        Dim LVex As ListViewEx = TryCast(sender, ListViewEx)
        Dim hitPoint As Point = e.Location
        Dim hitInfo As ListViewHitTestInfo = LVex.HitTest(hitPoint)
        Dim item As ListViewItem = hitInfo.Item
        If IsNothing(item) Then
            Exit Sub
        End If
        Dim myIcon As PictureBox = a4_LV.GetEmbeddedControl(0, item.Index)
        If myIcon.Tag.ToString.ToLower = "lic_of".ToLower Then Exit Sub
        If myIcon.Tag.ToString.ToLower = "pas_of".ToLower Then Exit Sub
        If myIcon.Tag.ToString.ToLower = "akt_on".ToLower Then
            myIcon.Image = My.Resources.Res_Icons.akt_of
            myIcon.Tag = "akt_of"
        Else
            myIcon.Image = My.Resources.Res_Icons.akt_on
            myIcon.Tag = "akt_on"
        End If
        SummeBerechnen()
    End Sub

    ''' <summary>
    ''' Rebuilds the package page. Everything is hidden and the embedded controls, groups and items
    ''' are cleared before PaketeEinlesen reloads the list. The list and divider line are shown
    ''' again only when it returns more than zero packages; the download button, sum and overall
    ''' progress bar stay hidden here.
    ''' </summary>
    Private Sub Pakete()
        On Error Resume Next
        Dim PaketeAnzahl As Integer = -1
        a4_LV.Visible = False
        a4_Linie.Visible = False
        a4_Download.Visible = False
        a4_Summe.Visible = False
        A4_PBgesamt.Visible = False
        a4_Pan.Visible = True
        Info.Text = "Verbindung mit FTP-Server herstellen ..."
        Info.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Sperren(True)
        a4_LV.RemoveAllEmbeddedControls()
        a4_LV.Groups.Clear()
        a4_LV.Items.Clear()
        PaketeAnzahl = PaketeEinlesen()
        If PaketeAnzahl > 0 Then
            SummeBerechnen()
            a4_Linie.Visible = True
            a4_LV.Visible = True
        End If
        Info.Visible = False
        Me.Cursor = Cursors.Default
        Sperren(False)
    End Sub
End Class
