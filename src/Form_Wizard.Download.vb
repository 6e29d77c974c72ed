' Fetches a package list over SFTP, shows one list row per downloadable package, lets the user
' pick packages and downloads the picked archives into PfadTmp. PaketeEinlesen builds the grouped
' rows and embeds a PictureBox in column 0 of each row. That icon's Tag ("lic_of", "pas_of",
' "akt_of", "akt_on") is the shared selection state: a4_MouseClick flips it and SummeBerechnen
' turns it into a byte total and cell colours. a4_Download_Click downloads exactly the rows whose
' size cell SummeBerechnen coloured Specialcolor. a4_Download.Tag switches between "go" and
' "cancel", and But_Fokus.Tag passes a cancel request into the running transfer.
Partial Public Class Form_Wizard
    Inherits System.Windows.Forms.Form

#Region "Funktionen"
#Region "Paket Download"
    ''' <summary>
    ''' Returns -1 when web.ini is not present after the SFTP steps or when its Setup/Min value is
    ''' above the number in Adr21.Tag. Otherwise it returns the number of package rows added to
    ''' a4_LV.
    ''' </summary>
    Private Function PaketeEinlesen() As Integer
        ' Any statement that raises an error is skipped and execution goes on with the next one,
        ' so a bad entry or failed call does not end the function.
        On Error Resume Next
        Dim updateLaden As Boolean = False
        PaketeEinlesen = -1
        Dim i As Integer
        Dim Icon As PictureBox
        Dim web As INIunicode
        Dim ProgList As INIunicode
        Dim sName As String = ""
        Dim istV As String = ""
        Dim reqV As Double = 0
        Dim reqV_str As String = ""
        Dim ReqLIC As String = ""
        Dim ReqLG As Boolean = False
        Dim ReqGAEB As Boolean = False
        Dim istVDouble As Double = 0.0
        ' Holds the headers of the 30 possible top-level sections, whose keys are i*100 written
        ' with four digits, e.g. i = 3 gives section "0300"; an empty entry means no group.
        Dim p(29) As String
        Dim lvitem As System.Windows.Forms.ListViewItem
        Dim lvsub As System.Windows.Forms.ListViewItem.ListViewSubItem
        Dim grp As ListViewGroup
        Dim idx As Integer
        Dim GroesseMB As Double
        Dim GroesseBytes As Integer

        'FTP Download web.ini
        ' Each step (unlock, connect, download) runs only if the previous one returned True.
        updateLaden = sFTPServer.sFTPunlock("")
        If updateLaden = True Then
            updateLaden = False
            updateLaden = sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, sFTPpwd, _
                                                       ProxyType, ProxyHost, ProxyPort, ProxyUser, _
                                                       ProxyPassword, "")
        End If
        If updateLaden = True Then
            updateLaden = False
            updateLaden = sFTPServer.sFTPdownload(sFTPdir() & "web.ini", _
                                        PfadTmp & "\web.ini", _
                                        Specialcolor, Nothing, Nothing, Nothing, "")
        End If
        If System.IO.File.Exists(PfadTmp & "\web.ini") = False Then
            sFTPServer.sFTPdisconnect("")
            MsgBox("Paketdefinition konnte nicht vom Server kopiert werden!", MsgBoxStyle.Information, _
                    ProgrammName)
            PaketeEinlesen = -1
            Exit Function
        End If
        Dim Min As Double = NumericToDouble(INIunicodeDirect.DirectRead(PfadTmp & "\web.ini", "Setup", "Min", "", 1024))
        If Min > CDbl(Adr21.Tag) Then
            sFTPServer.sFTPdisconnect("")
            MsgBox("Pakete sind für dieses Setup nicht zulässig!" & vbCrLf & "Bitte verwenden Sie ein Setup mit der Versionsnummer >= " _
                                    & ToPointVersion(Min), MsgBoxStyle.Information, ProgrammName)
            PaketeEinlesen = -1
            Exit Function
        End If
        web = New INIunicode(PfadTmp & "\web.ini")
        ' Created without a file; its Pfad is set for each group before the installed versions are
        ' read.
        ProgList = New INIunicode(String.Empty)

        istV = ""
        sName = ""
        reqV_str = ""
        reqV = 0
        ReqLIC = ""
        ReqLG = False
        ReqGAEB = False
        istVDouble = 0.0
        For i = 0 To 29
            sName = web.WertLesen(Format(i * 100, "0000"), "Name", "", 1024).Trim
            If sName <> "" Then
                p(i) = sName
            Else
                p(i) = ""
            End If
        Next
        Info.Text = "Paketversionen ermitteln ..."
        Info.Refresh()
        PaketeEinlesen = 0
        With a4_LV
            .SuspendLayout()
            For l1 As Integer = 0 To 29
                If p(l1) <> "" Then
                    Info.Text = "Paketversion " & p(l1) & " ..."
                    Info.Refresh()
                    grp = New ListViewGroup("", HorizontalAlignment.Left)
                    grp.Name = "grp" & l1
                    grp.Header = p(l1)
                    grp.Tag = CStr(l1)
                    .Groups.Add(grp)
                    ' Groups 0 to 19 read installed versions from the ProgramData ETC file, and
                    ' groups 20 to 29 read them from the network STD file. Both files are named
                    ' ProduktName.ProgrammVersion.
                    If l1 <= 19 Then
                        ProgList.Pfad = Allpl_PathProgramData & "\ETC\" & ProduktName & "." & ProgrammVersion.ToString
                    Else
                        ProgList.Pfad = Allpl_PathNet & "\STD\" & ProduktName & "." & ProgrammVersion.ToString
                    End If
                    ' Packages of a group use keys l1*100+l2, e.g. group 3, package 7 gives "0307"
                    ' and archive "web0307.zip"; each group has at most 99 packages.
                    For l2 As Integer = 1 To 99
                        sName = web.WertLesen(Format((l1 * 100) + l2, "0000"), "Name", "", 1024).Trim
                        If sName <> "" Then
                            reqV_str = web.WertLesen(Format((l1 * 100) + l2, "0000"), "Version", "", 1024).Trim
                            reqV = NumericToDouble(reqV_str)
                            ReqLIC = web.WertLesen(Format((l1 * 100) + l2, "0000"), "License", "", 1024).Trim
                            ' The padding lets every code in the comma list be matched as
                            ' ","&code&",", including the first and last. For example, "A,B"
                            ' becomes ",,,A,B,,,", which contains both ",A," and ",B,".
                            ReqLIC = ",,," & ReqLIC & ",,,"
                            If web.WertLesen(Format((l1 * 100) + l2, "0000"), "LG", "", 1024).Trim.ToLower = "check" Then
                                ReqLG = True
                            Else
                                ReqLG = False
                            End If
                            If web.WertLesen(Format((l1 * 100) + l2, "0000"), "GAEB", "", 1024).Trim.ToLower = "check" Then
                                ReqGAEB = True
                            Else
                                ReqGAEB = False
                            End If
                            istV = ProgList.WertLesen(Format((l1 * 100) + l2, "0000"), "Version", "", 1024).Trim
                            istVDouble = NumericToDouble(istV)
                            ' A row is added only when sFTPsize returns a value above -1. A
                            ' package listed in web.ini without such an archive size gets no row.
                            GroesseBytes = sFTPServer.sFTPsize(sFTPdir() & "web" & Format((l1 * 100) + l2, "0000") & ".zip", "")
                            If GroesseBytes > -1 Then
                                lvitem = New ListViewItem
                                With lvitem
                                    .Name = "item" & Format((l1 * 100) + l2, "0000")
                                    .UseItemStyleForSubItems = False
                                    .Group = grp
                                    .Tag = "web" & Format((l1 * 100) + l2, "0000") & ".zip"
                                    idx = 0
                                    ' The item's own text stays empty because the icon covers
                                    ' column 0. Subitems 1 to 6 hold the name, installed version,
                                    ' requested version, two empty cells and the size, so
                                    ' SubItems(6) is the size cell used later.
                                    lvsub = .SubItems.Add(.Name & "." & idx + 1)
                                    lvsub.Text = sName
                                    lvsub = .SubItems.Add(.Name & "." & idx + 2)
                                    ' An installed version of 0 (no entry found) is shown as "---"
                                    ' with Tag "0".
                                    If istVDouble = 0.0 Then
                                        lvsub.Text = "---"
                                        lvsub.Tag = "0" ' Not Installed
                                        lvsub.ForeColor = Color.Silver
                                    Else
                                        lvsub.Text = ToPointVersion(istVDouble)
                                        lvsub.Tag = istVDouble ' Installed
                                        lvsub.ForeColor = Color.Silver
                                    End If
                                    lvsub = .SubItems.Add(.Name & "." & idx + 3)
                                    lvsub.Text = ToPointVersion(reqV)
                                    lvsub.Tag = reqV ' Requested
                                    lvsub.ForeColor = Color.Black
                                    lvsub = .SubItems.Add(.Name & "." & idx + 4)
                                    lvsub.Text = ""
                                    lvsub.Tag = ""
                                    lvsub = .SubItems.Add(.Name & "." & idx + 5)
                                    lvsub.Text = ""
                                    lvsub.Tag = ""
                                    lvsub = .SubItems.Add(.Name & "." & idx + 6) ' Groesse in MB
                                    ' For example, 524288 bytes gives 0.5, shown as "0.50 MB".
                                    ' 1000 bytes gives about 0.00095, which is raised to 0.01 so
                                    ' no package shows as 0.00 MB.
                                    GroesseMB = GroesseBytes / 1024.0 / 1024.0
                                    If GroesseMB < 0.01 Then
                                        GroesseMB = 0.01
                                    End If
                                    lvsub.Text = Format(GroesseMB, "#,##0.00") & " MB"
                                    lvsub.Tag = GroesseBytes
                                    lvsub.ForeColor = Color.Silver
                                End With
                                .Items.Add(lvitem)
                                PaketeEinlesen += 1
                                Icon = New PictureBox
                                ' The checks run in priority order. A missing license code gives
                                ' "lic_of", and a required LG or GAEB feature that is absent gives
                                ' "pas_of". A package that is not installed, or is installed at or
                                ' above the requested version, gives "akt_of" (unselected). Only
                                ' an older installed version, e.g. installed 2.1 against requested
                                ' 2.3, starts as "akt_on".
                                If InStr(ReqLIC, "," & LicInfo(0).Trim & ",", CompareMethod.Text) = 0 Then
                                    Icon.Image = My.Resources.Res_Icons.adm_of
                                    Icon.Tag = "lic_of"
                                ElseIf ReqLG = True AndAlso LG_PRG = "" Then
                                    Icon.Image = My.Resources.Res_Icons.pas_of
                                    Icon.Tag = "pas_of"
                                ElseIf ReqGAEB = True AndAlso LG_GAEB = "" Then
                                    Icon.Image = My.Resources.Res_Icons.pas_of
                                    Icon.Tag = "pas_of"
                                ElseIf (istVDouble = 0.0 OrElse istVDouble >= reqV) Then
                                    Icon.Image = My.Resources.Res_Icons.akt_of
                                    Icon.Tag = "akt_of"
                                Else
                                    Icon.Image = My.Resources.Res_Icons.akt_on
                                    Icon.Tag = "akt_on"
                                End If
                                AddHandler Icon.MouseClick, AddressOf a4_MouseClick
                                ' The icon goes into column 0 of the row just added.
                                ' SummeBerechnen later finds it again by column 0 and row index.
                                .AddEmbeddedControl(Icon, 0, .Items.Count - 1)
                            End If
                        End If
                    Next
                End If
            Next
            .ResumeLayout()
        End With
        'FTP Disconnect 
        sFTPServer.sFTPdisconnect("")
    End Function
    ''' <summary>
    ''' Rows whose icon is "akt_on" count as selected. If a selected row's archive already exists in
    ''' PfadTmp, its size cell turns green and is not counted. Otherwise the archive's byte size is
    ''' added to the total and the cell gets Specialcolor, which marks it for a4_Download_Click.
    ''' Unselected rows go back to Silver.
    ''' </summary>
    Public Sub SummeBerechnen()
        On Error Resume Next
        Dim Summe As Long = 0
        Dim icon As PictureBox
        Dim dl_web As Boolean
        dl_web = False
        ' Puts the download button back into start mode before totals are shown.
        a4_Download.Tag = "go"
        With a4_LV
            For a2 As Integer = 0 To .Items.Count - 1
                .Items(a2).SubItems(6).ForeColor = Color.Silver
                icon = a4_LV.GetEmbeddedControl(0, a2)
                If icon Is Nothing = False Then
                    If icon.Tag.ToString.ToLower = "akt_on".ToLower Then
                        dl_web = True
                        If System.IO.File.Exists(PfadTmp & "\" & .Items(a2).Tag.ToString) = True Then
                            .Items(a2).SubItems(6).ForeColor = Color.Green
                        Else
                            ' The size Tag holds the Integer byte count from PaketeEinlesen; a
                            ' non-numeric Tag adds nothing.
                            If IsNumeric(.Items(a2).SubItems(6).Tag.ToString) Then
                                Summe = Summe + CLng(.Items(a2).SubItems(6).Tag.ToString)
                            End If
                            .Items(a2).SubItems(6).ForeColor = Specialcolor
                        End If
                    End If
                End If
            Next
        End With
        ' While anything is left to fetch, But_fore stays disabled. With nothing left, But_fore is
        ' enabled only if at least one package is selected. For example, two selected packages
        ' that are both already downloaded give Summe 0 and dl_web True, so But_fore is enabled.
        If Summe > 0 Then
            a4_Download.Text = "Download starten ..."
            a4_Download.Visible = True
            a4_Summe.Visible = True
            Dim pg As Double = Summe / 1024.0 / 1024.0
            If pg < 0.01 Then
                pg = 0.01
            End If
            a4_Summe.Text = Format(pg, "#,##0.00") & " MB"
            ' The byte total is read back as the maximum of the overall progress bar.
            a4_Summe.Tag = Summe
            But_fore.Enabled = False
        Else
            a4_Download.Visible = False
            a4_Summe.Visible = False
            But_fore.Enabled = dl_web
        End If
    End Sub
    ''' <summary>
    ''' Clicks are ignored during a download ("cancel") and while einlesen is True. Icons marked
    ''' "lic_of" or "pas_of" cannot be toggled.
    ''' </summary>
    Private Sub a4_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error Resume Next
        Dim PB As PictureBox
        If a4_Download.Tag = "cancel" Then
            Exit Sub
        End If
        If einlesen = True Then
            Exit Sub
        End If
        PB = CType(sender, PictureBox)
        If PB.Tag.ToString.ToLower = "lic_of".ToLower Then Exit Sub
        If PB.Tag.ToString.ToLower = "pas_of".ToLower Then Exit Sub
        If PB.Tag.ToString.ToLower = "akt_on".ToLower Then
            PB.Image = My.Resources.Res_Icons.akt_of
            PB.Tag = "akt_of"
        Else
            PB.Image = My.Resources.Res_Icons.akt_on
            PB.Tag = "akt_on"
        End If
        SummeBerechnen()
    End Sub
    ''' <summary>
    ''' The button has two roles chosen by its Tag. With "go" it connects and downloads the marked
    ''' rows; with "cancel" it only signals the running download to stop.
    ''' </summary>
    Private Sub a4_Download_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles a4_Download.Click
        On Error Resume Next
        Dim updateLaden As Boolean = False
        Dim logfile As String = PfadTmp & "\FTPlog.txt"
        But_Fokus.Focus()
        Sperren(True)
        If a4_Download.Tag = "go" Then
            updateLaden = sFTPServer.sFTPunlock("")
            If updateLaden = True Then
                updateLaden = False
                updateLaden = sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, sFTPpwd, _
                                                           ProxyType, ProxyHost, ProxyPort, ProxyUser, _
                                                           ProxyPassword, logfile)
            End If
            If updateLaden = True Then
                a4_Download.Text = "Download abbrechen"
                a4_Download.Tag = "cancel"
                ' The overall bar spans the total bytes of all marked rows. It stays hidden until
                ' the first row's bar exists, so it can take that bar's height.
                A4_PBgesamt.Reset()
                A4_PBgesamt.maximumValue = CSng(a4_Summe.Tag)
                A4_PBgesamt.Tag = 0 ' bereits geladene Pakete
                A4_PBgesamt.AddValue(0)
                A4_PBgesamt.Visible = False
                A4_PBgesamt.BringToFront()
                Application.DoEvents()
                ' The margin scales inversely with the font factor, e.g. Schriftgroesse 1.25 gives
                ' 2 / 1.25 = 1.6.
                If Schriftgroesse <> 1 Then
                    a4_PBrow.drawMarginRectangle = 2 / Schriftgroesse
                End If
                With a4_LV
                    For i1 As Integer = 0 To .Items.Count - 1
                        ' Only rows left in Specialcolor by SummeBerechnen are fetched, so
                        ' archives already in PfadTmp (green) are skipped.
                        If .Items(i1).SubItems(6).ForeColor = Specialcolor Then
                            .Items(i1).EnsureVisible()
                            a4_PBrow.Reset()
                            ' The row bar's maximum is the archive's byte size stored in the size
                            ' cell Tag.
                            a4_PBrow.maximumValue = CSng(.Items(i1).SubItems(6).Tag)
                            a4_PBrow.AddValue(0)
                            ' The row bar covers the size cell while it loads and is removed again
                            ' after the transfer returns.
                            .AddEmbeddedControl(a4_PBrow, 6, i1)
                            .Refresh()
                            a4_PBrow.AddValue(0)
                            a4_PBrow.Refresh()
                            If A4_PBgesamt.Visible = False Then
                                A4_PBgesamt.Height = a4_PBrow.Height
                                ' Centres the bar on the download button, e.g. a button height of
                                ' 30 and a bar height of 20 put the bar 5 pixels below the
                                ' button's top.
                                A4_PBgesamt.Top = a4_Download.Top + CInt((a4_Download.Height - A4_PBgesamt.Height) / 2)
                                A4_PBgesamt.Visible = True
                                A4_PBgesamt.BringToFront()
                                Application.DoEvents()
                            End If
                            ' The tag is reset to "go" before each file, so only a cancel given
                            ' during this file's transfer is seen in the check after it.
                            But_Fokus.Tag = "go"
                            updateLaden = sFTPServer.sFTPdownload(sFTPdir() & .Items(i1).Tag.ToString, _
                                                        PfadTmp & "\" & .Items(i1).Tag.ToString, _
                                                        Specialcolor, a4_PBrow, A4_PBgesamt, But_Fokus, logfile)
                            .RemoveEmbeddedControl(.GetEmbeddedControl(6, i1))
                            ' On cancel the partly written archive is removed and the loop ends.
                            ' The SFTP disconnect and the closing steps below still run.
                            If But_Fokus.Tag = "cancel" Then
                                If System.IO.File.Exists(PfadTmp & "\" & .Items(i1).Tag.ToString) = True Then
                                    System.IO.File.Delete(PfadTmp & "\" & .Items(i1).Tag.ToString)
                                End If
                                SummeBerechnen()
                                Sperren(False)
                                Exit For
                            ElseIf updateLaden = False Then
                                ' The same holds for a download that broke off; the next file is tried.
                                If System.IO.File.Exists(PfadTmp & "\" & .Items(i1).Tag.ToString) Then System.IO.File.Delete(PfadTmp & "\" & .Items(i1).Tag.ToString)
                            Else
                                ' Green marks a finished archive; SummeBerechnen below also finds
                                ' the file and keeps the row green.
                                .Items(i1).SubItems(6).ForeColor = Color.Green
                                .Refresh()
                            End If
                        End If
                    Next
                End With
            End If
            'FTP Disconnect 
            sFTPServer.sFTPdisconnect(logfile)
        Else
            ' The running download ends, tidies up and unlocks the form itself.
            But_Fokus.Tag = "cancel"
            Exit Sub
        End If
        A4_PBgesamt.Visible = False
        ' Scrolls back to the top of the list; on an empty list the error is skipped.
        a4_LV.Items(0).EnsureVisible()
        ' Recounting leaves failed rows in Specialcolor with their sizes in the total, so pressing
        ' the button again retries only those rows.
        SummeBerechnen()
        Sperren(False)
    End Sub

#End Region
#End Region

End Class
