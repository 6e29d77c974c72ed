Imports ICSharpCode.SharpZipLib.Zip

' Zip-Archive prüfen und entpacken (leeres Passwort: keins)
Module ZipServer
    ' < 0: Archiv nicht lesbar oder fehlerhaft, sonst Anzahl der Einträge
    Public Function ZipCheck(ByVal Archiv As String, ByVal Passwort As String, ByVal TempPfad As String) As Long
        ' A missing file, a wrong password or a damaged archive all end in -1.
        Try
            Using z = Oeffnen(Archiv, Passwort)
                ' TestArchive(True) also reads the entry data and checks it against the stored
                ' CRCs. Count includes directory entries.
                If z.TestArchive(True) Then Return z.Count
            End Using
        Catch
        End Try
        Return -1
    End Function

    ' Einen Eintrag (Groß-/Kleinschreibung und / \ egal) nach Ziel schreiben: < 0 Fehler, 0 nicht vorhanden, 1 geschrieben
    Public Function ZipExtractFile(ByVal Archiv As String, ByVal Passwort As String, ByVal Ziel As String, ByVal Eintrag As String) As Long
        Try
            Using z = Oeffnen(Archiv, Passwort)
                For Each e As ZipEntry In z
                    ' The first matching file entry wins: "Ordner/Datei.txt" matches
                    ' "ordner\datei.txt". Directory entries never match.
                    If e.IsFile AndAlso String.Equals(e.Name.Replace("/", "\"), Eintrag.Replace("/", "\"), StringComparison.OrdinalIgnoreCase) Then
                        ' File.Create overwrites an existing target; an error during the copy
                        ' leaves a partial file and returns -1.
                        Using s = z.GetInputStream(e), f = IO.File.Create(Ziel)
                            s.CopyTo(f)
                        End Using
                        Return 1
                    End If
                Next
            End Using
            Return 0
        Catch
            Return -1
        End Try
    End Function

    ' Namen der Dateieinträge wie gespeichert (mit /)
    Public Function ZipGetFiles(ByVal Archiv As String, ByVal Passwort As String) As Array
        Dim Liste As New List(Of String)
        Try
            Using z = Oeffnen(Archiv, Passwort)
                For Each e As ZipEntry In z
                    If e.IsFile Then Liste.Add(e.Name)
                Next
            End Using
        Catch
        End Try
        ' If reading fails partway, the names collected so far are returned; if the archive cannot
        ' be opened, the array is empty.
        Return Liste.ToArray
    End Function

    Private Function Oeffnen(ByVal Archiv As String, ByVal Passwort As String) As ZipFile
        Oeffnen = New ZipFile(Archiv)
        ' In Visual Basic, Nothing compares equal to "", so a password that is Nothing also leaves
        ' the archive without one.
        If Passwort <> "" Then Oeffnen.Password = Passwort
    End Function
End Module
