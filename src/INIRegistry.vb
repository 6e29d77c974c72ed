Imports Microsoft.Win32

' Registrierung lesen und schreiben
Public Class INIRegistry
    ''' <summary>
    ''' Wurzel turns each of these values into the base key that all the public methods open their
    ''' subkeys under.
    ''' </summary>
    Public Enum ERegistryPossibleRoots
        HKEY_CURRENT_USER
        HKEY_LOCAL_MACHINE
        HKEY_LOCAL_MACHINE_WOW64  ' LOCAL_MACHINE in der anderen Ansicht (32 <-> 64 Bit)
    End Enum

    ' Wert als Text, fehlt Schlüssel oder Wert: Standard
    Public Function QueryValue(ByVal Root As ERegistryPossibleRoots, ByVal Schluessel As String, ByVal Name As String, ByVal Standard As String) As String
        ' When the key is missing, ?. yields Nothing, so a missing key and a missing value both
        ' return Standard.
        Dim w = Wurzel(Root).OpenSubKey(Schluessel)?.GetValue(Name)
        Return If(w Is Nothing, Standard, w.ToString)
    End Function

    Public Sub CreateKey(ByVal Root As ERegistryPossibleRoots, ByVal Schluessel As String)
        ' CreateSubKey opens the key if it already exists, so the call is harmless on an existing
        ' key.
        Wurzel(Root).CreateSubKey(Schluessel).Close()
    End Sub

    ' Integer wird als DWORD, Text als REG_SZ geschrieben
    Public Sub CreateValue(ByVal Root As ERegistryPossibleRoots, ByVal Schluessel As String, ByVal Name As String, ByVal Wert As Object)
        Using k = Wurzel(Root).CreateSubKey(Schluessel)
            k.SetValue(Name, Wert)
        End Using
    End Sub

    Private Function Wurzel(ByVal Root As ERegistryPossibleRoots) As RegistryKey
        If Root = ERegistryPossibleRoots.HKEY_CURRENT_USER Then Return Registry.CurrentUser
        If Root = ERegistryPossibleRoots.HKEY_LOCAL_MACHINE Then Return Registry.LocalMachine
        ' Any value other than the first two lands here: a 64-bit process opens the 32-bit view,
        ' and a 32-bit process opens the 64-bit view.
        Return RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, If(Environment.Is64BitProcess, RegistryView.Registry32, RegistryView.Registry64))
    End Function
End Class
