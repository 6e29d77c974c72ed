' Starts the setup wizard and holds the shared state that the rest of the program reads. main
' shows a progress form and settles the version from Version.ini. It then resolves the Windows,
' system and temp folders, checks administrator rights by writing an INI in the Windows folder and
' reading it back, and looks up the host application's and list generator's folders. Finally it
' extracts embedded resources into the temp folder, copies two libraries into PfadSystem and shows
' the wizard form modally. The helpers below serve the wizard: SonderCopy copies by file version,
' runSetACLexe runs an external ACL tool, ReplaceStrings expands %name% placeholders from the
' paths main gathered, and beenden clears the temp folder and ends the process.
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO
Imports System.Threading

Module Modul_Start

    ''' <summary>
    ''' Starts as the assembly's major version. main replaces it with the number in Version.ini
    ''' beside the executable when that value is numeric.
    ''' </summary>
    Public ProgrammVersion As Long = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major
    Public HerstellerName As String = "GalmeFen"
    Public ProduktName As String = "BIM-EASY"
    Public ProduktKurz As String = "MM_BE"
    ''' <summary>
    ''' The name fields below are built once when the module initializes. main rebuilds
    ''' ProgrammName, ProgrammKurz and sFTPfolder after a Version.ini override, but PrgData keeps
    ''' the assembly-based version.
    ''' </summary>
    Public ProgrammName As String = HerstellerName & " " & ProduktName & " " & ProgrammVersion
    Public ProgrammKurz As String = ProduktKurz & "_" & ProgrammVersion
    Public PrgData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & HerstellerName & "\" & ProduktName & " " & ProgrammVersion
    Public CommonDocs As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)
    Public Specialcolor As Color = Color.FromArgb(40, 154, 210)
    Public sFTPhost As String = "sftp.host.example" : Public sFTPport As Integer = 22
    ''' <summary>
    ''' Remote folder in the form ProduktKurz/version/, so each major version has its own folder on
    ''' the server.
    ''' </summary>
    Public sFTPfolder As String = ProduktKurz & "/" & ProgrammVersion & "/"
    Public sFTPuser As String = "<SFTP_USER>" : Public sFTPpwd As String = "<SFTP_PASSWORD>"

    ''' <summary>
    ''' Reads a window's style bits. IsVerticalScrollBarVisible calls it with GWL_STYLE (-16) and
    ''' masks the result with WS_VSCROLL.
    ''' </summary>
    Private Declare Auto Function GetWindowLong Lib "user32" (ByVal hwnd As IntPtr,
                                                              ByVal nIndex As Int32) As Int32
    Private Const WS_HSCROLL As Int32 = &H100000
    Private Const WS_VSCROLL As Int32 = &H200000
    Private Const GWL_STYLE As Int32 = -&H10

    Public Schriftgroesse As Double

    ''' <summary>
    ''' Timestamp fixed at startup in yyyy-MM-dd - HH:mm:ss form. main writes it to the INI in the
    ''' Windows folder and compares the value read back, so it serves as a marker for that run.
    ''' </summary>
    Public DatumZeit As String = DateTime.Now.ToString("yyyy-MM-dd") & " - " & DateTime.Now.ToString("HH:mm:ss")
    ''' <summary>
    ''' Created with an empty path. main assigns Pfad before the first read or write.
    ''' </summary>
    Public iniWindows As New INIunicode("")
    Public PfadWindows As String
    Public PfadTmp As String
    Public PfadSystem As String
    Public PfadSystem32 As String
    Public PfadSystem64 As String
    Public Is64Bit As Boolean

    ''' <summary>
    ''' Parallel lists: the entry at index i of nListeRes is a resource name, and the same index in
    ''' nListeDat is the file name it is extracted to in PfadTmp.
    ''' </summary>
    Public nListeRes As New ArrayList
    Public nListeDat As New ArrayList

    Public AdminRechte As Boolean = False

    Public PfadStartupPath As String = ""

    Public ProxyType As Integer = 0
    Public ProxyHost As String = ""
    Public ProxyPort As String = ""
    Public ProxyUser As String = ""
    Public ProxyPassword As String = ""

    Public LicOK As Boolean = False
    Public LicStrings As New Dictionary(Of String, String)
    ''' <summary>
    ''' Seven slots (0 to 6). main empties them at start together with LicStrings.
    ''' </summary>
    Public LicInfo(6) As String

    'Undokumentierte Werte
    Public Allpl_PathProgram As String = ""
    Public Allpl_PathProgramData As String = ""
    Public Allpl_PathNet As String = ""
    Public Allpl_PathData As String = ""
    Public Allpl_PathUser As String = ""
    Public Allpl_PathPrjDat As String = ""
    Public Allpl_64isBit As Boolean = False
    Public Allpl_Admin As Boolean = False
    Public Allpl_Workgroup As Boolean = False
    Public Allpl_WorkgroupCheckedOut As Boolean = False
    Public Allpl_NameMachine As String = ""
    Public Allpl_NameUser As String = ""
    Public Allpl_ErrInfo As String = ""
    Public Allpl_Handle As Integer = 0
    ''' <summary>
    ''' Default is the major version as text. main replaces it with the product version of the host
    ''' executable when that file exists.
    ''' </summary>
    Public Allpl_Version As String = ProgrammVersion.ToString

    ''' <summary>
    ''' Folders and build of the list generator. ReplaceStrings inserts them for %lgPRG%, %lgVORL%,
    ''' %lgATTRIB% and %lgGAEB%. They stay empty when the lookups in main fail.
    ''' </summary>
    Public LG_PRG As String = "", LG_DATA As String = "", LG_GAEB As String = "", LG_AE As String = "",
           LG_Version As String = ""

    Sub main()
        ' Any failing step is skipped and startup continues. Only the explicit checks below stop
        ' the program.
        On Error Resume Next

        Dim fExtract As New Form_Extract : fExtract.Show()
        ' The progress bar's Tag serves as a running step counter. Each step adds one and passes
        ' the new total to AddValue.
        fExtract.InfoPB.maximumValue = 1000 : fExtract.InfoPB.Tag = 0
        fExtract.Label1.Text = "Initialisierung ..." : fExtract.Refresh() : Application.DoEvents()

        LicStrings.Clear()

        ' UBound is 6, so all seven LicInfo entries are cleared.
        For i = 0 To UBound(LicInfo)
            LicInfo(i) = ""
        Next

        Application.EnableVisualStyles()
        Cursor.Current = Cursors.WaitCursor

        PfadStartupPath = Application.StartupPath
        If Right(PfadStartupPath, 1) = "\" Then PfadStartupPath = Left(PfadStartupPath, Len(PfadStartupPath) - 1) '\ am Ende wegschneiden

        If Right(PfadStartupPath, 1) = "\" Then PfadStartupPath = Left(PfadStartupPath, Len(PfadStartupPath) - 1) '\ am Ende wegschneiden

        Dim nVers = INIansiDirect.DirectRead(PfadStartupPath & "\Version.ini", "Version", "Version", "", 1024).Trim

        ' A missing or non-numeric version leaves the assembly major version in effect. Only a
        ' numeric value changes ProgrammVersion and the three names derived from it.
        If nVers = "" OrElse IsNumeric(nVers) = False Then
        Else
            ProgrammVersion = CInt(nVers)
            ProgrammName = HerstellerName & " " & ProduktName & " " & ProgrammVersion
            ProgrammKurz = ProduktKurz & "_" & ProgrammVersion
            sFTPfolder = ProduktKurz & "/" & ProgrammVersion & "/"
        End If

        fExtract.Label1.Text = "Verzeichnisse prüfen ." : fExtract.Refresh() : Application.DoEvents()

        PfadWindows = System.Environment.GetEnvironmentVariable("windir")
        If Right(PfadWindows, 1) = "\" Then PfadWindows = Left(PfadWindows, Len(PfadWindows) - 1)

        fExtract.Label1.Text = "Verzeichnisse prüfen .." : fExtract.Refresh() : Application.DoEvents()

        ' On a 64-bit OS, PfadSystem is the 32-bit system folder (SystemX86). Otherwise it is the
        ' normal system folder. The two library copies below target PfadSystem.
        If System.Environment.Is64BitOperatingSystem Then
            PfadSystem = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86)
            Is64Bit = True
        Else
            PfadSystem = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Is64Bit = False
        End If
        If Right(PfadSystem, 1) = "\" Then PfadSystem = Left(PfadSystem, Len(PfadSystem) - 1)

        fExtract.Label1.Text = "Verzeichnisse prüfen ..." : fExtract.Refresh() : Application.DoEvents()

        PfadSystem32 = Environment.GetFolderPath(Environment.SpecialFolder.System)
        If Right(PfadSystem32, 1) = "\" Then PfadSystem32 = Left(PfadSystem32, Len(PfadSystem32) - 1)

        fExtract.Label1.Text = "Verzeichnisse prüfen ... ." : fExtract.Refresh() : Application.DoEvents()

        PfadSystem64 = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86)
        If Right(PfadSystem64, 1) = "\" Then PfadSystem64 = Left(PfadSystem64, Len(PfadSystem64) - 1)

        fExtract.Label1.Text = "Verzeichnisse prüfen ... .." : fExtract.Refresh() : Application.DoEvents()

        PfadTmp = System.IO.Path.GetTempPath
        If Right(PfadTmp, 1) = "\" Then PfadTmp = Left(PfadTmp, Len(PfadTmp) - 1)
        ' Gives a per-product scratch folder inside the user's temp path, e.g. Temp\SETUP_MM_BE.
        ' All resources are extracted there.
        PfadTmp = PfadTmp & "\SETUP_" & ProduktKurz

        fExtract.Label1.Text = "Verzeichnisse prüfen ... ..." : fExtract.Refresh() : Application.DoEvents()

        ' Clears files left in the scratch folder by an earlier run but keeps the folder, so it
        ' can be reused at once.
        DateienBereinigen(False)

        fExtract.Label1.Text = "Verzeichnisse prüfen ... ... ." : fExtract.Refresh() : Application.DoEvents()

        If IO.Directory.Exists(PfadTmp) = False Then IO.Directory.CreateDirectory(PfadTmp)

        fExtract.Label1.Text = "Berechtigungen überprüfen ..." : fExtract.Refresh() : Application.DoEvents()

        Dim nWindowsIdentity As WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim nWindowsPrincipal As WindowsPrincipal = New WindowsPrincipal(nWindowsIdentity)
        AdminRechte = nWindowsPrincipal.IsInRole(WindowsBuiltInRole.Administrator)

        ' Writing into the Windows folder requires elevated rights. The file is named after
        ' ProgrammKurz, e.g. MM_BE_ plus the version, with .ini.
        iniWindows.Pfad = PfadWindows & "\" & ProgrammKurz & ".ini"

        iniWindows.WertSchreiben("Settings", "Version", ProgrammVersion.ToString)
        iniWindows.WertSchreiben("Settings", "SetupDate", DatumZeit)

        ' Two tests must both pass. The process token must be in the Administrators role, and the
        ' SetupDate just written must read back unchanged, which shows the Windows folder was
        ' really writable. Failing either ends the program through beenden.
        If AdminRechte = False Or iniWindows.WertLesen("Settings", "SetupDate", "", 1024) <> DatumZeit Then
            fExtract.Close() : Cursor.Current = Cursors.Default : Application.DoEvents()
            MsgBox("Keine Administratorrechte vorhanden!" & vbCrLf & "Bitte starten Sie den Wizard mit Administratorrechte!", vbOKOnly + vbInformation, ProgrammName)
            beenden()
        End If

        ' Creates the current user's Compatibility Assistant Persisted key if needed and stores
        ' this executable's path there with the value 1.
        Dim nCAssistent As New INIRegistry
        nCAssistent.CreateKey(INIRegistry.ERegistryPossibleRoots.HKEY_CURRENT_USER,
                              "Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Persisted")
        nCAssistent.CreateValue(INIRegistry.ERegistryPossibleRoots.HKEY_CURRENT_USER,
                                "Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Compatibility Assistant\Persisted",
                                Application.ExecutablePath, &H1)

        fExtract.Label1.Text = "Nemetschek Allplan Einstellungen ermitteln ..." : fExtract.Refresh() : Application.DoEvents()

        ' The Allpl_ fields passed here are the ones the later code reads for the host
        ' application's folders. A result of 0 is treated as "version not found" and ends the
        ' program.
        Dim nRes As Integer = GetAllplanPath(ProgrammVersion.ToString, False, False,
                                             Allpl_PathProgram, Allpl_PathProgramData,
                                             Allpl_PathNet, Allpl_PathData,
                                             Allpl_PathUser, Allpl_PathPrjDat,
                                             Allpl_64isBit, Allpl_Admin, Allpl_Workgroup,
                                             Allpl_NameMachine, Allpl_NameUser, Allpl_ErrInfo,
                                             Allpl_WorkgroupCheckedOut, PfadTmp)

        If nRes = 0 Then
            fExtract.Visible = False
            'Zwingende Version
            MsgBox("Allplan " & ProgrammVersion.ToString & " konnte nicht ermittelt werden!", vbInformation, ProgrammName)
            End
        End If

        If IO.File.Exists(Allpl_PathProgram & "\prg\Allplan_" & ProgrammVersion.ToString & ".exe") Then
            Dim Versions_Info = FileVersionInfo.GetVersionInfo(Allpl_PathProgram & "\prg\Allplan_" & ProgrammVersion.ToString & ".exe")
            Allpl_Version = Versions_Info.ProductVersion
        End If

        fExtract.Label1.Text = "syrora ListenGenerator Einstellungen ermitteln ..." : fExtract.Refresh() : Application.DoEvents()

        Dim iniSyroRa As New INIunicode("")
        iniSyroRa.Pfad = PfadWindows & "\syrora.ini"
        ' The list generator's program folder is taken from an INI in the Windows folder. If that
        ' folder does not exist, all LG_ values stay empty.
        LG_PRG = iniSyroRa.WertLesen("ListenGenerator", "AppPath6", "", 1024)

        If IO.Directory.Exists(LG_PRG) = False Then
            LG_PRG = ""
        Else
            iniSyroRa.Pfad = LG_PRG & "\csp.ini"
            LG_DATA = iniSyroRa.WertLesen("ListenGenerator", "Pfad", "", 1024)
            iniSyroRa.Pfad = LG_PRG & "\Version.ini"
            LG_Version = iniSyroRa.WertLesen("Version", "Build", "", 1024)

            ' Falls back to the program folder when the configured data folder is missing, so
            ' %lgVORL% always has a value once LG_PRG is set.
            If IO.Directory.Exists(LG_DATA) = False Then LG_DATA = LG_PRG

            ' The attribute editor and its GAEB path are only looked up when its settings folder
            ' exists under the host's Std path. A GAEB path that does not exist is cleared.
            If IO.Directory.Exists(Allpl_PathNet & "\Std\Reports\deu\syrora AttributEditor\Settings") Then
                LG_AE = Allpl_PathNet & "\Std\Reports\deu\syrora AttributEditor"
                iniSyroRa.Pfad = LG_AE & "\Settings\Definition.ini"
                LG_GAEB = iniSyroRa.WertLesen("GAEB", "Path", "", 1024)
                If IO.Directory.Exists(LG_GAEB) = False Then LG_GAEB = ""
            End If
        End If

        nListeRes.Add("msvbvm50_dll") : nListeDat.Add("msvbvm50.dll")
        nListeRes.Add("ICSharpCode_SharpZipLib_dll") : nListeDat.Add("ICSharpCode.SharpZipLib.dll")
        nListeRes.Add("ChilkatDotNet4_dll") : nListeDat.Add("ChilkatDotNet4.dll")
        nListeRes.Add("SetACL32_exe") : nListeDat.Add("SetACL32.exe")
        nListeRes.Add("SetACL64_exe") : nListeDat.Add("SetACL64.exe")
        nListeRes.Add("Help_pdf") : nListeDat.Add("Help.pdf")

        ' Six files plus one final step give a maximum of 7. The loop advances once per file and
        ' the line after the loop takes the last step.
        fExtract.InfoPB.maximumValue = nListeRes.Count + 1 : fExtract.InfoPB.Tag = 0 : fExtract.Refresh() : Application.DoEvents()

        fExtract.Label1.Text = "Archiv prüfen ..."
        For i = 0 To nListeRes.Count - 1
            fExtract.InfoPB.Tag = CSng(fExtract.InfoPB.Tag) + 1 : fExtract.InfoPB.AddValue(fExtract.InfoPB.Tag) : fExtract.Refresh() : Application.DoEvents()
            ' An existing copy is deleted and then rewritten from the embedded bytes, so the
            ' scratch folder always holds this build's versions. A missing resource makes
            ' DirectCast fail, and the error is skipped for that file only.
            If IO.File.Exists(PfadTmp & "\" & nListeDat(i).ToString) Then IO.File.Delete(PfadTmp & "\" & nListeDat(i).ToString)
            IO.File.WriteAllBytes(PfadTmp & "\" & nListeDat(i).ToString, DirectCast(My.Resources.Res_Wizard.ResourceManager.GetObject(nListeRes(i).ToString), Byte()))
        Next

        fExtract.InfoPB.Tag = CSng(fExtract.InfoPB.Tag) + 1 : fExtract.InfoPB.AddValue(fExtract.InfoPB.Tag) : fExtract.Refresh() : Application.DoEvents()

        Dim sRes As Boolean
        ' Copied into PfadSystem without registration. The result is only printed to the debug
        ' output and does not affect startup.
        sRes = SonderCopy(PfadTmp & "\msvbvm50.dll", PfadSystem & "\msvbvm50.dll", False) : Debug.Print(sRes.ToString)
        sRes = SonderCopy(PfadTmp & "\ICSharpCode.SharpZipLib.dll", PfadSystem & "\ICSharpCode.SharpZipLib.dll", False) : Debug.Print(sRes.ToString)

        ' Registered before the wizard opens, so any assembly the runtime cannot find from here on
        ' is routed to this handler.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf sFTPServer.sFTPeventHandler

        Application.DoEvents()

        fExtract.Close() : Cursor.Current = Cursors.Default

        ' ShowDialog blocks until the wizard closes. Cleanup and exit follow only after that.
        Dim fWizard As New Form_Wizard : fWizard.ShowDialog() : fWizard.Close() : fWizard.Dispose() : fWizard = Nothing

        beenden()
    End Sub
    
    ''' <summary>
    ''' Clears the scratch folder, including the folder itself, then ends the process. End makes
    ''' sure nothing runs after Application.Exit.
    ''' </summary>
    Public Sub beenden()
        On Error Resume Next
        DateienBereinigen(True)

        Application.Exit()
        End
    End Sub

    ''' <summary>
    ''' Deletes only the files directly in PfadTmp, not subfolders. Directory.Delete without
    ''' recursion fails on a folder that still has content, and that error is skipped, so the folder
    ''' remains in that case.
    ''' </summary>
    Public Sub DateienBereinigen(Optional nDeleteFolder As Boolean = True)
        On Error Resume Next

        'Temporäre Dateien löschen
        If IO.Directory.Exists(PfadTmp) = True Then
            For Each File As String In IO.Directory.GetFiles(PfadTmp, "*.*")
                IO.File.Delete(File)
            Next

            If nDeleteFolder = True Then If IO.Directory.Exists(PfadTmp) = True Then IO.Directory.Delete(PfadTmp)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the target exists afterwards. With registration requested, it returns True
    ''' only if registration succeeded or was not needed. A missing source or any exception returns
    ''' False.
    ''' </summary>
    Public Function SonderCopy(ByVal vonFile As String, ByVal nachFile As String, ByVal nRegistrieren As Boolean) As Boolean
        SonderCopy = False
        Try
            Dim nNeu As Boolean = False, nVersion As Boolean

            If IO.File.Exists(vonFile) = False Then Exit Function

            ' A missing target is copied immediately and marked as new. The version comparison
            ' below then sees equal versions and does not copy again.
            If IO.File.Exists(nachFile) = False Then IO.File.Copy(vonFile, nachFile, True) : nNeu = True

            ' Both versions are read before any overwrite below. So the registration check further
            ' down still compares against the target's old version.
            Dim Versions_Nach_Info = FileVersionInfo.GetVersionInfo(nachFile)
            Dim Versions_Von_Info = FileVersionInfo.GetVersionInfo(vonFile)

            ' Versions_Von_Info holds the source file and Versions_Nach_Info the target, so this
            ' copies only when the source is strictly newer. After a first-time copy both describe
            ' the same content, and nothing is copied again.
            If RegCOMServer.VersionsString2VersionsNummer(Versions_Von_Info.FileVersion) > RegCOMServer.VersionsString2VersionsNummer(Versions_Nach_Info.FileVersion) Then
                IO.File.Copy(vonFile, nachFile, True)
            ElseIf LCase(Right(vonFile, Len("Uninstall " & ProgrammName & ".exe"))) = LCase("Uninstall " & ProgrammName & ".exe") Or
                   LCase(Right(vonFile, Len(ProduktKurz & ".ico"))) = LCase(ProduktKurz & ".ico") Then
                If RegCOMServer.VersionsString2VersionsNummer(Versions_Von_Info.FileVersion) >= RegCOMServer.VersionsString2VersionsNummer(Versions_Nach_Info.FileVersion) Then
                    IO.File.Copy(vonFile, nachFile, True)
                End If
            End If

            If nRegistrieren = True Then
                ' Registers when the target was just created or the source is newer than the old
                ' target. Otherwise the file is treated as already registered and counts as
                ' success.
                If nNeu = True Or RegCOMServer.VersionsString2VersionsNummer(Versions_Von_Info.FileVersion) > RegCOMServer.VersionsString2VersionsNummer(Versions_Nach_Info.FileVersion) Then
                    nVersion = True
                    If RegCOMServer.RegisterServer(nachFile, nVersion) = True Then
                        SonderCopy = True
                    End If
                Else
                    SonderCopy = True
                End If
            ElseIf IO.File.Exists(nachFile) = True Then
                SonderCopy = True
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Shortens a path to fit a width by using the label as a measuring tool. It sets the label's
    ''' font and text and reads its Width, so the label is left holding the last tried text. nAbzug
    ''' is subtracted from nLength as a margin first.
    ''' </summary>
    Public Function PathShorten(ByVal nPath As String, ByVal nLength As Integer,
                                ByVal nTextFont As Font, ByVal nLabel As Label,
                                Optional ByVal nAbzug As Integer = 20) As String
        On Error Resume Next

        nPath = nPath.Trim

        nLabel.Font = nTextFont

        nLabel.Text = nPath

        nLength = nLength - nAbzug

        If nLabel.Width < nLength Then Return nPath

        ' A UNC prefix is masked as || so that splitting on \ does not create two empty leading
        ' parts. It is restored in the first segment.
        If Left(nPath, 2) = "\\" Then
            nPath = "||" & Right(nPath, nPath.Length - 2)
        End If

        Dim lpath As String = "", rpath As String = "", nArr() As String, i As Integer
        nArr = nPath.Split("\")
        lpath = nArr(0).Replace("||", "\\")
        rpath = nArr(nArr.Length - 1)
        ' Keeps the first and last segments and adds middle segments from the left while the label
        ' still fits. Example: \\srv\share\a\b\file.txt becomes \\srv\share\...\file.txt if adding
        ' \a no longer fits.
        For i = 1 To nArr.Length - 2
            nLabel.Text = lpath & "\" & nArr(i) & "\...\" & rpath
            If nLabel.Width < nLength Then lpath = lpath & "\" & nArr(i) Else Exit For
        Next

        Return lpath & "\...\" & rpath
    End Function

    Public Function IsVerticalScrollBarVisible(ByVal ctrl As Control) As Boolean
        On Error Resume Next

        If ctrl.IsHandleCreated = False Then Return False
        ' True when the window style has the WS_VSCROLL bit set. A control without a handle
        ' reports False.
        Return Not ((GetWindowLong(ctrl.Handle, GWL_STYLE) And WS_VSCROLL) = 0) 'Check the VScroll bit
    End Function

    ''' <summary>
    ''' Removes double quotes so a value cannot close the quoted arguments built in runSetACLexe
    ''' early.
    ''' </summary>
    Private Function ArgClean(ByVal nValue As String) As String
        Return Replace(nValue, """", "")
    End Function

    ''' <summary>
    ''' Runs the external tool nACLFile to add one access entry (SID and permission) to nPfad of
    ''' type nTyp. The trailing backslash is removed from the path first. Only the logged variant
    ''' can return True. Any error jumps to L0 and returns False.
    ''' </summary>
    Public Function runSetACLexe(ByVal nACLFile As String, ByVal nTyp As String,
                                 ByVal nPfad As String, ByVal nSID As String,
                                 ByVal nPermission As String, ByVal nLog As String, Optional ByRef nLogDelete As Boolean = True) As Boolean
        On Error GoTo L0

        nPfad = Trim(nPfad) : If Right(nPfad, 1) = "\" Then nPfad = Left(nPfad, Len(nPfad) - 1) '\ am Ende wegschneiden

        runSetACLexe = False

        If nLog <> "" Then
            'Log erzeugen
            If IO.File.Exists(nLog) Then IO.File.Delete(nLog)
            If IO.File.Exists(nLog) Then Exit Function

            Dim ACLStartInfo = New ProcessStartInfo()
            ACLStartInfo.FileName = """" & nACLFile & """"
            ACLStartInfo.Arguments = "-on " & """" & Trim(ArgClean(nPfad)) & """" & " -ot " &
                                      Trim(LCase(ArgClean(nTyp))) & " -actn ace -ace " & """" & "n:" & Trim(ArgClean(nSID)) &
                                      ";p:" & Trim(ArgClean(nPermission)) & """" & " -log " & """" & ArgClean(nLog) & """" & " -silent"
            ACLStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ' WaitForExit makes the call synchronous, so the log is complete before it is read.
            Dim ACLprocess = Process.Start(ACLStartInfo)
            ACLprocess.WaitForExit()

            If IO.File.Exists(nLog) Then
                Dim nLogIn As String = ""
                Dim Sr As New System.IO.StreamReader(nLog)
                nLogIn = Sr.ReadToEnd() : Sr.Close() : Sr = Nothing

                ' Success means the log contains the tool's success line, compared
                ' case-insensitively. A log that was never written also leaves the result False.
                If InStr(1, nLogIn, "Run,SetACL finished successfully", CompareMethod.Text) = 0 Then
                    Exit Function
                Else
                    runSetACLexe = True
                End If
            End If

            If nLogDelete = True AndAlso IO.File.Exists(nLog) Then IO.File.Delete(nLog)

        Else
            'OHNE Log
            Dim ACLStartInfo = New ProcessStartInfo()
            ACLStartInfo.FileName = """" & nACLFile & """"
            ACLStartInfo.Arguments = "-on " & """" & Trim(ArgClean(nPfad)) & """" & " -ot " & Trim(LCase(ArgClean(nTyp))) &
                                      " -actn ace -ace " & """" & "n:" & Trim(ArgClean(nSID)) & ";p:" & Trim(ArgClean(nPermission)) & """" & " -silent"
            ACLStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Dim ACLprocess = Process.Start(ACLStartInfo)
            ACLprocess.WaitForExit()
        End If

        Exit Function
L0:
        Return False
    End Function

    ''' <summary>
    ''' Waits about nSekunden while keeping the UI responsive. It sleeps ms milliseconds ms times,
    ''' with ms being the square root of the total. Example: 2 seconds gives round(sqrt(2000)) = 45,
    ''' and 45 × 45 = 2025 ms.
    ''' </summary>
    Public Sub ZeitWarten(ByVal nSekunden As Double)
        On Error Resume Next

        Dim ms As Integer = CInt(Math.Sqrt(nSekunden * 1000))

        For i = 1 To ms
            Threading.Thread.Sleep(ms)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Replaces %name% placeholders case-insensitively: product names when nProduct is set, folders
    ''' when nPath is set. The result is set before On Error, so an error returns the replacements
    ''' made so far. Example: %PRG%\x.dll with Allpl_PathProgram C:\A gives C:\A\Prg\x.dll.
    ''' </summary>
    Public Function ReplaceStrings(ByVal nString As String, ByVal nProduct As Boolean, ByVal nPath As Boolean) As String
        ReplaceStrings = nString
        On Error Resume Next

        If nProduct = True Then
            ReplaceStrings = Replace(ReplaceStrings, "%ProgrammVersion%", ProgrammVersion.ToString, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%HerstellerName%", HerstellerName, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%ProduktName%", ProduktName, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%ProduktKurz%", ProduktKurz, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%ProgrammName%", ProgrammName, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%ProgrammKurz%", ProgrammKurz, 1, -1, CompareMethod.Text)
        End If

        If nPath = True Then
            Dim AppData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            ' Strips a trailing \Roaming, so %ApplicationData% means the parent AppData folder
            ' rather than its Roaming subfolder.
            If Right(AppData, "\Roaming".Length).ToLower = "\Roaming".ToLower Then AppData = Left(AppData, AppData.Length - "\Roaming".Length)
            ReplaceStrings = Replace(ReplaceStrings, "%ApplicationData%", AppData, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%CommonDesktopDirectory%", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory), 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%CommonDocuments%", System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), 1, -1, CompareMethod.Text)
            ' %ProgramFiles% is not contained in %ProgramFilesX86%, and %System% is not contained
            ' in %SystemX86%, because the closing % differs. The order of these lines therefore
            ' does not matter.
            ReplaceStrings = Replace(ReplaceStrings, "%ProgramFiles%", System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%ProgramFilesX86%", System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%System%", System.Environment.GetFolderPath(Environment.SpecialFolder.System), 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%SystemX86%", System.Environment.GetFolderPath(Environment.SpecialFolder.SystemX86), 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%Windows%", System.Environment.GetFolderPath(Environment.SpecialFolder.Windows), 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%PRG%", Allpl_PathProgram & "\Prg", 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%HOT%", Allpl_PathProgram & "\Hot", 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%MENU%", Allpl_PathProgram & "\Menu", 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%ETC%", Allpl_PathProgramData & "\Etc", 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%STD%", Allpl_PathNet & "\Std", 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%PRJ%", Allpl_PathNet & "\Prj", 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%lgPRG%", LG_PRG, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%lgVORL%", LG_DATA, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%lgATTRIB%", LG_AE, 1, -1, CompareMethod.Text)
            ReplaceStrings = Replace(ReplaceStrings, "%lgGAEB%", LG_GAEB, 1, -1, CompareMethod.Text)
        End If
    End Function

    ''' <summary>
    ''' Native kernel32 declarations. The bodies stay empty because DllImport supplies the
    ''' implementation. LoadLibrary passes its file name as an ANSI string.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function LoadLibrary(<[In]><MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As IntPtr

    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function GetModuleHandle(ByVal lpModuleName As String) As IntPtr

    End Function

    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function FreeLibrary(<[In]> ByVal hModule As IntPtr) As Boolean

    End Function

End Module
