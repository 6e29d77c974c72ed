' Einen Wert direkt aus einer INI-Datei lesen (Kodierung nach BOM)
Module INIunicodeDirect
    Public Function DirectRead(ByVal Datei As String, ByVal Sektion As String, ByVal Schluessel As String, ByVal Standard As String, ByVal Laenge As Integer) As String
        Return New INIunicode(Datei).WertLesen(Sektion, Schluessel, Standard, Laenge)
    End Function
End Module
