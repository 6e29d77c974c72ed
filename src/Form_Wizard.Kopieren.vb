Partial Public Class Form_Wizard
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------------------------------
    Private Sub A5_Kopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles A5_Kopieren.Click
        ' On Error Resume Next makes any failing statement be skipped while the routine carries
        ' on. The copy step further down therefore uses Err.Clear and Err.Number to find out
        ' whether File.Copy failed.
        On Error Resume Next

        But_Fokus.Focus()
        ' Sperren is called with True here and with False on both exit paths at the end. Focus
        ' goes to But_Fokus first.
        Sperren(True)
        ' Both progress bars start at zero with a maximum of 100. The main bar's maximum is
        ' replaced by the archive count once the first pass has counted the rows.
        a5_Main.Reset()
        a5_Main.AddValue(0.0F)
        a5_Main.maximumValue = 100.0F
        a5_Main.colorAverage = Specialcolor
        a5_Main.colorValue = Specialcolor

        a5_Sub.Reset()
        a5_Sub.AddValue(0.0F)
        a5_Sub.maximumValue = 100.0F
        a5_Sub.colorAverage = Specialcolor
        a5_Sub.colorValue = Specialcolor

        ' The copy button is swapped for the stop button. StopKopieren is cleared so that a stop
        ' from an earlier run does not end this one. DoEvents repaints the form before the long
        ' loop starts.
        A5_Kopieren.Visible = False
        A5_Stoppen.Visible = True

        StopKopieren = False

        Application.DoEvents()

        Dim Check As String
        Dim ReturnValue As Int64
        Dim Attr As System.IO.FileAttributes
        Dim Returnvalue2 As System.Array
        Dim NewPath As String
        Dim NewPath2 As System.Array
        Dim newValue As String
        Dim i As Integer
        Dim Archiv As String
        Dim ArchivName As String
        Dim GrNr As String
        Dim UNr As String
        Dim PH As String()
        Dim ZahlListe As Integer
        Dim ZIPPfad As String
        Dim NewZIPPfad As String
        Dim StringsPS As String()
        Dim NewlcPS As System.Text.UnicodeEncoding
        Dim lcPS As String
        Dim PS_File As String
        Dim PS_File_Out As String
        Dim NewPS As String
        Dim writeStream2 As System.IO.StreamWriter
        Dim writeStream As System.IO.StreamWriter
        Dim Eintrag As PictureBox
        Dim Zeile As Integer
        Dim Eintrag2 As PictureBox
        Dim Zeile2 As Integer

        Dim iniW4 As INIunicode
        ' w4 reads values from web.ini in PfadTmp. iniW4 starts with an empty path; its Pfad is
        ' set for each archive before anything is written to it.
        Dim w4 As New INIunicode(PfadTmp & "\web.ini")

        iniW4 = New INIunicode("")

        Dim Anzahl As Integer = 0

        ' The first pass counts the rows whose embedded control in column 0 has the tag "akt_on"
        ' and whose archive, named by the item Tag, exists in PfadTmp. It uses the same test as
        ' the second pass, so the main bar ends full. Example: 5 rows, 3 marked, 1 archive missing
        ' gives a maximum of 2.
        With a4_LV
            For Zeile = 0 To .Items.Count - 1
                Eintrag = a4_LV.GetEmbeddedControl(0, Zeile)
                If Eintrag IsNot Nothing Then
                    If Eintrag.Tag.ToString.ToLower = "akt_on".ToLower AndAlso _
                        System.IO.File.Exists(PfadTmp & "\" & .Items(Zeile).Tag.ToString) Then
                        Anzahl += 1
                    End If
                End If
            Next
        End With

        a5_Main.maximumValue = Anzahl
        ' a5_Main.Tag holds the number of archives started so far. It is raised through CSng for
        ' each archive.
        a5_Main.Tag = 0

        ' Check is set once per run and handed to AllplanCheck for every folder entry. It is never
        ' reset between archives.
        Check = vbCrLf

        With a4_LV
            For Zeile2 = 0 To .Items.Count - 1
                ' StopKopieren is tested before each archive and after the Del.txt, extraction and
                ' Hide.txt phases. A stop in between skips the remaining phases of the current
                ' archive, including its INI entries.
                If StopKopieren Then Exit For
                Eintrag2 = a4_LV.GetEmbeddedControl(0, Zeile2)
                If Eintrag2 IsNot Nothing Then
                    If Eintrag2.Tag.ToString.ToLower = "akt_on".ToLower AndAlso _
                        System.IO.File.Exists(PfadTmp & "\" & .Items(Zeile2).Tag.ToString) Then

                        A5_MainLabel.Text = a4_LV.Items(Zeile2).Group.Header & " | " & a4_LV.Items(Zeile2).SubItems(1).Text
                        A5_MainLabel.Refresh()

                        a5_Main.Tag = CSng(a5_Main.Tag) + 1
                        a5_Main.AddValue(a5_Main.Tag)

                        a5_Main.Refresh()

                        A5_SubLabel.Text = ""
                        A5_SubLabel.Refresh()
                        ' The sub bar restarts for each archive. Its maximum is set to the entry
                        ' count once the archive's file list is known.
                        a5_Sub.Reset()
                        a5_Sub.Tag = 0
                        a5_Sub.maximumValue = 100.0F
                        a5_Sub.AddValue(a5_Sub.Tag)
                        a5_Sub.Refresh()

                        Application.DoEvents()

                        ' Archiv, the item Name, labels rows in the error list and supplies GrNr
                        ' from characters 5–6 and UNr from characters 7–8 (Mid is 1-based).
                        ' Example: "abcd1203" gives GrNr "12" and UNr "03".
                        Archiv = .Items(Zeile2).Name
                        ArchivName = PfadTmp & "\" & .Items(Zeile2).Tag.ToString
                        GrNr = Mid(Archiv, 5, 2)
                        UNr = Mid(Archiv, 7, 2)

                        ' A negative ZipCheck result shows a message and calls beenden.
                        If ZipServer.ZipCheck(ArchivName, "", PfadTmp) < 0 Then
                            MsgBox("Archiv konnte nicht entpackt werden!", MsgBoxStyle.MsgBoxSetForeground + MsgBoxStyle.Information, "Information")
                            beenden()
                        End If
                        ' Any Del.txt left over from the previous archive is deleted first, so it
                        ' cannot be processed again. A negative extract result is reported as an
                        ' error, zero means the archive has no Del.txt, and a positive result is
                        ' treated as an extracted file.
                        If System.IO.File.Exists(PfadTmp & "\Del.txt") Then
                            System.IO.File.Delete(PfadTmp & "\Del.txt")
                        End If
                        ReturnValue = ZipServer.ZipExtractFile(ArchivName, "", PfadTmp & "\Del.txt".ToLower, "Del.txt".ToLower)

                        If ReturnValue < 0 Then
                            'Fehler beim entpacken des Archiv der Lizenz
                            FehlerAnzeigen(Archiv, "Del.txt", "errorZIP")
                        ElseIf ReturnValue = 0 Then
                            'Datei nicht vorhanden
                        Else
                            'Del.txt liegt vor
                            Dim FO As New FileOperationAPIWrapper
                            ' Del.txt is read in the system default ANSI encoding and split on
                            ' CRLF. Each line goes through ListenPfad, and only paths that stay
                            ' inside their own placeholder folder are moved to the recycle bin,
                            ' whether file or directory.
                            Dim File_Content As String = System.IO.File.ReadAllText(PfadTmp & "\Del.txt", System.Text.Encoding.Default)

                            Dim String_Content() As String
                            String_Content = Split(File_Content, vbCrLf, -1, CompareMethod.Text)

                            For i = 0 To UBound(String_Content)
                                Dim Content As String = ListenPfad(String_Content(i))
                                If Content <> "" Then
                                    If System.IO.File.Exists(Content) Then
                                        FO.MoveToRecycleBin(Content)
                                        Debug.Print(Content & ": " & System.IO.File.Exists(Content).ToString)
                                    ElseIf System.IO.Directory.Exists(Content) Then
                                        FO.MoveToRecycleBin(Content)
                                        Debug.Print(Content & ": " & System.IO.Directory.Exists(Content).ToString)
                                    End If
                                End If
                            Next
                        End If
                        If StopKopieren Then Exit For

                        ' The archive's entry names set the sub bar's maximum, one step per entry.
                        Returnvalue2 = ZipServer.ZipGetFiles(ArchivName, "")

                        If Returnvalue2.Length > 0 Then
                            a5_Sub.maximumValue = Returnvalue2.Length

                            Application.DoEvents()
                            For ZahlListe = 0 To UBound(Returnvalue2)
                                If StopKopieren Then Exit For
                                ' newValue keeps the entry name exactly as stored in the archive
                                ' for extraction. NewPath uses backslashes for mapping to local
                                ' folders.
                                newValue = Returnvalue2(ZahlListe).ToString
                                NewPath = Returnvalue2(ZahlListe).ToString.Replace("/", "\")
                                ZIPPfad = ""
                                NewZIPPfad = ""
                                a5_Sub.Tag = CSng(a5_Sub.Tag) + 1
                                a5_Sub.AddValue(a5_Sub.Tag)
                                a5_Sub.Refresh()

                                ' A5_SubLabel.Tag supplies the prefix text; after a completed run
                                ' it is "Kopiere". The combined text is shortened to the label
                                ' width.
                                A5_SubLabel.Text = PathShorten(A5_SubLabel.Tag.ToString & ": " & NewPath, A5_SubLabel.Width, A5_SubLabel.Font, LabelSize, 20)
                                A5_SubLabel.Refresh()

                                Application.DoEvents()
                                ' Only entries with a folder part are handled; entries at the
                                ' archive root are ignored. The first segment is a placeholder
                                ' name wrapped in % and resolved by ReplaceStrings.
                                If InStr(NewPath, "\", CompareMethod.Text) > 0 Then
                                    'Pfadangaben werden PfadTmp nach replaced
                                    PH = Split(NewPath, "\", -1, CompareMethod.Text)

                                    ZIPPfad = PH(0)
                                    NewZIPPfad = ReplaceStrings("%" & ZIPPfad & "%", False, True)

                                    ' An unchanged result means the placeholder could not be
                                    ' resolved, so the entry is skipped. This test comes first, so
                                    ' std\bim00000.* and std\ps000000.* entries are only
                                    ' redirected to PfadTmp when their own first segment resolves.
                                    ' project1.dat and project1.uuid are always skipped.
                                    If NewZIPPfad = "%" & ZIPPfad & "%" Then
                                        'Platzhalter konnte nicht aufgelöst werden
                                        NewZIPPfad = ""
                                    ElseIf Strings.Right(NewPath, "project1.dat".Length).ToLower = "project1.dat".ToLower OrElse _
                                        Strings.Right(NewPath, "project1.uuid".Length).ToLower = "project1.uuid".ToLower Then
                                        NewZIPPfad = ""
                                    ElseIf Strings.Left(NewPath, "std\bim00000.".Length).ToLower = "std\bim00000.".ToLower _
                                    OrElse _
                                    Strings.Left(NewPath, "std\ps000000.".Length).ToLower = "std\ps000000.".ToLower Then
                                        NewZIPPfad = PfadTmp
                                    End If
                                    If NewZIPPfad <> "" Then
                                        'Gefundenen Pfad prüfen, ggf. anlegen, (Unterverzeichnisse ausschließen)

                                        AllplanCheck(ZIPPfad, PH, Check)

                                        ' Elements 0 and 4 of ReplacePath's result are read as a
                                        ' status ("ok") and the target path. Extraction happens
                                        ' only if the full target path stays inside NewZIPPfad, so
                                        ' entries that climb out with ".." are not written.
                                        NewPath2 = ReplacePath(NewPath, ZIPPfad, NewZIPPfad, True)

                                        Dim ZielZulaessig As Boolean = False
                                        ZielZulaessig = NewPath2(0).ToString = "ok" AndAlso IsInsideFolder(NewPath2(4).ToString, NewZIPPfad)

                                        If ZielZulaessig Then
                                            If ZipServer.ZipExtractFile(ArchivName, "", NewPath2(4).ToString, newValue) < 0 Then FehlerAnzeigen(Archiv, NewPath2(4).ToString, "errorZIP")
                                        End If

                                        Dim PSZulaessig As Boolean = False
                                        ' The entry path with its first four characters ("std\")
                                        ' removed, joined to PfadTmp, must stay inside PfadTmp
                                        ' before the sheet handling may touch it.
                                        PSZulaessig = IsInsideFolder(PfadTmp & "\" & Strings.Right(NewPath, NewPath.Length - 4), PfadTmp)

                                        If PSZulaessig AndAlso _
                                        (Strings.Left(NewPath, "std\bim00000.".Length).ToLower = "std\bim00000.".ToLower _
                                        OrElse _
                                        Strings.Left(NewPath, "std\ps000000.".Length).ToLower = "std\ps000000.".ToLower) Then

                                            Dim SheetNo As String
                                            Dim SheetName As String
                                            Dim Pos As Integer
                                            Dim i2 As Integer
                                            ' UnicodeEncoding(False, True) is UTF-16 little-endian
                                            ' with a byte order mark, used to read and write the
                                            ' index file. Example: "std\ps000000.Plan A" gives
                                            ' lcPS "ps000000.Plan A", SheetNo "ps000000" and
                                            ' SheetName "Plan A" padded with spaces to 50
                                            ' characters.
                                            NewlcPS = New System.Text.UnicodeEncoding(False, True)
                                            NewPS = ""
                                            lcPS = NewPath
                                            lcPS = Strings.Right(lcPS, lcPS.Length - 4)     'Pfad entfernen
                                            SheetNo = Strings.Left(lcPS, 8)                 'Sheetnummer
                                            SheetName = Strings.Right(lcPS, lcPS.Length - 9)
                                            SheetName = SheetName & New String(" "c, 50 - SheetName.Length)
                                            Pos = -1

                                            ' ps000000.deu holds one sheet name per LF-terminated
                                            ' line. The match is trimmed and case-insensitive, and
                                            ' Pos is the 1-based line number. Example: "A\nB\n"
                                            ' splits into three elements with UBound 2; a new name
                                            ' is appended and gets Pos 3.
                                            If System.IO.File.Exists(Allpl_PathNet & "\Std\ps000000.deu") Then
                                                NewPS = System.IO.File.ReadAllText(Allpl_PathNet & "\Std\ps000000.deu", NewlcPS)
                                                StringsPS = Split(NewPS, Chr(10), -1, CompareMethod.Text)
                                                For i2 = 0 To UBound(StringsPS)
                                                    If StringsPS(i2).ToLower.Trim = SheetName.ToLower.Trim Then
                                                        Pos = i2 + 1
                                                        Exit For
                                                    End If
                                                Next
                                                If Pos = -1 Then
                                                    writeStream2 = New System.IO.StreamWriter(Allpl_PathNet & "\Std\ps000000.deu", False, NewlcPS)
                                                    writeStream2.Write(NewPS & SheetName & Chr(10))
                                                    writeStream2.Close()
                                                    writeStream2 = Nothing

                                                    'Nummer erhöhen
                                                    'In Datei Schreiben

                                                    'Zuweisung:
                                                    Pos = UBound(StringsPS) + 1
                                                End If

                                            Else
                                                writeStream = New System.IO.StreamWriter(Allpl_PathNet & "\Std\ps000000.deu", False, NewlcPS)
                                                writeStream.Write(SheetName & Chr(10))
                                                writeStream.Close()
                                                writeStream = Nothing
                                                Pos = 1
                                            End If
                                            ' The output name is the first three characters of
                                            ' SheetNo followed by Pos as five digits. Example:
                                            ' SheetNo "ps000000" and Pos 3 give "ps000003.deu" in
                                            ' Allpl_PathNet\Std, overwritten if present.
                                            PS_File = PfadTmp & "\" & lcPS
                                            PS_File_Out = Allpl_PathNet & "\Std\" & Strings.Left(SheetNo, 3) & Format(Pos, "00000") & ".deu"
                                            ' Err is cleared so that Err.Number reflects only the
                                            ' copy. On failure the target is added to the error
                                            ' list; on success the extracted file is deleted from
                                            ' PfadTmp.
                                            Err.Clear()
                                            System.IO.File.Copy(PS_File, PS_File_Out, True)
                                            If Err.Number <> 0 Then FehlerAnzeigen(Archiv, PS_File_Out, "errorCopy") Else System.IO.File.Delete(PfadTmp & "\" & lcPS)
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        If StopKopieren Then Exit For
                        'Hide.txt testen, Dateien/Verzeichnisse verborgen machen

                        If System.IO.File.Exists(PfadTmp & "\Hide.txt") Then
                            System.IO.File.Delete(PfadTmp & "\Hide.txt")
                        End If
                        ' Hide.txt follows the same extract-then-read pattern as Del.txt. Only
                        ' existing files that pass ListenPfad get the Hidden attribute, keeping
                        ' their other attributes; directories listed there are left alone.
                        ReturnValue = ZipServer.ZipExtractFile(ArchivName, "", PfadTmp & "\Hide.txt".ToLower, "Hide.txt".ToLower)

                        If ReturnValue < 0 Then
                            'Fehler beim entpacken des Archiv der Lizenz
                            FehlerAnzeigen(Archiv, "Hide.txt", "errorZIP")
                        ElseIf ReturnValue = 0 Then
                            'Datei nicht vorhanden
                        Else

                            'Hide.txt liegt vor
                            Dim File_Content As String = System.IO.File.ReadAllText(PfadTmp & "\Hide.txt", System.Text.Encoding.Default)

                            Dim String_Content() As String
                            String_Content = Split(File_Content, vbCrLf, -1, CompareMethod.Text)

                            For i = 0 To UBound(String_Content)
                                Dim Content As String = ListenPfad(String_Content(i))
                                If Content <> "" Then
                                    If System.IO.File.Exists(Content) Then
                                        Attr = System.IO.File.GetAttributes(Content)
                                        If System.IO.FileAttributes.Hidden <> (Attr And System.IO.FileAttributes.Hidden) Then
                                            System.IO.File.SetAttributes(Content, System.IO.File.GetAttributes(Content) Or System.IO.FileAttributes.Hidden)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        If StopKopieren Then Exit For
                        'Ini-Datei ergänzen / erstellen

                        If CInt(GrNr) > 19 Then
                            ' A group number above 19 writes to STD under Allpl_PathNet; otherwise
                            ' the target is ETC under Allpl_PathProgramData. The file name is
                            ' ProduktName.ProgrammVersion.
                            iniW4.Pfad = Allpl_PathNet & "\STD\" & ProduktName & "." & ProgrammVersion.ToString
                        Else
                            iniW4.Pfad = Allpl_PathProgramData & "\ETC\" & ProduktName & "." & ProgrammVersion.ToString
                        End If
                        ' Values are copied from web.ini. Example: GrNr "12" and UNr "03" write
                        ' key 1200 in section Group with the Name from section 1200, then Name and
                        ' Version into section 1203.
                        iniW4.WertSchreiben("Group", GrNr & "00", w4.WertLesen(GrNr & "00", "Name", "", 1024))
                        iniW4.WertSchreiben(GrNr & UNr, "Name", w4.WertLesen(GrNr & UNr, "Name", "", 1024))
                        iniW4.WertSchreiben(GrNr & UNr, "Version", w4.WertLesen(GrNr & UNr, "Version", "", 1024))
                    End If
                End If
            Next
        End With

        ' After a complete run both buttons are hidden, the labels and bars go back to their
        ' default texts and values, and But_fore is enabled. After a stop, the copy button is
        ' shown again so the run can be restarted, and the progress display is left as it stood.
        If Not StopKopieren Then
            A5_Kopieren.Visible = False
            A5_Stoppen.Visible = False
            A5_MainLabel.Text = "Gruppe"
            A5_MainLabel.Tag = ""
            A5_SubLabel.Text = "Datei"
            A5_SubLabel.Tag = "Kopiere"

            a5_Main.Reset()
            a5_Main.AddValue(0.0F)
            a5_Main.maximumValue = 100.0F

            a5_Sub.Reset()
            a5_Sub.AddValue(0.0F)
            a5_Sub.maximumValue = 100.0F

            But_fore.Enabled = True
            Sperren(False)

            Application.DoEvents()
        Else
            A5_Kopieren.Visible = True
            A5_Stoppen.Visible = False
            Sperren(False)

            Application.DoEvents()

        End If

    End Sub
    '---------------------------------------------------------------------------------------------------------------

    Private Function IsInsideFolder(ByVal nPfad As String, ByVal nBasis As String) As Boolean
        Try
            ' Both paths go through GetFullPath, which resolves ".." segments. The base gets
            ' exactly one trailing separator, so "C:\Tmp2" does not count as inside "C:\Tmp", and
            ' the base folder itself returns False. Any exception, such as an empty or invalid
            ' path, also yields False.
            Dim Basis As String = System.IO.Path.GetFullPath(nBasis).TrimEnd("\"c, "/"c) & System.IO.Path.DirectorySeparatorChar
            Return System.IO.Path.GetFullPath(nPfad).StartsWith(Basis, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    ' Pfad einer Zeile aus Del.txt/Hide.txt; "" wenn er nicht im Ordner seines eigenen Platzhalters liegt (wie bei den entpackten Dateien)
    Private Function ListenPfad(ByVal Zeile As String) As String
        ' The whole line and its first segment are resolved separately. The path is accepted only
        ' if that first segment actually changed on resolution and the resolved line lies inside
        ' it. Blank lines give "".
        Dim Pfad As String = ReplaceStrings(Zeile.Trim, True, True)
        Dim Ordner As String = Split(Zeile.Trim, "\")(0), Basis As String = ReplaceStrings(Ordner, True, True)
        If Trim(Pfad) <> "" AndAlso Basis <> Ordner AndAlso IsInsideFolder(Pfad, Basis) Then Return Pfad
        Return ""
    End Function

    Private Sub A5_Stoppen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles A5_Stoppen.Click
        On Error Resume Next

        ' Only the flag is set here. The copy loop sees it at its next check, which it reaches
        ' because the loop calls DoEvents.
        StopKopieren = True
    End Sub

    ''' <summary>
    ''' Each call adds one row to A5_error, in the group keyed by nFehlerTyp ("errorZIP" or
    ''' "errorCopy" in this class). The row is named by the current row count plus one and shows the
    ''' area followed by the message shortened to the second column's width.
    ''' </summary>
    Public Sub FehlerAnzeigen(ByVal nBereich As String, ByVal nMeldung As String, ByVal nFehlerTyp As String)
        Dim NewEintrag As New ListViewItem

        With NewEintrag
            .Group = A5_error.Groups(nFehlerTyp)
            .Name = "error" & A5_error.Items.Count + 1
            .Text = nBereich
            ' Turning off UseItemStyleForSubItems lets the message cell keep its own style instead
            ' of the row's.
            .UseItemStyleForSubItems = False
            .SubItems.Add(PathShorten(nMeldung, A5_error.Columns(1).Width, A5_error.Font, LabelSize, 20))
        End With
        A5_error.Items.Add(NewEintrag)
        A5_error.Refresh()
    End Sub
End Class
