' Resolves the program, program-data, network, data, project and user folders of one installed
' product version, and reports them through the ByRef parameters of GetAllplanPath. GetAllplanPath
' reads the InstallRoot values from one registry root. For version 2022 and later it may override
' the network path from NetManager.xml, and a CheckedOut.dat file may override it again. Unless
' only basic paths are requested, it then decides workgroup mode and may call
' AllplanUserListeCoded, which runs an external tool and picks the current user's record.
' GetPEArchitecture sets the 64-bit flag from a DLL header, AllplanWait pauses after the tool
' exits, and AllplanDefaultError turns any exception into the text put in nAllpl_ErrInfo.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic

Module Modul_AllplanPfade
    ''' <summary>
    ''' Get all standard directories for your Allplan version.
    ''' </summary>
    ''' <returns>1 = found, 0 = not found, -1 = error (see nAllpl_ErrInfo)</returns>
    Public Function GetAllplanPath(ByVal nRegVersion As String, ByVal nOnlyBasic As Boolean, ByVal nReadUsr As Boolean, ByRef nAllpl_PathProgram As String, ByRef nAllpl_PathProgramData As String, ByRef nAllpl_PathNet As String, ByRef nAllpl_PathData As String, ByRef nAllpl_PathUser As String, ByRef nAllpl_PathPrjDat As String, ByRef nAllpl_64isBit As Boolean, ByRef nAllpl_Admin As Boolean, ByRef nAllpl_Workgroup As Boolean, ByRef nAllpl_NameMachine As String, ByRef nAllpl_NameUser As String, ByRef nAllpl_ErrInfo As String, ByRef nAllpl_WorkgroupCheckedOut As Boolean, ByVal nTempDirforBatches As String) As Integer
        ' The preset -1 survives only when an exception reaches the outer Catch, because every
        ' other path assigns 0 or 1 before leaving.
        GetAllplanPath = -1

        Try
            'Deklarationen

            Dim sProgDrive As String = ""
            ' Drive and path parts are kept in separate variables because the registry holds them
            ' as separate values; each pair is concatenated only when the outputs are built.
            Dim sPathP As String = ""
            Dim sPathPData As String = ""
            Dim sPathPDataPath As String = ""
            Dim sNetDrive As String = ""
            Dim sNetPath As String = ""
            Dim sDataDrive As String = ""
            Dim sDataPath As String = ""
            Dim sAllplanUser As String = ""

            ' Every QueryValue call passes "" as its last argument, and the code below treats an
            ' empty result as a missing value.
            Dim INI_Reg As New INIRegistry

            ' This second drive-plus-path concatenation is used only to locate the etc folder; the
            ' returned program-data path is built later from sPathPData and sPathPDataPath.
            Dim sAllplan_PathProgramData As String = ""
            Dim sAllplan_PathETC As String = ""

            ' LM\Software\Nemetschek\Allplan\2018.0\InstallRoot\ProgramDrive  "\"
            ' LM\Software\Nemetschek\Allplan\2018.0\InstallRoot\ProgramPath   "Allplan\2018"

            If INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                                  "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDrive", "") <> "" Then
                ' If other values under this key are empty, they are not taken from the WOW64
                ' root; the completeness check after the NetManager step catches them.
                sProgDrive = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDrive", "")
                sPathP = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramPath", "")
                'PData
                sPathPData = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataDrive", "")
                sPathPDataPath = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataPath", "")
                sNetDrive = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "NetDrive", "")
                sNetPath = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "NetPath", "")
                sDataDrive = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "DataDrive", "")
                sDataPath = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "DataPath", "")
                'PData
                sAllplan_PathProgramData = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "Software\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataDrive", "") _
                  & INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "Software\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataPath", "")
            Else
                ' The HKEY_LOCAL_MACHINE_WOW64 root is read only when ProgramDrive under
                ' HKEY_LOCAL_MACHINE is empty. One root supplies all values, and they are never
                ' mixed.
                If INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                    "Software\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDrive", "") <> "" Then
                    sProgDrive = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDrive", "")
                    sPathP = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramPath", "")
                    sPathPData = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataDrive", "")
                    sPathPDataPath = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataPath", "")
                    sNetDrive = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "NetDrive", "")
                    sNetPath = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "NetPath", "")
                    sDataDrive = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "DataDrive", "")
                    sDataPath = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "DataPath", "")
                    sAllplan_PathProgramData = INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "Software\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataDrive", "") _
                        & INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                        "Software\Nemetschek\Allplan\" & nRegVersion & ".0\InstallRoot", "ProgramDataPath", "")
                Else
                    ' Neither root has a ProgramDrive for this version, so it counts as not
                    ' installed: 0 is returned and no ByRef output has been touched.
                    GetAllplanPath = 0
                    Exit Function
                End If
            End If

            ' The etc folder lies under program data when that is known, and otherwise under the
            ' program drive and path. For example, ProgramDataDrive "D:" with ProgramDataPath
            ' "\Data" gives "D:\Data\etc".
            If sAllplan_PathProgramData = "" Then
                sAllplan_PathETC = sProgDrive & sPathP & "\etc"
            Else
                sAllplan_PathETC = sAllplan_PathProgramData & "\etc"
            End If

            ' Kept as the text "0" or "1", mirroring the Active element; it stays "0" before
            ' version 2022 or when NetManager.xml is absent, and it is read later only in the
            ' 2022+ workgroup decision.
            Dim ScanAllplanNetManagerActive As String = "0"

            ' CLng raises on a non-numeric version string, which ends in the outer Catch with
            ' result -1.
            If CLng(nRegVersion) >= 2022 Then
                If IO.File.Exists(sAllplan_PathETC & "\NetManager.xml") Then
                    Dim sNetDriveNew As String = ""

                    sNetDriveNew = sNetDrive & sNetPath

                    ScanAllplanNetManagerActive = "0"
                    Dim xml_doc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
                    xml_doc.PreserveWhitespace = False

                    ' A malformed XML file raises here and likewise ends in the outer Catch.
                    xml_doc.Load(sAllplan_PathETC & "\NetManager.xml")
                    Dim xml_node As System.Xml.XmlNode

                    xml_node = xml_doc.SelectSingleNode("//AllplanNetManagerSettings/Path")
                    sNetDriveNew = Trim(xml_node.InnerText)

                    ' A UNC path is split after its share name. For "\\srv\share\net" (length 15)
                    ' the two InStr calls give 6 and then 12, so sNetDrive becomes "\\srv\share"
                    ' and sNetPath becomes Right(..., 4) = "\net".
                    If Left(sNetDriveNew, 2) = "\\" Then 'Netpfad
                        Dim i As Integer = InStr(3, sNetDriveNew, "\", CompareMethod.Text)
                        i = InStr(i + 1, sNetDriveNew, "\", CompareMethod.Text)
                        sNetDrive = Left(sNetDriveNew, i - 1)
                        sNetPath = Right(sNetDriveNew, Len(sNetDriveNew) - i + 1)
                    Else
                        ' A drive-letter path such as "D:\Net\Data" gives the drive "D:" and the
                        ' path "\Net\Data". Any other form leaves the registry values untouched.
                        If Mid(sNetDriveNew, 2, 2) = ":\" Then
                            sNetDrive = Left(sNetDriveNew, 2)
                            sNetPath = Right(sNetDriveNew, Len(sNetDriveNew) - 2)
                        End If
                    End If

                    xml_node = xml_doc.SelectSingleNode("//AllplanNetManagerSettings/Active")
                    ' Only the exact text "1", after trimming, switches the flag on.
                    If Trim(xml_node.InnerText) = "1" Then ScanAllplanNetManagerActive = "1"

                    xml_node = Nothing
                    xml_doc = Nothing
                End If
            End If

            ' All eight parts are required. This check runs after the NetManager step, so a Path
            ' from NetManager.xml can fill network values that were empty in the registry.
            If sProgDrive = "" OrElse sPathP = "" OrElse sPathPData = "" OrElse sPathPDataPath = "" _
               OrElse sNetDrive = "" OrElse sNetPath = "" OrElse sDataDrive = "" OrElse sDataPath = "" Then
                GetAllplanPath = 0
                Exit Function
            End If

            nAllpl_PathProgram = sProgDrive & sPathP
            ' The program folder is the parent of ProgramDrive plus ProgramPath, so "C:\Apps\2018"
            ' becomes "C:\Apps"; later checks expect a PRG subfolder under this parent.
            nAllpl_PathProgram = IO.Directory.GetParent(nAllpl_PathProgram).FullName
            nAllpl_PathProgramData = sPathPData & sPathPDataPath
            nAllpl_PathNet = sNetDrive & sNetPath
            ' Debug.Print is compiled only into debug builds and has no effect on any result.
            Debug.Print(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)) 'C:\ProgramData
            ' The per-version CheckedOut.dat under the common application-data folder, when
            ' present, replaces the network path with its first line.
            Dim nAllpl_PathProgramDataCheckedOutDat As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Nemetschek\Allplan\" & nRegVersion & "\CheckedOut.dat"
            If IO.File.Exists(nAllpl_PathProgramDataCheckedOutDat) Then
                ' The file is read as UTF-16 (Encoding.Unicode), and only its first line counts.
                Dim sCheckedOutPath As String = IO.File.ReadAllLines(nAllpl_PathProgramDataCheckedOutDat, System.Text.Encoding.Unicode)(0)
                sCheckedOutPath = sCheckedOutPath.Trim
                If Left(sCheckedOutPath, 2) = "\\" Then 'Netpfad
                    ' Dropping the leading "\\" lets Split return server, share and subfolders:
                    ' "\\srv\share\a\b" gives {"srv", "share", "a", "b"}.
                    sCheckedOutPath = Right(sCheckedOutPath, sCheckedOutPath.Length - 2)
                    Dim mText() As String
                    mText = Split(sCheckedOutPath, "\", -1, CompareMethod.Text)
                    Try
                        Dim objWMIService As Object
                        ' Queries the server's WMI share list to turn the share name into that
                        ' server's local folder. A share "share" with Path "E:\Data" yields
                        ' "E:\Data\a\b". The late-bound calls compile only because Option Strict
                        ' is Off. Any WMI failure is swallowed, which leaves the earlier network
                        ' path and the checked-out flag unchanged.
                        objWMIService = GetObject("winmgmts://" & mText(0) & "/root/cimv2")
                        Dim colShares As Object
                        Dim objShare As Object
                        colShares = objWMIService.ExecQuery("Select * from Win32_Share")
                        For Each objShare In colShares
                            ' Share names are compared trimmed and case-insensitively, and the
                            ' first match wins.
                            If objShare.Name.ToString.Trim.ToLower = mText(1).Trim.ToLower Then
                                nAllpl_PathNet = objShare.Path.ToString
                                Dim i As Integer
                                For i = 2 To UBound(mText)
                                    nAllpl_PathNet = nAllpl_PathNet & "\" & mText(i).Trim
                                Next
                                nAllpl_WorkgroupCheckedOut = True
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                Else
                    ' A non-UNC first line is used verbatim, and in this case
                    ' nAllpl_WorkgroupCheckedOut is not set.
                    nAllpl_PathNet = sCheckedOutPath
                End If
            End If
            nAllpl_PathData = sDataDrive & sDataPath
            ' The default user folder is the version's local folder under the Documents folder; in
            ' workgroup mode a user record may replace it.
            nAllpl_PathUser = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\Nemetschek\Allplan\" & nRegVersion & "\Usr\Local"
            ' The project path follows the final network path, including any CheckedOut.dat
            ' override, and becomes its Net subfolder in workgroup mode.
            nAllpl_PathPrjDat = nAllpl_PathNet & "\Prj"
            ' These defaults describe a single local installation; only the workgroup branch below
            ' overwrites machine, user and admin.
            nAllpl_64isBit = True
            nAllpl_Admin = True
            nAllpl_NameMachine = "localhost"
            nAllpl_NameUser = "Local"
            nAllpl_Workgroup = False
            ' Bitness is read only when the DLL exists, and otherwise stays True. A result of 32,
            ' or 0 for an unreadable header, both give False.
            If System.IO.File.Exists(nAllpl_PathProgram & "\PRG\NemAll_AllplanComServer10.dll") Then
                If GetPEArchitecture(nAllpl_PathProgram & "\PRG\NemAll_AllplanComServer10.dll") = 64 Then
                    nAllpl_64isBit = True
                Else
                    nAllpl_64isBit = False
                End If
            End If

            ' With nOnlyBasic the function stops here, so workgroup stays False and user and admin
            ' keep their defaults even when a Net folder exists.
            If nOnlyBasic = True Then
                GetAllplanPath = 1
                Exit Function
            End If

            ' Workgroup mode requires a Net subfolder of the network path. From 2022 on it follows
            ' the Active element read earlier; before that it follows the InstallTrace NETMANAGER
            ' registry value.
            If System.IO.Directory.Exists(nAllpl_PathNet & "\Net") Then
                If CLng(nRegVersion) >= 2022 Then
                    If ScanAllplanNetManagerActive = "1" Then
                        nAllpl_Workgroup = True
                    Else
                        nAllpl_Workgroup = False
                    End If
                Else
                    ' Workgroup mode is set when either root holds "on" in any letter case; both
                    ' roots must differ from "on" to turn it off.
                    If INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallTrace", "NETMANAGER", "").ToLower <> "on" _
                    AndAlso INI_Reg.QueryValue(INIRegistry.ERegistryPossibleRoots.HKEY_LOCAL_MACHINE_WOW64, _
                    "SOFTWARE\Nemetschek\Allplan\" & nRegVersion & ".0\InstallTrace", "NETMANAGER", "").ToLower <> "on" Then
                        nAllpl_Workgroup = False
                    Else
                        nAllpl_Workgroup = True
                    End If
                End If
                ' Even with workgroup mode on, both data.cfg and user.cfg must exist before the
                ' project path moves to Net and any user data is read.
                If nAllpl_Workgroup = True AndAlso _
                    IO.File.Exists(nAllpl_PathNet & "\Net\data.cfg") AndAlso _
                    IO.File.Exists(nAllpl_PathNet & "\Net\user.cfg") Then
                    nAllpl_PathPrjDat = nAllpl_PathNet & "\Net"
                    Dim lFile As IO.StreamReader
                    ' data.cfg is read whole as UTF-16, and the machine name is the trimmed text
                    ' before its first backslash: "PC1\share" gives "PC1". Without a backslash the
                    ' name stays "localhost".
                    lFile = New IO.StreamReader(nAllpl_PathPrjDat & "\data.cfg", System.Text.Encoding.Unicode)
                    sAllplanUser = lFile.ReadToEnd
                    lFile.Close()
                    Dim i As Integer
                    For i = 1 To Len(sAllplanUser)
                        If Mid(sAllplanUser, i, 1) = "\" Then
                            nAllpl_NameMachine = Left(sAllplanUser, i - 1).Trim
                            Exit For
                        End If
                    Next

                    ' Reading the user record runs an external program and writes files in
                    ' nTempDirforBatches, so it happens only when nReadUsr is True.
                    If nReadUsr = True Then
                        sAllplanUser = AllplanUserListeCoded(nRegVersion, nAllpl_PathProgram, _
                                       nAllpl_PathPrjDat, _
                                       True, nTempDirforBatches)

                        ' Admin is reset before parsing, and only a third field of "1" sets it
                        ' again. When the split gives fewer than five fields, for example for an
                        ' empty result, name and path keep their defaults and admin stays False.
                        nAllpl_Admin = False
                        Dim sUsr() As String = Split(sAllplanUser, "|", -1, CompareMethod.Text)
                        If sUsr.Length >= 5 Then
                            nAllpl_NameUser = sUsr(1)
                            nAllpl_PathUser = sUsr(5)
                            If sUsr(2) = "1" Then nAllpl_Admin = True
                        End If
                    End If

                End If
            End If

            ' Reached by every path that did not return early and did not raise.
            GetAllplanPath = 1
        Catch ex As Exception
            ' The result stays -1, and ByRef outputs assigned before the exception keep their new
            ' values.
            nAllpl_ErrInfo = AllplanDefaultError(ex)
        End Try

    End Function

#Region "Get Something"

    ''' <summary>
    ''' Reads the first 16-bit value and requires 23117. The stream is then at offset 2, so seeking
    ''' 58 forward reaches offset 60, where a 32-bit value gives the absolute position of a 32-bit
    ''' signature that must equal 17744. After skipping 20 more bytes it reads a 16-bit value: 267
    ''' maps to 32, 523 to 64, and anything else, or any IO error, to 0.
    ''' </summary>
    Private Function GetPEArchitecture(ByVal pFilePath As String) As Integer
        Dim hFile As IO.FileStream
        Dim lReader As IO.BinaryReader
        Dim peArchitecture As UShort
        Try
            hFile = New IO.FileStream(pFilePath, IO.FileMode.Open, IO.FileAccess.Read)
            lReader = New IO.BinaryReader(hFile)
            If lReader.ReadUInt16() <> 23117 Then
                Return 0
            Else
                hFile.Seek(58, IO.SeekOrigin.Current)
                hFile.Seek(lReader.ReadUInt32(), IO.SeekOrigin.Begin)
                If lReader.ReadUInt32() <> 17744 Then
                    Return 0
                Else
                    hFile.Seek(20, IO.SeekOrigin.Current)
                    peArchitecture = lReader.ReadUInt16()
                    If peArchitecture = 267 Then
                        Return 32
                    ElseIf peArchitecture = 523 Then
                        Return 64
                    Else
                        Return 0
                    End If
                End If
            End If
        Catch ex As Exception
            Return 0
        Finally
            ' Closing the BinaryReader also closes the FileStream it wraps.
            If lReader IsNot Nothing Then lReader.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs putuser.exe to write user.txt and turns each usable line into a seven-field,
    ''' pipe-separated record. Multiple records are joined by NullChar. With nShowOnlyActiveUser,
    ''' only the first record flagged as the current Windows user is returned. If the tool produced
    ''' output but no record qualified, a fallback record is returned.
    ''' </summary>
    Private Function AllplanUserListeCoded(ByVal nRegVersion As String, _
                                           ByVal nAllpl_PathProgram As String, _
                                           ByVal nAllpl_PathPrjDat As String, _
                                       ByVal nShowOnlyActiveUser As Boolean, _
                                       ByVal nTempDirforBatches As String) As String

        ' Any failing statement is skipped, so errors never reach GetAllplanPath; the caller
        ' receives whatever text was built so far.
        On Error Resume Next

        AllplanUserListeCoded = ""
        Dim sReader As String = ""

        ' A stale user.txt is removed first, so that the existence check after the tool runs
        ' reflects only this run's output.
        If IO.File.Exists(nTempDirforBatches & "\user.txt") Then
            IO.File.Delete(nTempDirforBatches & "\user.txt")
        End If

        If Not IO.File.Exists(nTempDirforBatches & "\user.txt") AndAlso _
           IO.File.Exists(nAllpl_PathProgram & "\PRG\putuser.exe") Then

            Dim myProcess As Process
            Dim processStartInfo As New ProcessStartInfo

            processStartInfo.FileName = """" & _
                                        nAllpl_PathProgram & "\PRG\putuser.exe"""

            processStartInfo.Arguments = "-o """ & _
                                        nTempDirforBatches & "\user.txt"""

            processStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            myProcess = System.Diagnostics.Process.Start(processStartInfo)
            myProcess.WaitForExit()
            ' After the process exits, an extra quarter second passes, with message processing,
            ' before the output file is checked.
            AllplanWait(0.25)
            If IO.File.Exists(nTempDirforBatches & "\user.txt") Then

                Dim cAllplanUser As New ArrayList
                Dim sReaderPrjData As IO.StreamReader
                Dim sReaderUser As IO.StreamReader
                ' Non-empty trimmed lines of data.cfg are collected only to expand bare server
                ' names in the user paths below.
                sReaderPrjData = New IO.StreamReader(nAllpl_PathPrjDat & "\" & "data.cfg", _
                                    System.Text.Encoding.Unicode)
                sReader = sReaderPrjData.ReadLine
                Do Until sReader Is Nothing
                    If sReader.Trim <> "" Then
                        cAllplanUser.Add(sReader.Trim)
                    End If
                    sReader = sReaderPrjData.ReadLine
                Loop
                sReaderPrjData.Close()

                sReaderUser = New IO.StreamReader(nTempDirforBatches & "\user.txt", _
                                    System.Text.Encoding.Unicode)

                sReader = sReaderUser.ReadLine
                Do Until sReader Is Nothing
                    Dim nValue0, nValue1, nValue2, nValue3, nValue4, nValue5, nValue9 As String
                    Dim nSplt() As String
                    If sReader.Trim <> "" Then

                        ' Appending "|0" gives every line a default seventh field. "a|b|c|d|e|f"
                        ' becomes seven items with UBound 6, so it is used with "0" as the flag. A
                        ' line with seven fields of its own keeps its own flag, and lines with
                        ' fewer than six fields are skipped.
                        nSplt = Split(sReader.Trim & "|0", "|", -1, CompareMethod.Text)
                        If UBound(nSplt) < 6 Then
                        Else

                            nValue0 = nSplt(0).Trim
                            nValue1 = nSplt(1).Trim
                            nValue2 = nSplt(2).Trim
                            nValue3 = nSplt(3).Trim
                            nValue4 = nSplt(4).Trim
                            nValue5 = nSplt(5).Trim
                            nValue9 = nSplt(6).Trim

                            If InStr("xxx" & nValue3 & "xxx", "\", CompareMethod.Text) > 0 Then
                                For i As Integer = nValue3.Length To 1 Step -1
                                    If Mid(nValue3, i, 1) = "\" Then
                                        nValue3 = Right(nValue3, nValue3.Length - i).Trim
                                        Exit For
                                    End If
                                Next
                            End If

                            ' "local" in any case becomes the Documents-based folder only for the
                            ' current Windows user; for other users it stays "local".
                            If nValue5.ToLower = "local".ToLower Then
                                If nValue3.ToLower = System.Environment.UserName.Trim.ToLower Then
                                    nValue5 = System.Environment.GetFolderPath(System.Environment. _
                                    SpecialFolder.Personal) & "\Nemetschek\Allplan\" & nRegVersion & "\Usr\Local"
                                End If
                            Else
                                If Right(nValue5, ("\Usr\" & nValue1).Length).ToLower = ("\Usr\" & nValue1).ToLower Then
                                    nValue5 = nValue5
                                ElseIf InStr(1, nValue5, "\", CompareMethod.Text) > 0 Then
                                    nValue5 = nValue5 & "\Usr\" & nValue1
                                Else
                                    For i As Integer = 0 To cAllplanUser.Count - 1
                                        If Left(cAllplanUser.Item(i).ToString, nValue5.Length).ToLower = nValue5.ToLower Then
                                            nValue5 = "\\" & nValue5 & _
                                                      Right(cAllplanUser.Item(i). _
                                                      ToString, cAllplanUser.Item(i).ToString.Length - nValue5.Length).Trim & _
                                                      "\Usr\" & nValue1
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            ' The seventh field is forced to "1" when field 3 equals the current
                            ' Windows user, compared trimmed and case-insensitively; otherwise it
                            ' keeps the tool's value or the appended "0".
                            If nValue3.ToLower = System.Environment.UserName.Trim.ToLower Then
                                nValue9 = "1"
                            End If
                            ' In active-only mode the first flagged record is the whole result and
                            ' reading stops; otherwise every record is appended after a NullChar.
                            If nShowOnlyActiveUser = True Then
                                If nValue9 = "1" Then
                                    AllplanUserListeCoded = nValue0 & "|" & nValue1 & "|" & nValue2 & "|" & _
                                              nValue3 & "|" & nValue4 & "|" & nValue5 & "|" & nValue9
                                    Exit Do
                                End If
                            Else
                                If AllplanUserListeCoded = "" Then
                                    AllplanUserListeCoded = nValue0 & "|" & nValue1 & "|" & nValue2 & "|" & _
                                              nValue3 & "|" & nValue4 & "|" & nValue5 & "|" & nValue9
                                Else
                                    AllplanUserListeCoded = AllplanUserListeCoded & ControlChars.NullChar & nValue0 & "|" & nValue1 & "|" & nValue2 & "|" & _
                                              nValue3 & "|" & nValue4 & "|" & nValue5 & "|" & nValue9
                                End If
                            End If
                        End If
                    End If
                    sReader = sReaderUser.ReadLine
                Loop
                sReaderUser.Close()

                If AllplanUserListeCoded = "" Then
                    ' This fallback applies only when the tool wrote user.txt but no record
                    ' qualified. Its six fields let GetAllplanPath read "sysadm" as the name, "1"
                    ' as admin and the Documents-based folder as the path.
                    AllplanUserListeCoded = "0|sysadm|1|" & _
                              System.Environment.UserName.Trim & _
                              "||" & System.Environment.GetFolderPath(System.Environment.SpecialFolder. _
                              Personal) & "\Nemetschek\Allplan\" & nRegVersion & "\Usr\Local"

                End If

            End If
            ' user.txt is removed after parsing. userinfo.txt is deleted and then written through
            ' _WriteRead.txt_WriteAll with a header line and the records, with NullChar separators
            ' replaced by line breaks.
            If IO.File.Exists(nTempDirforBatches & "\user.txt") Then
                IO.File.Delete(nTempDirforBatches & "\user.txt")
            End If
            If IO.File.Exists(nTempDirforBatches & "\userinfo.txt") Then
                IO.File.Delete(nTempDirforBatches & "\userinfo.txt")
            End If
            _WriteRead.txt_WriteAll(nTempDirforBatches & "\userinfo.txt", "===putuser====" & ControlChars.NewLine, False, True)
            _WriteRead.txt_WriteAll(nTempDirforBatches & "\userinfo.txt", Replace(AllplanUserListeCoded, ControlChars.NullChar, ControlChars.NewLine, 1, -1, CompareMethod.Text), True, True)

        End If

    End Function

    ''' <summary>
    ''' Polls in 100 ms sleeps and calls Application.DoEvents between them, so the actual wait
    ''' rounds up. For 0.25 s the remaining time goes 150, 50 and then -50 ms, which gives three
    ''' sleeps of about 300 ms. A zero or negative value does not sleep.
    ''' </summary>
    Private Sub AllplanWait(ByVal nSeconds As Double)
        Dim Ende As Date = Now.AddSeconds(nSeconds)

        Do While (Ende - Now).TotalMilliseconds > 0
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Each frame with a line number overwrites the text, so the last such frame in the trace is
    ''' reported. Without line information the result is the message alone.
    ''' </summary>
    Private Function AllplanDefaultError(ByVal ex As Exception) As String
        ' Errors inside are suppressed, so the caller always receives at least the message-only
        ' text set on the next line.
        On Error Resume Next

        AllplanDefaultError = ControlChars.NewLine & ControlChars.NewLine & ex.Message
        Dim trace As New System.Diagnostics.StackTrace(ex, True)

        For Each frame As System.Diagnostics.StackFrame In trace.GetFrames()
            If (frame.GetFileLineNumber() > 0) Then
                ' Produces two line breaks, then "Code:", a tab and the bare file name, then
                ' "Line:", a tab and the number, then the exception message.
                AllplanDefaultError = ControlChars.NewLine & ControlChars.NewLine & _
                          "Code: " & vbTab & System.IO.Path.GetFileName((frame.GetFileName())) & ControlChars.NewLine & _
                          "Line: " & vbTab & frame.GetFileLineNumber() & ControlChars.NewLine & _
                          ex.Message
            End If
        Next

    End Function
#End Region

End Module
