' Prüfen, ob ein Programm läuft
Module _AppRunning
    Public Enum eActionState
        DoNothing
    End Enum

    ' True, solange ein Prozess dieser Exe läuft (nVollerPfad: Exe mit Pfad vergleichen); Handle = Hauptfenster
    Public Function IsAppRunning(ByVal Exe As String, ByVal nVollerPfad As Boolean, ByVal Aktion As eActionState, ByRef Handle As Integer) As Boolean
        For Each p In Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(Exe))
            If nVollerPfad AndAlso Not String.Equals(p.MainModule.FileName, Exe, StringComparison.OrdinalIgnoreCase) Then Continue For
            Handle = p.MainWindowHandle.ToInt32
            Return True
        Next
        Return False
    End Function
End Module
