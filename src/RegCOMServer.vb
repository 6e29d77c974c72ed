Imports System.Runtime.InteropServices

' Versionsvergleich und Registrierung von COM-Servern
Module RegCOMServer
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function GetProcAddress(ByVal hModule As IntPtr, ByVal procName As String) As IntPtr
    End Function

    ''' <summary>
    ''' DllRegisterServer is called with the stdcall convention; its HRESULT result is 0 on success.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)>
    Private Delegate Function DllRegisterServer() As Integer

    ' "1.2.10.0" -> 1000002000010000000 (je Teil 6 Stellen), leer/Nothing -> 0
    Public Function VersionsString2VersionsNummer(ByVal Version As String) As Decimal
        ' Example: "1.2" gives 1, then 1000002, then 1000002000000, then 1000002000000000000.
        ' Missing parts count as 0, and parts after the fourth are ignored. Val reads leading
        ' digits, so "10a" gives 10. Decimal holds up to 24 digits, more than Long can.
        Dim t = If(Version, "").Split("."c), n As Decimal
        For i = 0 To 3
            n = n * 1000000D + If(i < t.Length, CDec(Val(t(i))), 0D)
        Next
        Return n
    End Function

    ' Registriert die DLL über DllRegisterServer; False, wenn sie nicht geladen werden kann
    Public Function RegisterServer(ByVal Datei As String, ByVal nVersion As Boolean) As Boolean
        Try
            Dim h = LoadLibrary(Datei)
            If h = IntPtr.Zero Then Return False
            Try
                Dim p = GetProcAddress(h, "DllRegisterServer")
                ' If the export is missing, the result is False without any call.
                Return p <> IntPtr.Zero AndAlso Marshal.GetDelegateForFunctionPointer(Of DllRegisterServer)(p)() = 0
            Finally
                ' The library is freed even when the registration call throws.
                FreeLibrary(h)
            End Try
        Catch
            Return False
        End Try
    End Function
End Module
