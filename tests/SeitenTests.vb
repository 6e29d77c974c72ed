' Seiten 1, 2, 3 und 6, Proxy-Dialog und Listen mit eingebetteten Controls, durch den echten Wizard
Public Class SeitenTests

    ' Liste hält Kopf und Zeilen des Textes, Platzhalter ersetzt, auf die Spaltenbreite umbrochen
    Private Sub TextPruefen(lv As ListView, roh As String)
        ' The resource text after placeholder replacement, split at CRLF or LF: the first line
        ' must be the group header, and the rest is the body.
        Dim soll = ReplaceStrings(roh, True, False).Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Dim kopf = lv.Groups(0).Header, zeilen = lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList
        Assert.Equal(soll(0), kopf)
        ' Words are compared instead of lines because the rows are the body rewrapped to the
        ' column width: "a b" and "c" against the rows "a" and "b c" both give a, b, c.
        Dim Woerter = Function(s As String) s.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(Woerter(String.Join(" ", soll.Skip(1))), Woerter(String.Join(" ", zeilen)))
        Dim alles = kopf & String.Join(" ", zeilen)
        Assert.DoesNotContain("%", alles) : Assert.Contains("BIM-EASY", alles) : Assert.Contains("2024", alles)
        Assert.All(lv.Items.Cast(Of ListViewItem), Sub(i) Assert.Same(lv.Groups(0), i.Group))
        ' Each row, measured in the list's font, must fit the width of column 0.
        Assert.All(zeilen, Sub(z) Assert.True(TextRenderer.MeasureText(z, lv.Font).Width <= lv.Columns(0).Width, z))
    End Sub

    <Fact> Sub Seiten_1_2_6_Texte()
        Using f = WizardStarten("Texte")
            TextPruefen(f.a1_LV, Global.syrora.BIMeasy.Wizard.My.Resources.Res_Wizard.Wizard_txt)
            TextPruefen(f.a2_LV, Global.syrora.BIMeasy.Wizard.My.Resources.Res_Wizard.License_txt)
            TextPruefen(f.a6_LV, Global.syrora.BIMeasy.Wizard.My.Resources.Res_Wizard.GoodBye_txt)
            ' Ohne Umbruch am Ende; ein Wort breiter als die Spalte (in einem Thread, der ohne Ende liefe)
            Assert.Equal({"kurz"}, Aufrufen(f, "TextToArray", "kurz", f.Font, 500))
            Dim Wort = "Donaudampfschifffahrtsgesellschaft", Teile As String() = Nothing
            ' The split runs on a background thread so that a call that never returns fails the
            ' test through Join's 10-second timeout instead of hanging it; IsBackground keeps such
            ' a thread from holding the process open.
            Dim t As New Threading.Thread(Sub() Teile = CType(Aufrufen(f, "TextToArray", Wort, f.Font, 60), String())) With {.IsBackground = True}
            t.Start()
            Assert.True(t.Join(10000))
            ' The pieces of a word wider than 60 pixels must be more than one and must join back
            ' into the word.
            Assert.True(Teile.Length > 1) : Assert.Equal(Wort, String.Concat(Teile))
        End Using
    End Sub

    <Fact> Sub Seite2_weiter_und_Seitenwechsel()
        Using f = WizardStarten("Seite2")
            Try
                ' Handlers are called through reflection with no sender. One step forward from
                ' page 1 reaches page 2, where Weiter stays disabled until the licence is
                ' accepted.
                Aufrufen(f, "But_fore_Click", Nothing, EventArgs.Empty)
                Assert.True(f.a2_Pan.Visible) : Assert.False(f.But_fore.Enabled)
                f.a2_LicTrue.Checked = True : Assert.True(f.But_fore.Enabled)
                f.a2_LicFalse.Checked = True : Assert.False(f.But_fore.Enabled)
                f.a2_LicTrue.Checked = True
                ' Ohne Lizenzliste verweigert LicCheck (Stand-in des Servers) mit Meldung
                Using m As New Meldungen
                    ' With LicStrings empty, LicCheck shows a message box; Meldungen closes it and
                    ' keeps its text, and the wizard must stay on page 2.
                    Aufrufen(f, "But_fore_Click", Nothing, EventArgs.Empty)
                    Assert.Contains(m.Texte, Function(t) t.Contains("FTP-Server"))
                End Using
                Assert.True(f.a2_Pan.Visible)
                ' Mit geladener Liste weiter auf Seite 3, ohne Lizenz dort kein weiter
                LicStrings("0") = "x"
                Aufrufen(f, "But_fore_Click", Nothing, EventArgs.Empty)
                Assert.True(f.a3_Pan.Visible) : Assert.False(f.But_fore.Enabled)
                Aufrufen(f, "But_back_Click", Nothing, EventArgs.Empty)
                Assert.True(f.a2_Pan.Visible) : Assert.True(f.But_fore.Enabled)
                Aufrufen(f, "But_back_Click", Nothing, EventArgs.Empty)
                Assert.True(f.a1_Pan.Visible) : Assert.False(f.But_back.Enabled)
                ' With TabNr set to 5, Weiter shows page 6, where Cancel reads "Ende"; clicking it
                ' disposes the form.
                Feld(f, "TabNr", 5) : Aufrufen(f, "But_fore_Click", Nothing, EventArgs.Empty)
                Assert.True(f.a6_Pan.Visible) : Assert.Equal("Ende", f.But_cancel.Text) : Assert.False(f.But_fore.Enabled)
                Aufrufen(f, "But_cancel_Click", Nothing, EventArgs.Empty) : Assert.True(f.IsDisposed)
            Finally
                LicStrings.Clear()
            End Try
        End Using
    End Sub

    <Fact> Sub Proxy_Dialog_und_INI()
        ' The proxy settings are module variables, so they are saved here and restored in the
        ' Finally.
        Dim alt As Object() = {ProxyType, ProxyHost, ProxyPort, ProxyUser, ProxyPassword}
        Using f = WizardStarten("Proxy"), uhr As New Timer With {.Interval = 50}
            Try
                ProxyType = 1 : ProxyHost = "alt.example" : ProxyPort = "8080" : ProxyUser = "u" : ProxyPassword = "p"
                ' Abbrechen lässt die Werte
                Using d As New Form_Proxy
                    d.Show() : Application.DoEvents()
                    ' The dialog loads the current module values when it opens.
                    Assert.Equal(1, d.Proxy_Typ.SelectedIndex) : Assert.Equal("alt.example", d.Proxy_Host.Text)
                    ' Type index 0 disables the host field.
                    d.Proxy_Typ.SelectedIndex = 0 : Assert.False(d.Proxy_Host.Enabled)
                    d.Proxy_Host.Text = "neu" : d.But_Abbrechen.PerformClick()
                End Using
                Assert.Equal(1, ProxyType) : Assert.Equal("alt.example", ProxyHost)
                ' OK im Dialog von But_Proxy_Click: SOCKS-Proxy eintragen
                AddHandler uhr.Tick, Sub()
                                         Dim d = Application.OpenForms.OfType(Of Form_Proxy).FirstOrDefault
                                         If d Is Nothing OrElse Not d.Visible Then Exit Sub
                                         uhr.Stop()
                                         d.Proxy_Typ.SelectedIndex = 2 : d.Proxy_Host.Text = "socks.example" : d.Proxy_Port.Text = "1080"
                                         d.Proxy_User.Text = "nutzer" : d.Proxy_Passwort.Text = "geheim" : d.But_OK.PerformClick()
                                     End Sub
                uhr.Start()
                Aufrufen(f, "But_Proxy_Click", Nothing, EventArgs.Empty)
                Assert.Equal({2, "socks.example", "1080", "nutzer", "geheim"}, {ProxyType, ProxyHost, ProxyPort, ProxyUser, ProxyPassword})
                ' Confirming also writes all five values as text under Settings in the INI file,
                ' so the type is read back as "2".
                Assert.Equal({"2", "socks.example", "1080", "nutzer", "geheim"},
                             {"Type", "Host", "Port", "User", "Password"}.Select(Function(k) iniWindows.WertLesen("Settings", "Proxy" & k, "", 1024)))
            Finally
                ProxyType = CInt(alt(0)) : ProxyHost = CStr(alt(1)) : ProxyPort = CStr(alt(2)) : ProxyUser = CStr(alt(3)) : ProxyPassword = CStr(alt(4))
            End Try
        End Using
    End Sub

    <Fact> Sub Seite3_Lizenz_und_Auge()
        Using f = WizardStarten("Lizenz")
            Try
                ' The licence entry is keyed by serial number and holds tab-separated fields:
                ' code, info, licensee, street, city, licence type and count.
                LicStrings("K-4711") = Join({"CODE-1", "Info", "Muster GmbH", "Hauptstr. 1", "12345 Stadt", "Büro", "3"}, vbTab)
                Feld(f, "TabNr", 3) : Aufrufen(f, "Tabschaltung")
                ' Rows 12 to 15 of the page-3 list: label text and sub-item 2, joined by "|".
                Dim Zeilen = Function() Enumerable.Range(12, 4).Select(Function(r) f.a3_LV.Items(r).Text & "|" & f.a3_LV.Items(r).SubItems(2).Text).ToArray
                ' Setting the two text boxes alone is enough for LicOK and the Weiter button to
                ' follow.
                f.a3_SN.Text = "K-4711" : f.a3_FC.Text = "CODE-1"
                Assert.True(LicOK) : Assert.True(f.But_fore.Enabled) : Assert.Equal("Info", LicInfo(0))
                Assert.Equal({"Lizenz-Typ, -Anzahl|Büro, 3", "Lizenznehmer|Muster GmbH", "|Hauptstr. 1", "|12345 Stadt"}, Zeilen())
                ' Both mismatches, the right serial with the wrong code and the wrong serial with
                ' the right code, must reset LicOK and blank the four rows; the correct pair is
                ' restored before the next case.
                For Each paar In {({"K-4711", "CODE-2"}), ({"K-0815", "CODE-1"})}
                    f.a3_SN.Text = paar(0) : f.a3_FC.Text = paar(1)
                    Assert.False(LicOK) : Assert.False(f.But_fore.Enabled) : Assert.Equal({"|", "|", "|", "|"}, Zeilen())
                    f.a3_SN.Text = "K-4711" : f.a3_FC.Text = "CODE-1" : Assert.True(LicOK)
                Next
                ' Das Auge zeigt den Code, solange der Zeiger darauf ist
                Assert.Equal("*"c, f.a3_FC.PasswordChar)
                ' A PasswordChar of ChrW(0) shows the code as plain text.
                Aufrufen(f, "PWDview_MouseEnter", f.PWDview, EventArgs.Empty) : Assert.Equal(ChrW(0), f.a3_FC.PasswordChar)
                Aufrufen(f, "PWDview_MouseLeave", f.PWDview, EventArgs.Empty) : Assert.Equal("*"c, f.a3_FC.PasswordChar)
            Finally
                ' Resets all shared licence state so that later tests start unlicensed.
                LicStrings.Clear() : LicOK = False
                For i = 0 To UBound(LicInfo) : LicInfo(i) = "" : Next
            End Try
        End Using
    End Sub

    <Fact> Sub Seite3_Ordnersymbole()
        Dim alt = {LG_PRG, LG_DATA, LG_AE, LG_GAEB}
        ' cad is the parent folder of windir; the ListenGenerator paths are built below it with
        ' '/'.
        Dim cad = Path.GetDirectoryName(Environment.GetEnvironmentVariable("windir"))
        Try
            For Each mitLG In {True, False}
                LG_PRG = If(mitLG, cad & "/ListenGenerator", "") : LG_DATA = If(mitLG, LG_PRG & "/Daten", "")
                LG_AE = If(mitLG, cad & "/Netz/Std/Reports/deu/syrora AttributEditor", "") : LG_GAEB = If(mitLG, cad & "/GAEB", "")
                Using f = WizardStarten("Ordner")
                    Feld(f, "TabNr", 3) : Aufrufen(f, "Tabschaltung")
                    ' Rows 3 and 4 never get a folder symbol. In Visual Basic, Nothing compares
                    ' equal to "", so `soll(r) = ""` also treats empty ListenGenerator paths as
                    ' rows without a symbol.
                    Dim soll = {Allpl_PathProgram & "\PRG", Allpl_PathProgramData, Allpl_PathNet, Nothing, Nothing, LG_PRG, LG_DATA, LG_AE, LG_GAEB}
                    For r = 0 To 8
                        Dim c = f.a3_LV.GetEmbeddedControl(1, r)
                        If soll(r) = "" Then Assert.Null(c) : Continue For
                        Assert.Equal(soll(r), c.Tag) : Assert.Equal(soll(r), f.ToolTip1.GetToolTip(c))
                    Next
                    ' The web link is shown only when ListenGenerator is not present.
                    Assert.Equal(Not mitLG, f.a3_LGweb.Visible)
                    ' Klick auf ein Ordnersymbol übergibt den Ordner dem Öffner
                    Aufrufen(f, "a3_Folder_MouseClick", f.a3_LV.GetEmbeddedControl(1, 0), New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                    ' The opener receives the folder with backslashes replaced by '/'.
                    Assert.True(Geoeffnet(soll(0).Replace("\", "/")))
                End Using
            Next
        Finally
            LG_PRG = alt(0) : LG_DATA = alt(1) : LG_AE = alt(2) : LG_GAEB = alt(3)
        End Try
    End Sub

    ' ListViewEx: das Control folgt seiner Zelle; SummeBerechnen liest die Symbole je Zelle
    <Fact> Sub ListViewEx_Control_folgt_Zelle()
        Using f = WizardStarten("ListViewEx")
            ' Page 4 is shown directly so the list has a real layout to position controls against.
            f.a1_Pan.Visible = False : f.a4_Pan.Visible = True
            Dim lv = f.a4_LV
            For i = 0 To 39
                Dim it = lv.Items.Add("")
                For c = 1 To 6 : it.SubItems.Add("z" & i) : Next
                ' Forty rows make the list scroll. Each row gets a sub-item 6 Tag of 1048576, so
                ' the one row with an "akt_on" symbol sums to 1.00 MB (formatted in the current
                ' culture).
                it.Tag = "web" & i & ".zip" : it.SubItems(6).Tag = 1048576
            Next
            Dim pb As New PictureBox With {.Tag = "akt_on"}
            Dim Ueber = Sub(c As Integer, r As Integer)
                            ' Five message-pump rounds let the list move the control before its
                            ' position is compared with the cell.
                            For k = 1 To 5 : Application.DoEvents() : Next
                            Dim z = lv.Items(r).SubItems(c).Bounds
                            Assert.Equal(z.Location, pb.Location) : Assert.True(z.Contains(pb.Bounds), pb.Bounds.ToString & z.ToString)
                        End Sub
            lv.AddEmbeddedControl(pb, 0, 2) : Ueber(0, 2)
            Assert.Same(pb, lv.GetEmbeddedControl(0, 2)) : Assert.Null(lv.GetEmbeddedControl(0, 3))
            Aufrufen(f, "SummeBerechnen")
            Assert.Equal(Format(1.0, "#,##0.00") & " MB", f.a4_Summe.Text)
            ' Bildlauf weg und zurück (vorher ausstehendes Neuzeichnen abarbeiten)
            lv.Refresh() : Application.DoEvents()
            Dim oben = lv.Items(2).Bounds.Top
            ' After scrolling to row 39, row 2 has moved and its control lies above the visible
            ' area.
            lv.EnsureVisible(39) : Application.DoEvents() : Assert.NotEqual(oben, lv.Items(2).Bounds.Top) : Assert.True(pb.Bottom <= 0)
            lv.TopItem = lv.Items(0) : Ueber(0, 2) : Assert.True(pb.Visible)
            ' Erneut hinzugefügt wandert es in die neue Zelle; Spaltenbreite ändern
            lv.AddEmbeddedControl(pb, 4, 5) : Ueber(4, 5) : Assert.Null(lv.GetEmbeddedControl(0, 2))
            ' Widening column 1 moves column 4, and the control must follow.
            lv.Columns(1).Width += 40 : Ueber(4, 5)
            lv.RemoveEmbeddedControl(pb)
            Assert.Null(lv.GetEmbeddedControl(4, 5)) : Assert.DoesNotContain(pb, lv.Controls.Cast(Of Control))
            Dim b1 As New PictureBox With {.Tag = "akt_on"}, b2 As New PictureBox With {.Tag = "akt_on"}
            lv.AddEmbeddedControl(b1, 0, 0) : lv.AddEmbeddedControl(b2, 0, 1)
            lv.RemoveAllEmbeddedControls()
            Assert.Null(lv.GetEmbeddedControl(0, 0)) : Assert.Null(lv.GetEmbeddedControl(0, 1)) : Assert.False(lv.Controls.Contains(b1))
            ' With no symbols left, SummeBerechnen hides the sum label.
            Aufrufen(f, "SummeBerechnen") : Assert.False(f.a4_Summe.Visible)
        End Using
    End Sub
End Class
