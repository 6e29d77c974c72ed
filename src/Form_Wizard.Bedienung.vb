' Prepares and runs the wizard form's user interaction. On first display, it restores license and
' proxy values from the ini file and checks that the target program is closed. It also reports
' projects that are still locked. Button handlers move TabNr forward or back, and Tabschaltung
' shows the matching panel. Sperren raises the shared einlesen flag during long work, which makes
' the drag, hover and navigation handlers return early. ReplacePath and DirCreate map a source
' file onto a target folder tree and create any missing folders.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.IO
Imports System.IO.File
Imports System.IO.Directory
Imports System.Text.RegularExpressions.Regex
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports ICSharpCode.SharpZipLib
Imports System.Collections.Generic

Partial Public Class Form_Wizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only while einlesen is still True. It sets the flag to False before the checks, so
    ''' later Shown events return at once. Under On Error Resume Next, any failing line is skipped
    ''' and the next one runs, and the form is hidden while checks run.
    ''' </summary>
    Private Sub Form_Wizard_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        On Error Resume Next
        ' Mono meldet Shown bei jedem Wieder-Einblenden erneut: die Prüfungen laufen nur einmal.
        If einlesen = False Then Exit Sub
        Visible = False

        ' Each ini read passes an empty default and a 1024-character buffer, so a missing key
        ' yields the default.
        a3_SN.Text = iniWindows.WertLesen("Settings", "LicenseID", "", 1024)
        a3_FC.Text = iniWindows.WertLesen("Settings", "LicenseCode", "", 1024)

        Dim v As String = ""
        ' ProxyType is assigned only when the stored text is numeric; otherwise Wizard keeps its
        ' current value.
        v = iniWindows.WertLesen("Settings", "ProxyType", "", 1024)
        If IsNumeric(v) = True Then
            Wizard.ProxyType = CInt(v)
        End If
        Wizard.ProxyHost = iniWindows.WertLesen("Settings", "ProxyHost", "", 1024)
        ' Passing the port through CInt normalises the text, for example "08080" becomes "8080";
        ' non-numeric text leaves Wizard.ProxyPort unchanged.
        v = iniWindows.WertLesen("Settings", "ProxyPort", "", 1024)
        If IsNumeric(v) = True Then
            Wizard.ProxyPort = CInt(v).ToString()
        End If
        Wizard.ProxyUser = iniWindows.WertLesen("Settings", "ProxyUser", "", 1024)
        Wizard.ProxyPassword = iniWindows.WertLesen("Settings", "ProxyPassword", "", 1024)

        einlesen = False
        ' Loops while the versioned executable is found running. Each pass shows the form and asks
        ' the user to close the program; answering No ends the whole application, and Yes calls
        ' ZeitWarten before checking again.
        Do While _AppRunning.IsAppRunning("Allplan_" & Wizard.ProgrammVersion.ToString & ".exe", False, _AppRunning.eActionState.DoNothing, Wizard.Allpl_Handle)
            Visible = True
            If MsgBox("Allplan " & Wizard.ProgrammVersion.ToString & " ist gestartet!" & vbNewLine & "Bitte beenden Sie Allplan " & Wizard.ProgrammVersion.ToString() & "!" & vbNewLine + vbNewLine + "Erneut prüfen?", vbQuestion Or vbYesNo Or vbMsgBoxSetForeground, Wizard.ProgrammName) = vbNo Then End
            ZeitWarten(1.59)
        Loop
        ' A checked-out workstation only triggers a warning; the user can still continue.
        If Wizard.Allpl_WorkgroupCheckedOut = True Then
            If MsgBox("Ihr Rechner wurde aus dem Allplan Netzwerk ausgecheckt!" & vbNewLine & "Wir empfehlen diesen zur Installation wieder einzuchecken." & vbNewLine + vbNewLine + "Fortfahren?", vbQuestion Or vbYesNo Or vbMsgBoxSetForeground, Wizard.ProgrammName) = vbNo Then End
        End If

        If IO.File.Exists(Wizard.Allpl_PathPrjDat & "\Project.Dat.xml") = True Then
            Dim LckPrjNr As String = ""
            Dim AktivePrj As New List(Of String)
            ' Deleting each .lck file is used as a test. A file that still exists afterwards could
            ' not be removed, and its project counts as open. Because errors resume at the next
            ' line, a failed Delete falls straight through to the Exists check.
            For Each f As String In My.Computer.FileSystem.GetFiles(Wizard.Allpl_PathPrjDat, FileIO.SearchOption.SearchTopLevelOnly, "*.lck")
                File.Delete(f)
                If System.IO.File.Exists(f) = True Then
                    LckPrjNr = System.IO.Path.GetFileNameWithoutExtension(f).Trim()
                    ' Strips a leading "n" or "N", then CLng drops leading zeros, for example
                    ' "N0012" becomes "0012" and then "12". If CLng fails, the unconverted text is
                    ' added instead.
                    If Strings.Left(LckPrjNr, 1).ToLower = "n".ToLower Then LckPrjNr = Strings.Right(LckPrjNr, LckPrjNr.Length - 1)
                    LckPrjNr = CLng(LckPrjNr).ToString
                    AktivePrj.Add(System.IO.Path.GetFileNameWithoutExtension(LckPrjNr))
                End If
            Next
            ' Only looked up when at least one lock survived; the list in the message is built
            ' from the project index XML.
            If AktivePrj.Count > 0 Then
                Visible = True
                Dim nAktiveProjekte As String = vbNewLine
                Dim xmlAllplanProjectDat As New System.Xml.XmlDocument
                xmlAllplanProjectDat.PreserveWhitespace = False
                xmlAllplanProjectDat.Load(Wizard.Allpl_PathPrjDat & "\Project.Dat.xml")
                Dim AllplanProjectData As System.Xml.XmlNode = XML_getNode(xmlAllplanProjectDat, "AllplanProjectData")
                ' Each open number is compared as a string with the Number text of every child of
                ' AllplanProjectData. Only the first match adds a "- Name" line, and numbers with
                ' no match add nothing.
                For Each item As String In AktivePrj
                    Dim nodeList As System.Collections.IEnumerator = AllplanProjectData.GetEnumerator()
                    While (nodeList.MoveNext())
                        Dim loadedNode As System.Xml.XmlNode = CType(nodeList.Current, System.Xml.XmlNode)
                        If XML_getValueString(loadedNode, "Number", XML_Attribut.InnerText, "") = item Then
                            nAktiveProjekte &= "- " & XML_getValueString(loadedNode, "Name", XML_Attribut.InnerText, "") & vbNewLine
                            Exit While
                        End If
                    End While
                Next
                ' Answering No ends the application; Yes continues with the form shown.
                If MsgBox("Folgende Projekte sind in Allplan " & Wizard.ProgrammVersion.ToString & " in Bearbeitung:" & nAktiveProjekte & vbNewLine + vbNewLine + "Wir empfehlen alle Allplan " & Wizard.ProgrammVersion & " Versionen zu beenden." & vbNewLine & "Fortfahren?", vbQuestion Or vbYesNo Or vbMsgBoxSetForeground, Wizard.ProgrammName) = vbNo Then End
            End If
        End If
        Visible = True

    End Sub

    ''' <summary>
    ''' Starts a drag of the borderless form by its header: it stores the form location and the
    ''' cursor position in screen coordinates.
    ''' </summary>
    Private Sub FormHeader_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FormHeader.MouseDown
        On Error Resume Next
        If einlesen = True Then Exit Sub
        nKopf = True
        nStartPos = Me.Location
        nDragPos = Me.PointToScreen(New System.Drawing.Point(e.X, e.Y))
    End Sub
    Private Sub FormHeader_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FormHeader.MouseMove
        On Error Resume Next
        If einlesen = True Then Exit Sub
        If nKopf = False Then Exit Sub
        ' The form moves by the cursor's screen delta since MouseDown. For example, a start at
        ' (100,200) with the cursor going from (150,210) to (170,240) places the form at
        ' (120,230).
        Dim nPos As Point = Me.PointToScreen(New System.Drawing.Point(e.X, e.Y))
        Me.Location = New System.Drawing.Point(nStartPos.X + nPos.X - nDragPos.X, nStartPos.Y + nPos.Y - nDragPos.Y)
        ' The form turns semi-transparent while dragging, and MouseUp restores full opacity.
        If Me.Opacity <> 0.75 Then
            Me.Opacity = 0.75
        End If
    End Sub
    Private Sub FormHeader_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles FormHeader.MouseUp
        On Error Resume Next
        If einlesen = True Then Exit Sub
        If Me.Opacity <> 1 Then Me.Opacity = 1
        If nKopf = True Then nKopf = False
    End Sub
    ''' <summary>
    ''' The close picture uses its ErrorImage as the hover image and its InitialImage as the normal
    ''' image.
    ''' </summary>
    Private Sub FormClose_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles FormClose.MouseEnter
        On Error Resume Next
        If einlesen = True Then Exit Sub
        FormClose.Image = FormClose.ErrorImage
    End Sub
    Private Sub FormClose_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles FormClose.MouseLeave
        On Error Resume Next
        If einlesen = True Then Exit Sub
        FormClose.Image = FormClose.InitialImage
    End Sub
    Private Sub FormClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FormClose.Click
        On Error Resume Next
        ' Moves focus to the hidden But_Fokus before the form goes away.
        But_Fokus.Focus()
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes a plain-text report of placeholder names and their resolved values to Settings.txt in
    ''' PfadTmp, then opens it with the shell's associated program.
    ''' </summary>
    Private Sub Adr1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Adr1.Click
        On Error Resume Next
        If IO.File.Exists(PfadTmp & "\Settings.txt") = True Then IO.File.Delete(PfadTmp & "\Settings.txt")

        Dim t As String = ""
        ' Padding makes every value start in column 34. A "%Name%:" label is the name plus 3
        ' characters, padded by 30 minus the name length. "%PRG%:" is 6 characters plus 27 spaces,
        ' 33 in all.
        t &= "%ProgrammVersion%:" & New String(" "c, 30 - "ProgrammVersion".Length) & ReplaceStrings("%ProgrammVersion%", True, True) & vbNewLine & _
            "%HerstellerName%:" & New String(" "c, 30 - "HerstellerName".Length) & ReplaceStrings("%HerstellerName%", True, True) & vbNewLine & _
            "%ProduktName%:" & New String(" "c, 30 - "ProduktName".Length) & ReplaceStrings("%ProduktName%", True, True) & vbNewLine & _
            "%ProduktKurz%:" & New String(" "c, 30 - "ProduktKurz".Length) & ReplaceStrings("%ProduktKurz%", True, True) & vbNewLine & _
            "%ProgrammName%:" & New String(" "c, 30 - "ProgrammName".Length) & ReplaceStrings("%ProgrammName%", True, True) & vbNewLine & _
            "%ProgrammKurz%:" & New String(" "c, 30 - "ProgrammKurz".Length) & ReplaceStrings("%ProgrammKurz%", True, True) & vbNewLine & vbNewLine
        t &= "%ApplicationData%:" & New String(" "c, 30 - "ApplicationData".Length) & ReplaceStrings("%ApplicationData%", True, True) & vbNewLine & _
            "%CommonDesktopDirectory%:" & New String(" "c, 30 - "CommonDesktopDirectory".Length) & ReplaceStrings("%CommonDesktopDirectory%", True, True) & vbNewLine & _
            "%CommonDocuments%:" & New String(" "c, 30 - "CommonDocuments".Length) & ReplaceStrings("%CommonDocuments%", True, True) & vbNewLine & _
            "%ProgramFiles%:" & New String(" "c, 30 - "ProgramFiles".Length) & ReplaceStrings("%ProgramFiles%", True, True) & vbNewLine & _
            "%ProgramFilesX86%:" & New String(" "c, 30 - "ProgramFilesX86".Length) & ReplaceStrings("%ProgramFilesX86%", True, True) & vbNewLine & _
            "%System%:" & New String(" "c, 30 - "System".Length) & ReplaceStrings("%System%", True, True) & vbNewLine & _
            "%SystemX86%:" & New String(" "c, 30 - "SystemX86".Length) & ReplaceStrings("%SystemX86%", True, True) & vbNewLine & _
            "%Windows%:" & New String(" "c, 30 - "Windows".Length) & ReplaceStrings("%Windows%", True, True) & vbNewLine & vbNewLine
        ' Labels of the form "Name:" are only the name plus 1 character, so they are padded to 32
        ' instead of 30 to keep the same column. "Allpl_Version:" is 14 characters plus 19 spaces.
        t &= "Allpl_Version:" & New String(" "c, 32 - "Allpl_Version".Length) & Wizard.ProgrammVersion.ToString() & vbNewLine & _
            "Allpl_PathProgram:" & New String(" "c, 32 - "Allpl_PathProgram".Length) & Wizard.Allpl_PathProgram & vbNewLine & _
            "Allpl_PathProgramData:" & New String(" "c, 32 - "Allpl_PathProgramData".Length) & Wizard.Allpl_PathProgramData & vbNewLine & _
            "Allpl_PathNet:" & New String(" "c, 32 - "Allpl_PathNet".Length) & Wizard.Allpl_PathNet & vbNewLine & _
            "Allpl_PathData:" & New String(" "c, 32 - "Allpl_PathData".Length) & Wizard.Allpl_PathData & vbNewLine & _
            "Allpl_PathUser:" & New String(" "c, 32 - "Allpl_PathUser".Length) & Wizard.Allpl_PathUser & vbNewLine & _
            "Allpl_PathPrjDat:" & New String(" "c, 32 - "Allpl_PathPrjDat".Length) & Wizard.Allpl_PathPrjDat & vbNewLine & _
            "Allpl_64isBit:" & New String(" "c, 32 - "Allpl_64isBit".Length) & CStr(Wizard.Allpl_64isBit) & vbNewLine & _
            "Allpl_Admin:" & New String(" "c, 32 - "Allpl_Admin".Length) & CStr(Wizard.Allpl_Admin) & vbNewLine & _
            "Allpl_Workgroup:" & New String(" "c, 32 - "Allpl_Workgroup".Length) & CStr(Wizard.Allpl_Workgroup) & vbNewLine & _
            "Allpl_WorkgroupCheckedOut:" & New String(" "c, 32 - "Allpl_WorkgroupCheckedOut".Length) & CStr(Wizard.Allpl_WorkgroupCheckedOut) & vbNewLine & _
            "Allpl_NameMachine:" & New String(" "c, 32 - "Allpl_NameMachine".Length) & Wizard.Allpl_NameMachine & vbNewLine & _
            "Allpl_NameUser:" & New String(" "c, 32 - "Allpl_NameUser".Length) & Wizard.Allpl_NameUser & vbNewLine & _
            "%PRG%:" & New String(" "c, 30 - "PRG".Length) & ReplaceStrings("%PRG%", True, True) & vbNewLine & _
            "%HOT%:" & New String(" "c, 30 - "HOT".Length) & ReplaceStrings("%HOT%", True, True) & vbNewLine & _
            "%MENU%:" & New String(" "c, 30 - "MENU".Length) & ReplaceStrings("%MENU%", True, True) & vbNewLine & _
            "%ETC%:" & New String(" "c, 30 - "ETC".Length) & ReplaceStrings("%ETC%", True, True) & vbNewLine & _
            "%STD%:" & New String(" "c, 30 - "STD".Length) & ReplaceStrings("%STD%", True, True) & vbNewLine & _
            "%PRJ%:" & New String(" "c, 30 - "PRJ".Length) & ReplaceStrings("%PRJ%", True, True) & vbNewLine & vbNewLine
        t &= "%lgPRG%:" & New String(" "c, 30 - "lgPRG".Length) & ReplaceStrings("%lgPRG%", True, True) & vbNewLine & _
            "%lgVORL%:" & New String(" "c, 30 - "lgVORL".Length) & ReplaceStrings("%lgVORL%", True, True) & vbNewLine & _
            "%lgATTRIB%:" & New String(" "c, 30 - "lgATTRIB".Length) & ReplaceStrings("%lgATTRIB%", True, True) & vbNewLine & _
            "%lgGAEB%:" & New String(" "c, 30 - "lgGAEB".Length) & ReplaceStrings("%lgGAEB%", True, True) & vbNewLine & vbNewLine

        ' Encoding.Unicode writes UTF-16 text; any older report was deleted first, so the file
        ' holds only this run.
        IO.File.WriteAllText(PfadTmp & "\Settings.txt", t, Encoding.Unicode)
        Process.Start(PfadTmp & "\Settings.txt")
    End Sub
    Private Sub Adr11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Adr11.Click
        On Error Resume Next
        Process.Start("mailto:" & "mail@partner.example")
    End Sub
    Private Sub Adr12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Adr12.Click
        On Error Resume Next
        Process.Start("https://www.partner.example")
    End Sub
    Private Sub Adr31_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Adr31.Click
        On Error Resume Next
        Process.Start("https://www.vendor.example")
    End Sub

    Private Sub But_cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_cancel.Click
        On Error Resume Next
        But_Fokus.Focus()
        ' DoEvents lets the focus change and repaint happen before the form is disposed.
        System.Windows.Forms.Application.DoEvents()
        Me.Dispose()
        Me.Close()
    End Sub
    Private Sub But_help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_help.Click
        On Error Resume Next
        But_Fokus.Focus()
        System.Windows.Forms.Application.DoEvents()
        Process.Start(PfadTmp & "\Help.pdf")
    End Sub

    ''' <summary>
    ''' After the proxy dialog closes, whatever Wizard now holds is saved under the same ini keys
    ''' the Shown handler reads. This happens whatever the dialog result.
    ''' </summary>
    Private Sub But_Proxy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_Proxy.Click
        On Error Resume Next
        But_Fokus.Focus()
        System.Windows.Forms.Application.DoEvents()
        Using f2 As New Form_Proxy
            f2.ShowDialog(Me)
        End Using
        iniWindows.WertSchreiben("Settings", "ProxyType", Wizard.ProxyType.ToString())
        iniWindows.WertSchreiben("Settings", "ProxyHost", Wizard.ProxyHost)
        iniWindows.WertSchreiben("Settings", "ProxyPort", Wizard.ProxyPort)
        iniWindows.WertSchreiben("Settings", "ProxyUser", Wizard.ProxyUser)
        iniWindows.WertSchreiben("Settings", "ProxyPassword", Wizard.ProxyPassword)
    End Sub

    ''' <summary>
    ''' There is no lower bound here; going back is prevented only because Tabschaltung disables
    ''' But_back on tab 1.
    ''' </summary>
    Private Sub But_back_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_back.Click
        On Error Resume Next
        But_Fokus.Focus()
        System.Windows.Forms.Application.DoEvents()
        If einlesen = True Then Exit Sub
        TabNr = TabNr - 1
        Tabschaltung()
    End Sub
    Private Sub But_fore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_fore.Click
        On Error Resume Next
        But_Fokus.Focus()
        System.Windows.Forms.Application.DoEvents()
        If einlesen = True Then Exit Sub
        ' Leaving tab 2 requires LicCheck to return True; otherwise the page stays as it is.
        If TabNr = 2 Then
            If LicCheck() = False Then Exit Sub
        End If
        TabNr = TabNr + 1
        Tabschaltung()
    End Sub

    ''' <summary>
    ''' True locks the form for long operations: einlesen is set, the links and most buttons are
    ''' disabled, and a wait cursor is shown. False restores them in reverse order. Neither branch
    ''' touches But_fore or But_Proxy; Tabschaltung manages those.
    ''' </summary>
    Private Sub Sperren(ByVal nSperrenAnAus As Boolean)
        On Error Resume Next
        If nSperrenAnAus = True Then
            einlesen = True
            But_help.Enabled = False
            But_cancel.Enabled = False
            But_back.Enabled = False
            FormClose.Enabled = False
            Adr11.Enabled = False
            Adr12.Enabled = False
            Adr31.Enabled = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Adr31.Enabled = True
            Adr12.Enabled = True
            Adr11.Enabled = True
            FormClose.Enabled = True
            But_back.Enabled = True
            But_cancel.Enabled = True
            But_help.Enabled = True
            einlesen = False
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Hides all panels and resets the navigation buttons, then shows only what belongs to the
    ''' current TabNr. A value outside 1 to 6 leaves every panel hidden.
    ''' </summary>
    Private Sub Tabschaltung()
        On Error Resume Next
        a1_Pan.Visible = False
        a2_Pan.Visible = False
        a3_Pan.Visible = False
        a3_Pan.Visible = False
        a4_Pan.Visible = False
        a5_Pan.Visible = False
        a6_Pan.Visible = False
        But_cancel.Enabled = True
        But_back.Enabled = True
        But_fore.Enabled = True
        But_Proxy.Visible = False
        But_Fokus.Focus()
        If TabNr = 1 Then
            But_back.Enabled = False
            a1_Pan.Visible = True
        ElseIf TabNr = 2 Then
            But_Proxy.Visible = True
            ' On tab 2, Next is enabled only while the a2_LicTrue box is checked.
            But_fore.Enabled = a2_LicTrue.Checked
            a2_Pan.Visible = True
        ElseIf TabNr = 3 Then
            ' On tab 3, CheckLic runs first so that Wizard.LicOK is current when it decides
            ' whether Next is enabled.
            CheckLic()
            But_fore.Enabled = Wizard.LicOK
            a3_Pan.Visible = True
        ElseIf TabNr = 4 Then
            ' Tab 4 shows no panel here and calls Pakete with Next disabled.
            But_fore.Enabled = False
            Pakete()
        ElseIf TabNr = 5 Then
            ' From tab 5 on, Next stays disabled and the cancel button's caption changes to
            ' "Abbruch" and then to "Ende" on tab 6.
            But_cancel.Text = "Abbruch"
            But_fore.Enabled = False
            A5_Kopieren.Visible = True
            A5_Stoppen.Visible = False
            a5_Pan.Visible = True
        ElseIf TabNr = 6 Then
            But_fore.Enabled = False
            But_cancel.Text = "Ende"
            But_Fokus.Focus()
            a6_Pan.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Maps nFile into the nRootPfad tree and returns five strings: index 0 is "ok" on success, 1
    ''' the file name, 2 the target folder, 3 the relative path and 4 the full target path. For
    ''' nFile "C:\Src\a\b\x.txt", nPfadVorne "C:\Src" and root "D:\Dst\", the results are "x.txt",
    ''' "D:\Dst\a\b", "a\b\x.txt" and "D:\Dst\a\b\x.txt".
    ''' </summary>
    Public Function ReplacePath(ByVal nFile As String, ByVal nPfadVorne As String, ByVal nRootPfad As String, Optional ByRef createFolder As Boolean = False) As Array
        Dim nArray(4) As String
        ReplacePath = nArray
        Try
            ' Up to three trailing backslashes are removed from the root, so the joins below
            ' insert exactly one.
            If Strings.Right(nRootPfad, 1) = "\" Then nRootPfad = Strings.Left(nRootPfad, Len(nRootPfad) - 1)
            If Strings.Right(nRootPfad, 1) = "\" Then nRootPfad = Strings.Left(nRootPfad, Len(nRootPfad) - 1)
            If Strings.Right(nRootPfad, 1) = "\" Then nRootPfad = Strings.Left(nRootPfad, Len(nRootPfad) - 1)
            If nPfadVorne <> "" Then
                If Not Strings.Right(nPfadVorne, 1) = "\" Then nPfadVorne = nPfadVorne & "\"
                ' The prefix comparison ignores case, and the prefix is removed only when nFile
                ' starts with it.
                If LCase(Strings.Left(nFile, Len(nPfadVorne))) = LCase(nPfadVorne) Then nFile = Strings.Right(nFile, Len(nFile) - Len(nPfadVorne))
            End If

            Dim s() As String = Strings.Split(nFile, "\", -1, CompareMethod.Text)
            nArray(1) = s(UBound(s))
            nArray(2) = nRootPfad
            nArray(3) = ""
            nArray(4) = ""
            ' All segments except the last are folders; they extend both the absolute target
            ' folder and the relative path.
            If UBound(s) > 0 Then
                For i As Integer = 0 To UBound(s) - 1
                    nArray(2) &= "\" & s(i)
                    If nArray(3) = "" Then
                        nArray(3) = s(i)
                    Else
                        nArray(3) &= "\" & s(i)
                    End If
                Next
            End If
            If nArray(3) = "" Then
                nArray(3) = s(UBound(s))
            Else
                nArray(3) &= "\" & s(UBound(s))
            End If
            ' With createFolder set, DirCreate is tried with CreateDirectory first and then with
            ' the step-by-step method. If both fail, index 0 stays Nothing.
            If createFolder = True Then
                If DirCreate(nArray(2), True) = True Then
                    nArray(0) = "ok"
                ElseIf DirCreate(nArray(2), False) = True Then
                    nArray(0) = "ok"
                End If
            Else
                nArray(0) = "ok"
            End If
        Catch ex As Exception

        End Try
        ' This runs after the Try, so index 4 is built even when an exception left index 0 unset.
        nArray(4) = nArray(2) & "\" & nArray(1)
        Return nArray
    End Function

    ''' <summary>
    ''' Returns True only if the folder exists afterwards, whether it was already there or just
    ''' created. Exceptions are swallowed and give False.
    ''' </summary>
    Public Function DirCreate(ByVal nFolder As String, Optional ByVal NewMethod As Boolean = True) As Boolean
        'Erzeugt die Verzeichnisse 
        Dim cnt As Integer
        Dim MyPath As String
        MyPath = nFolder
        DirCreate = False

        Try
            If Strings.Right(MyPath, 1) = "\" Then MyPath = Strings.Left(MyPath, Len(MyPath) - 1)
            If Strings.Right(MyPath, 1) = "\" Then MyPath = Strings.Left(MyPath, Len(MyPath) - 1)
            If Strings.Right(MyPath, 1) = "\" Then MyPath = Strings.Left(MyPath, Len(MyPath) - 1)
            If Directory.Exists(MyPath) Then
                DirCreate = True
            Else
                If NewMethod = True Then
                    Directory.CreateDirectory(MyPath)
                Else
                    ' The fallback creates each ancestor separately. Starting at character 4 skips
                    ' a drive root such as "C:\". For "C:\A\B", position 5 creates "C:\A", and the
                    ' last character creates "C:\A\B".
                    For cnt = 4 To Len(MyPath)
                        If Mid(MyPath, cnt, 1) = "\" Then
                            If Not Directory.Exists(Strings.Left(MyPath, cnt - 1)) Then Directory.CreateDirectory(Strings.Left(MyPath, cnt - 1))
                        ElseIf cnt = Len(MyPath) Then
                            If Not Directory.Exists(MyPath) Then Directory.CreateDirectory(MyPath)
                        End If
                    Next
                End If
                If Directory.Exists(MyPath) Then DirCreate = True
            End If
        Catch ex As Exception
        End Try

    End Function

End Class
