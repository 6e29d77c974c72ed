Imports System.Diagnostics

' Start des gebauten Programms, Allplan-Pfade, Prüfungen beim Anzeigen, Settings.txt, Links und Hilfe, Kopf ziehen
Public Class StartTests
    ''' <summary>
    ''' Points at the Release build of the program four levels above the test assembly, so the build
    ''' must exist before these tests start.
    ''' </summary>
    Private Shared ReadOnly Exe As String = Path.Combine(Path.GetDirectoryName(GetType(StartTests).Assembly.Location),
                                                         "..", "..", "..", "..", "src", "bin", "Release", "net48", "syroraBIMeasyWizard.exe")
    Private Shared ReadOnly CAD As String = Environment.GetEnvironmentVariable("CAD_ROOT")
    ''' <summary>
    ''' The ini file in the Windows folder, where the program writes SetupDate when it starts.
    ''' </summary>
    Private Shared ReadOnly iniWin As New INIunicode(Environment.GetEnvironmentVariable("windir") & "/" & ProgrammKurz & ".ini")

    ' Das Programm wie der Start des README (mono), mit eigenem TMPDIR und ggf. eigener Registry
    Private Function Starten(ByVal Tmp As String, Optional ByVal RegPfad As String = Nothing) As Process
        Dim si As New ProcessStartInfo("mono", """" & Exe & """") With {.UseShellExecute = False}
        ' A separate TMPDIR per test keeps each start's extracted SETUP_MM_BE folder apart.
        si.EnvironmentVariables("TMPDIR") = Tmp
        ' An empty registry folder makes the program see no Allplan values.
        If RegPfad IsNot Nothing Then si.EnvironmentVariables("MONO_REGISTRY_PATH") = RegPfad
        iniWin.WertSchreiben("Settings", "SetupDate", "") ' der Wert eines vorigen Starts derselben Sekunde zählt nicht
        Return Process.Start(si)
    End Function

    ' SetupDate im Windows-Ordner, von diesem Start geschrieben (nicht älter als Beginn)
    Private Function SetupDateNeu(ByVal Beginn As String) As Boolean
        ' The timestamp format puts the most significant parts first, so an ordinal comparison
        ' orders it like time; a value equal to Beginn or later passes.
        Return String.CompareOrdinal(iniWin.WertLesen("Settings", "SetupDate", "", 1024), Beginn) >= 0
    End Function

    <Fact> Sub Start_packtAus_und_zeigtWizard()
        Dim Tmp = TestOrdner("j1"), Beginn = Now.ToString("yyyy-MM-dd - HH:mm:ss")
        ' Eine alte Sperrdatei löscht erst Form_Wizard_Shown: Zeichen, dass der Wizard angezeigt wird
        Dim Lck = CAD & "/Netz/Prj/n7771.lck"
        File.WriteAllText(Lck, "")
        Using p = Starten(Tmp)
            Try
                ' Waits up to 30 seconds for the lock file to disappear, which is the sign the
                ' wizard was shown.
                Assert.True(Warten(Function() Not File.Exists(Lck), 30), "Wizard nicht angezeigt")
                Assert.True(SetupDateNeu(Beginn))
                For Each d In {"Help.pdf", "ICSharpCode.SharpZipLib.dll", "ChilkatDotNet4.dll"}
                    ' Each extracted file must be non-empty, not merely present.
                    Assert.True(New FileInfo(Path.Combine(Tmp, "SETUP_MM_BE", d)).Length > 0, d)
                Next
                Assert.False(p.HasExited)
            Finally
                ' The lock file is removed and the process killed even on failure, so a later
                ' start is not affected.
                File.Delete(Lck) : p.Kill() : p.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact> Sub Start_ohneRegistrywerte_keinWizard()
        Dim Tmp = TestOrdner("j1leer"), Beginn = Now.ToString("yyyy-MM-dd - HH:mm:ss")
        Using p = Starten(Tmp, TestOrdner("j1registry"))
            Try
                Assert.True(Warten(Function() SetupDateNeu(Beginn), 30), "Administratorprüfung nicht erreicht")
                ' Steht an der Meldung "Allplan 2024 konnte nicht ermittelt werden!": läuft weiter, packt nichts aus
                Assert.False(Warten(Function() p.HasExited OrElse Directory.GetFiles(Path.Combine(Tmp, "SETUP_MM_BE")).Any, 3))
            Finally
                p.Kill() : p.WaitForExit()
            End Try
        End Using
    End Sub

    <Fact> Sub GetAllplanPath_Registry_und_NetManager()
        Const Schl = "SOFTWARE\Nemetschek\Allplan\2098.0"
        Dim R = TestOrdner("j2"), Reg As New INIRegistry
        For Each n In {"Program", "ProgramData", "Net", "Data"}
            ' Builds the InstallRoot values: each Drive points into the test folder and each Path
            ' adds a suffix, so the joined result is easy to recognise.
            Reg.CreateValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, Schl & "\InstallRoot", n & "Drive", R & "/" & n)
            Reg.CreateValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, Schl & "\InstallRoot", n & "Path", "/" & n & "Pfad" & If(n = "Program", "/Prg", ""))
        Next
        Dim p(5) As String, b(3) As Boolean, s(2) As String
        ' Binds all output parameters to the arrays, so each call refreshes p, b and s and returns
        ' the status code.
        Dim Lesen = Function(v As String) GetAllplanPath(v, False, False, p(0), p(1), p(2), p(3), p(4), p(5), b(0), b(1), b(2), s(0), s(1), s(2), b(3), R)
        Try
            Assert.Equal(1, Lesen("2098"))
            ' Drive and Path are concatenated, for example R/Program plus /ProgramPfad; the
            ' project path is the net path with \Prj appended.
            Assert.Equal({R & "/Program/ProgramPfad", R & "/ProgramData/ProgramDataPfad", R & "/Net/NetPfad", R & "/Data/DataPfad", R & "/Net/NetPfad\Prj"},
                         {p(0), p(1), p(2), p(3), p(5)})
            Assert.EndsWith("\Nemetschek\Allplan\2098\Usr\Local", p(4))
            ' A version with no registry key returns 0.
            Assert.Equal(0, Lesen("2097"))
            ' Ab 2022 ersetzt NetManager.xml in <ProgramData>\etc den Netzpfad
            Directory.CreateDirectory(R & "/ProgramData/ProgramDataPfad/etc")
            File.WriteAllText(R & "/ProgramData/ProgramDataPfad/etc/NetManager.xml",
                              "<AllplanNetManagerSettings><Path>X:\Netz</Path><Active>0</Active></AllplanNetManagerSettings>")
            Assert.Equal(1, Lesen("2098"))
            Assert.Equal("X:\Netz", p(2))
        Finally
            ' Passing False does not throw if the key is already gone.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(Schl, False)
        End Try
    End Sub

    <Fact> Sub Shown_liestLizenz_und_Proxy()
        Dim f = WizardStarten("j3")
        Try
            For Each w In {"LicenseID=4711", "LicenseCode=ABCD", "ProxyType=1", "ProxyHost=proxy.example", "ProxyPort=0080", "ProxyUser=benutzer", "ProxyPassword=geheim"}
                iniWindows.WertSchreiben("Settings", w.Split("="c)(0), w.Split("="c)(1))
            Next
            ' Zustand beim ersten Anzeigen (Form_Setup_Load setzt einlesen)
            Feld(f, "einlesen", True)
            Aufrufen(f, "Form_Wizard_Shown", f, EventArgs.Empty)
            ' The stored port "0080" comes back as "80", so the port is passed through a number
            ' conversion.
            Assert.Equal({"4711", "ABCD", "1", "proxy.example", "80", "benutzer", "geheim"},
                         {f.a3_SN.Text, f.a3_FC.Text, ProxyType.ToString, ProxyHost, ProxyPort, ProxyUser, ProxyPassword})
        Finally
            ' The proxy values are shared globals and are reset for the other tests.
            ProxyType = 0 : ProxyHost = "" : ProxyPort = "" : ProxyUser = "" : ProxyPassword = ""
            f.Close()
        End Try
    End Sub

    <Fact> Sub Adr1_schreibtSettings()
        Dim f = WizardStarten("SETUP_j13")
        Try
            Aufrufen(f, "Adr1_Click", f.Adr1, EventArgs.Empty)
            Dim t = File.ReadAllLines(PfadTmp & "/Settings.txt", Text.Encoding.Unicode)
            ' Labels are padded to 33 characters: "Allpl_PathNet:" is 14 plus 19 spaces and
            ' "%STD%:" is 6 plus 27, so the values line up.
            Assert.Contains("Allpl_PathNet:" & Space(19) & CAD & "/Netz", t)
            Assert.Contains("%STD%:" & Space(27) & CAD & "/Netz\Std", t)
            Assert.True(Geoeffnet("SETUP_j13/Settings.txt"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact> Sub Links_und_Hilfe_erreichenOeffner()
        Dim f = WizardStarten("SETUP_j14")
        Try
            File.WriteAllBytes(PfadTmp & "\Help.pdf", CType(Global.syrora.BIMeasy.Wizard.My.Resources.Res_Wizard.ResourceManager.GetObject("Help_pdf"), Byte()))
            Aufrufen(f, "Adr11_Click", f.Adr11, EventArgs.Empty)
            Aufrufen(f, "Adr31_Click", f.Adr31, EventArgs.Empty)
            Aufrufen(f, "But_help_Click", f.But_help, EventArgs.Empty)
            Assert.True(Geoeffnet("mailto:mail@partner.example"))
            Assert.True(Geoeffnet("https://www.vendor.example"))
            Assert.True(Geoeffnet("SETUP_j14/Help.pdf"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact> Sub KopfZiehen_verschiebtFenster()
        Dim f = WizardStarten("j15")
        Try
            Dim p0 = f.Location
            ' The press at (50,10) and move to (70,25) shift the window by (20,15); while
            ' dragging, opacity drops to 0.75 and returns to 1.0 on release.
            Aufrufen(f, "FormHeader_MouseDown", f.FormHeader, New MouseEventArgs(MouseButtons.Left, 1, 50, 10, 0))
            Aufrufen(f, "FormHeader_MouseMove", f.FormHeader, New MouseEventArgs(MouseButtons.Left, 0, 70, 25, 0))
            Assert.Equal(New Point(p0.X + 20, p0.Y + 15), f.Location)
            Assert.Equal(0.75, f.Opacity)
            Aufrufen(f, "FormHeader_MouseUp", f.FormHeader, New MouseEventArgs(MouseButtons.Left, 1, 70, 25, 0))
            Assert.Equal(1.0, f.Opacity)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact> Sub Regel_INIunicode_RundLauf()
        Dim d = TestOrdner("ini") & "/t.ini", ini As New INIunicode(d)
        ini.WertSchreiben("A", "x", "1") : ini.WertSchreiben("B", "y", "2") : ini.WertSchreiben("A", "z", "3")
        ' Writing "a"/"X" overwrites A.x because sections and keys match case-insensitively, so
        ' the file keeps 5 lines: [A], x, z, [B], y.
        ini.WertSchreiben("a", "X", "4")
        ' The file starts with the UTF-16 little-endian byte order mark.
        Assert.Equal(New Byte() {&HFF, &HFE}, File.ReadAllBytes(d).Take(2).ToArray)
        Assert.Equal(5, File.ReadAllLines(d).Length)
        ' A missing key, a missing section and a missing file all return the default "d".
        Assert.Equal({"4", "3", "2", "d", "d", "d"},
                     {ini.WertLesen("A", "x", "d", 1024), ini.WertLesen("a", "Z", "d", 1024), ini.WertLesen("b", "Y", "d", 1024),
                      ini.WertLesen("A", "y", "d", 1024), ini.WertLesen("C", "x", "d", 1024), New INIunicode(d & "x").WertLesen("A", "x", "d", 1024)})
    End Sub

    <Fact> Sub Regel_VersionsNummer_Reihenfolge()
        ' Components are compared as numbers, so 10 ranks above 9, unlike string order.
        Assert.True(RegCOMServer.VersionsString2VersionsNummer("1.2.10.0") > RegCOMServer.VersionsString2VersionsNummer("1.2.9.0"))
        Assert.True(RegCOMServer.VersionsString2VersionsNummer("2.0") > RegCOMServer.VersionsString2VersionsNummer("1.99.99.99"))
        ' An empty string and Nothing both map to 0.
        Assert.Equal(0D, RegCOMServer.VersionsString2VersionsNummer(""))
        Assert.Equal(0D, RegCOMServer.VersionsString2VersionsNummer(Nothing))
    End Sub

    <Fact> Sub Regel_IsAppRunning()
        Dim h As Integer
        Using s = Process.Start(New ProcessStartInfo("sleep", "30") With {.UseShellExecute = False})
            Try
                ' The lookup is expected to find the running sleep process even though the name is
                ' given with .exe.
                Assert.True(_AppRunning.IsAppRunning("sleep.exe", False, _AppRunning.eActionState.DoNothing, h))
                Assert.False(_AppRunning.IsAppRunning("gibtsnicht4711.exe", False, _AppRunning.eActionState.DoNothing, h))
            Finally
                s.Kill() : s.WaitForExit()
            End Try
        End Using
    End Sub
End Class
