Imports ICSharpCode.SharpZipLib.Zip

' Lizenzliste, Pakete, Download und Kopieren mit dem laufenden SFTP-Stand-in und dem CAD-Stand-in
Public Class ServerTests
    Implements IDisposable

    ''' <summary>
    ''' Resolves four directory levels above the test output folder to the server tree for the
    ''' current program version; file sizes and bytes served for download are compared against the
    ''' files here.
    ''' </summary>
    Private ReadOnly Server As String = Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "/../../../../stubs/sftp/home/MM_BE/" & ProgrammVersion)
    Private ReadOnly Cad As String = Environment.GetEnvironmentVariable("CAD_ROOT")
    ''' <summary>
    ''' The wizard under test, created by each test and released in Dispose.
    ''' </summary>
    Private f As Form_Wizard
    ''' <summary>
    ''' Collects the messages the program shows, so tests can assert on m.Texte instead of a dialog
    ''' appearing.
    ''' </summary>
    Private m As New Meldungen

    ' Zustand nach bestandener Lizenzprüfung, dann Seite 4 eingelesen
    Private Sub Freigegeben(ByVal Name As String)
        ' Sets the shared license flags directly instead of running LicCheck, then points the
        ' ListenGenerator and GAEB paths at the CAD tree so those packages count as available.
        Chilkat.SFtp.Freigeschaltet = True
        LicOK = True : LicInfo(0) = "BASIS"
        LG_PRG = Cad & "/ListenGenerator" : LG_GAEB = Cad & "/GAEB"
        f = WizardStarten(Name)
        ' Pakete fills a4_LV, so every helper below assumes this call has already run.
        Aufrufen(f, "Pakete")
    End Sub

    Private Function Symbol(ByVal Zeile As Integer) As PictureBox
        ' Column 0 of each row holds an embedded PictureBox whose Tag names the row's state icon.
        Return CType(f.a4_LV.GetEmbeddedControl(0, Zeile), PictureBox)
    End Function

    Private Function Symbole() As String
        ' Joins the icon tags of all rows in list order, for example "akt_on,akt_of,lic_of,akt_of"
        ' for four rows, so one string assertion covers the whole list.
        Return String.Join(",", Enumerable.Range(0, f.a4_LV.Items.Count).Select(Function(i) Symbol(i).Tag.ToString))
    End Function

    Private Function Groesse(ByVal Datei As String) As Long
        Return New FileInfo(Path.Combine(Server, Datei)).Length
    End Function

    ' Eigenes Archiv, unkomprimiert: Einträge "Name|Inhalt"
    Private Sub Archiv(ByVal Datei As String, ParamArray Eintraege() As String)
        ' Level 0 stores entries uncompressed, so an entry's text appears verbatim in the archive
        ' bytes; the copy test relies on this to find "Musterbau" and corrupt it.
        Using z As New ZipOutputStream(File.Create(Datei))
            z.SetLevel(0)
            For Each e In Eintraege
                ' Only the part after the first "|" becomes the content, so a content containing
                ' "|" would be cut short; vbCrLf inside the content is kept.
                Dim t = e.Split("|"c), b = System.Text.Encoding.UTF8.GetBytes(t(1))
                z.PutNextEntry(New ZipEntry(t(0))) : z.Write(b, 0, b.Length)
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If f IsNot Nothing Then f.Dispose()
        m.Dispose()
        ' These license flags, license strings and paths are shared globals, so they are reset
        ' here to keep one test's unlocked state from leaking into the next.
        Chilkat.SFtp.Freigeschaltet = False
        LicOK = False : LicStrings.Clear()
        For i = 0 To UBound(LicInfo) : LicInfo(i) = "" : Next
        LG_PRG = "" : LG_GAEB = ""
    End Sub

    <Fact>
    Public Sub LicCheck_verweigert_gesperrt_und_freigeschaltet()
        f = WizardStarten("j7")
        ' With the connection both locked and unlocked, the check must fail the same way: no
        ' license strings and exactly one message about the missing connection.
        For Each frei In {False, True}
            Chilkat.SFtp.Freigeschaltet = frei
            m.Texte.Clear()
            Assert.False(CBool(Aufrufen(f, "LicCheck")))
            Assert.Empty(LicStrings)
            Assert.Contains("keine Verbindung", m.Texte.Single)
        Next
    End Sub

    <Fact>
    Public Sub Pakete_Liste_Symbole_Summe_Umschalten()
        Freigegeben("j9")
        Dim lv = f.a4_LV
        Assert.True(lv.Visible)
        Assert.Equal({"Allgemein", "Türen und Fenster"}, lv.Groups.Cast(Of ListViewGroup).Select(Function(g) g.Header))
        ' Items are identified by the text in column 1, and their Tag is the archive file name
        ' used for the size lookups below.
        Assert.Equal({"Grundeinstellungen", "Listenvorlagen", "Fensterbibliothek", "GAEB-Vorlagen"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text))
        Assert.Equal({"1.0.0", "---"}, {lv.Items(0).SubItems(2).Text, lv.Items(1).SubItems(2).Text})
        Assert.Equal("2024.1.2", lv.Items(0).SubItems(3).Text)
        For Each i As ListViewItem In lv.Items
            ' Column 6 keeps the raw byte count in its Tag, which must equal the real size of the
            ' server file.
            Assert.Equal(Groesse(i.Tag.ToString), CLng(i.SubItems(6).Tag))
        Next
        ' 0101 nur PRO, LG/GAEB vorhanden, 0001 älter installiert
        Assert.Equal("akt_on,akt_of,lic_of,akt_of", Symbole)
        Dim s1 = Groesse("web0001.zip"), s2 = Groesse("web0002.zip")
        ' Only item 0 is initially selected, so the total starts at the size of web0001.zip alone.
        Assert.Equal(s1, CLng(f.a4_Summe.Tag))
        Dim Klick As New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)
        Aufrufen(Symbol(1), "OnMouseClick", Klick)
        ' Clicking row 2 leaves it lic_of because it is not licensed, so only row 1 adds to the
        ' total: s1 + s2.
        Aufrufen(Symbol(2), "OnMouseClick", Klick)
        Assert.Equal("akt_on,akt_on,lic_of,akt_of", Symbole)
        Assert.Equal(s1 + s2, CLng(f.a4_Summe.Tag))
        Dim r = lv.Items(0).Bounds
        ' Pressing the middle of row 0's bounds goes through the list's own MouseDown handler and
        ' deselects row 0, leaving only s2.
        Aufrufen(f, "a4_LV_MouseDown", lv, New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0))
        Assert.Equal("akt_of", Symbol(0).Tag)
        Assert.Equal(s2, CLng(f.a4_Summe.Tag))
    End Sub

    <Fact>
    Public Sub Pakete_ohne_LG_GAEB_und_zu_altes_Setup()
        Freigegeben("j9b")
        ' Clearing both paths and reading the list again turns the rows that need ListenGenerator
        ' or GAEB into pas_of instead of akt_of, without any message.
        LG_PRG = "" : LG_GAEB = ""
        Aufrufen(f, "Pakete")
        Assert.Equal("akt_on,pas_of,lic_of,pas_of", Symbole)
        Assert.Empty(m.Texte)
        ' A version value in Adr21.Tag that is too low makes Pakete reject the setup: one message,
        ' an empty list, and the list hidden.
        f.Adr21.Tag = 1.0
        Aufrufen(f, "Pakete")
        Assert.Contains("nicht zulässig", m.Texte.Single)
        Assert.Equal(0, f.a4_LV.Items.Count)
        Assert.False(f.a4_LV.Visible)
    End Sub

    <Fact>
    Public Sub Download_Abbruch_und_vollstaendig()
        Freigegeben("j10")
        Aufrufen(Symbol(1), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
        Dim Summe = CLng(f.a4_Summe.Tag)
        ' Abbruch: der Knopf wird während der ersten Datei erneut geklickt
        Dim Abbrechen As PaintEventHandler = Sub()
                                                 ' Runs on each repaint of the progress bar; once the
                                                 ' button shows "cancel" and the first file exists in
                                                 ' the temp folder, it clicks the button again
                                                 ' mid-transfer.
                                                 If f.a4_Download.Tag.ToString = "cancel" AndAlso File.Exists(PfadTmp & "/web0001.zip") Then Aufrufen(f, "a4_Download_Click", f.a4_Download, EventArgs.Empty)
                                             End Sub
        AddHandler f.a4_PBrow.Paint, Abbrechen
        Aufrufen(f, "a4_Download_Click", f.a4_Download, EventArgs.Empty)
        RemoveHandler f.a4_PBrow.Paint, Abbrechen
        Assert.Equal("cancel", f.But_Fokus.Tag)
        ' A cancelled download must leave neither the partial first file nor the second file
        ' behind, and the selected total stays the same.
        Assert.False(File.Exists(PfadTmp & "/web0001.zip"))
        Assert.False(File.Exists(PfadTmp & "/web0002.zip"))
        Assert.Equal(Summe, CLng(f.a4_Summe.Tag))
        ' Verbindung bricht während der ersten Datei ab: keine Teildatei bleibt als vollständig liegen
        Dim Trennen As PaintEventHandler = Sub()
                                               ' Drops the SFTP session as soon as the first file
                                               ' appears, to simulate a connection lost during the
                                               ' transfer.
                                               If File.Exists(PfadTmp & "/web0001.zip") Then sFTPServer.sFTPdisconnect()
                                           End Sub
        AddHandler f.a4_PBrow.Paint, Trennen
        Aufrufen(f, "a4_Download_Click", f.a4_Download, EventArgs.Empty)
        RemoveHandler f.a4_PBrow.Paint, Trennen
        Assert.False(File.Exists(PfadTmp & "/web0001.zip"))
        Assert.Equal(Summe, CLng(f.a4_Summe.Tag))
        ' Vollständig
        Aufrufen(f, "a4_Download_Click", f.a4_Download, EventArgs.Empty)
        For Each n In {"web0001.zip", "web0002.zip"}
            Assert.Equal(File.ReadAllBytes(Path.Combine(Server, n)), File.ReadAllBytes(PfadTmp & "/" & n))
        Next
        ' After a complete run, the overall progress total equals the sum chosen before
        ' downloading, and row 1's size is shown in green.
        Assert.Equal(Summe, CLng(f.A4_PBgesamt.Tag))
        Assert.Equal(Color.Green, f.a4_LV.Items(1).SubItems(6).ForeColor)
        Assert.True(f.But_fore.Enabled)
        Assert.False(f.a4_Download.Visible)
    End Sub

    <Fact>
    Public Sub Kopieren_eigenes_Archiv_und_defektes()
        Freigegeben("j11")
        Dim Std = Cad & "/Netz/Std", Etc = Cad & "/ProgramData/Etc", Prj = Cad & "/Netz/Prj/T3Projekt.prj"
        Dim Ini = Etc & "/" & ProduktName & "." & ProgrammVersion, Deu = Std & "/ps000000.deu"
        ' Follows the freedesktop trash location: $XDG_DATA_HOME/Trash, or ~/.local/share/Trash
        ' when the variable is unset.
        Dim Korb = If(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/.local/share") & "/Trash/"
        ' A random file name keeps this test's files apart from leftovers in the trash; the ini
        ' bytes are saved so the finally block can restore them.
        Dim Alt = "Alt" & Guid.NewGuid.ToString("N") & ".txt", IniAlt = File.ReadAllBytes(Ini), Aussen = Cad & "/" & Alt
        ' The existing ps*.deu files are recorded so cleanup deletes only the ones this copy
        ' creates.
        Dim DeuAlt = If(File.Exists(Deu), File.ReadAllBytes(Deu), Nothing), Vorher = Directory.GetFiles(Std, "ps*.deu")
        Directory.CreateDirectory(Std & "/T3") : File.WriteAllText(Std & "/T3/" & Alt, "alt") : File.WriteAllText(Aussen, "aussen")
        ' Ein Ordner steht dem Ziel einer Datei im Weg
        Directory.CreateDirectory(Std & "/T3/Gesperrt.txt")
        Dim Zip = PfadTmp & "/web0001.zip"
        ' Del.txt lists one file inside STD\T3 and one that climbs out of the CAD root through
        ' ..\..; Hide.txt marks Intern.txt hidden; the remaining entries target the STD, ETC and
        ' project folders and a sheet with the T3Blatt suffix.
        Archiv(Zip, "Del.txt|%STD%\T3\" & Alt & vbCrLf & "%STD%\..\..\" & Alt, "Hide.txt|%STD%\T3\Intern.txt", "STD/T3/Intern.txt|Intern", "STD/T3/Gesperrt.txt|x", "ETC/T3/Einstellungen.txt|Einstellungen",
               "prj/T3Projekt.prj/Bauwerk.txt|Musterbau", "STD/ps000000.T3Blatt|Blatt")
        Try
            Aufrufen(f, "A5_Kopieren_Click", Nothing, EventArgs.Empty)
            Assert.Empty(m.Texte)
            ' The blocked Gesperrt.txt shows up as a single row in the error list rather than as a
            ' message.
            Assert.EndsWith("Gesperrt.txt", f.A5_error.Items.Cast(Of ListViewItem).Single.SubItems(1).Text)
            ' The Del.txt entry that climbs out of the CAD root must not be removed; only the one
            ' inside STD\T3 goes to the trash.
            Assert.True(File.Exists(Aussen))
            Assert.Equal("Intern", File.ReadAllText(Std & "/T3/Intern.txt"))
            Assert.Equal("Einstellungen", File.ReadAllText(Etc & "/T3/Einstellungen.txt"))
            Assert.False(File.Exists(Std & "/T3/" & Alt))
            Assert.True(File.Exists(Korb & "files/" & Alt))
            ' Mono setzt FileAttributes.Hidden unter Linux nicht (verborgen sind dort nur Punktdateien)
            If Type.GetType("Mono.Runtime") Is Nothing Then Assert.True(File.GetAttributes(Std & "/T3/Intern.txt").HasFlag(FileAttributes.Hidden))
            Assert.True(File.Exists(PfadTmp & "/Prj.txt"))
            Assert.Equal("Musterbau", File.ReadAllText(Prj & "/Bauwerk.txt"))
            ' ps000000.deu is read as UTF-16 lines, and the 1-based line of "T3Blatt" gives the
            ' sheet number; for example index 4 gives Nr 5 and the file ps000005.deu.
            Dim Nr = Array.FindIndex(File.ReadAllText(Deu, System.Text.Encoding.Unicode).Split(Chr(10)), Function(z) z.Trim = "T3Blatt") + 1
            Assert.NotEqual(0, Nr)
            Assert.Equal("Blatt", File.ReadAllText(Std & "/ps0" & Nr.ToString("00000") & ".deu"))
            ' Copying records the package version under section 0001 of the program ini.
            Assert.Equal("2024.1.2", New INIunicode(Ini).WertLesen("0001", "Version", "", 1024))
            ' Defekt: verfälschter Inhalt bzw. abgeschnitten
            Assert.True(ZipServer.ZipCheck(Zip, "", PfadTmp) >= 0)
            ' The character index from the decoded text is used directly as the byte offset, which
            ' holds only because this code page maps one byte to one character.
            Dim b = File.ReadAllBytes(Zip), i = System.Text.Encoding.GetEncoding(28591).GetString(b).IndexOf("Musterbau")
            b(i) = AscW("X"c)
            File.WriteAllBytes(Zip, b)
            Assert.True(ZipServer.ZipCheck(Zip, "", PfadTmp) < 0)
            File.WriteAllBytes(Zip, b.Take(b.Length \ 2).ToArray)
            Assert.True(ZipServer.ZipCheck(Zip, "", PfadTmp) < 0)
        Finally
            ' Restores the ini and deu files and removes the created folders, trash entry,
            ' trashinfo file and outside file, even when an assertion fails.
            File.WriteAllBytes(Ini, IniAlt)
            If DeuAlt IsNot Nothing Then File.WriteAllBytes(Deu, DeuAlt)
            For Each d In Directory.GetFiles(Std, "ps*.deu").Except(Vorher) : File.Delete(d) : Next
            For Each d In {Std & "/T3", Etc & "/T3", Prj}
                If Directory.Exists(d) Then Directory.Delete(d, True)
            Next
            File.Delete(Korb & "files/" & Alt) : File.Delete(Korb & "info/" & Alt & ".trashinfo") : File.Delete(Aussen)
        End Try
    End Sub

    <Fact>
    Public Sub sFTPconnect_falsches_Passwort_und_geschlossener_Port()
        Chilkat.SFtp.Freigeschaltet = True
        ' Runs in order: valid credentials connect, then a wrong password and a closed port 1 on
        ' localhost must both fail.
        Assert.True(sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, sFTPpwd, 0, "", "", "", ""))
        sFTPServer.sFTPdisconnect()
        Assert.False(sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, "falsch", 0, "", "", "", ""))
        Assert.False(sFTPServer.sFTPconnect("127.0.0.1", 1, sFTPuser, sFTPpwd, 0, "", "", "", ""))
        ' Mit Log und leerem Passwort; Download ohne Abbruch-Control
        Dim Ordner = TestOrdner("sftp")
        ' An empty password fails even when a log file path is passed as the extra argument.
        Assert.False(sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, "", 0, "", "", "", "", Ordner & "/FTPlog.txt"))
        Assert.True(sFTPServer.sFTPconnect(sFTPhost, sFTPport, sFTPuser, sFTPpwd, 0, "", "", "", ""))
        ' The cancel-control arguments are Nothing here, and the download still completes with
        ' bytes identical to the server file.
        Assert.True(sFTPServer.sFTPdownload(sFTPfolder & "web0001.zip", Ordner & "/web0001.zip", Color.Red, New ProgressBarEX, Nothing, Nothing))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Server, "web0001.zip")), File.ReadAllBytes(Ordner & "/web0001.zip"))
        sFTPServer.sFTPdisconnect()
    End Sub
End Class
