Imports Microsoft.VisualBasic.FileIO

' Datei oder Ordner in den Papierkorb verschieben
Public Class FileOperationAPIWrapper
    Public Sub MoveToRecycleBin(ByVal Pfad As String)
        ' On Win32NT the VB FileSystem call sends the item to the recycle bin, while any other
        ' platform uses the trash folders built below.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            If IO.Directory.Exists(Pfad) Then FileSystem.DeleteDirectory(Pfad, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin) Else FileSystem.DeleteFile(Pfad, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
            Return
        End If
        ' Mono löscht dabei endgültig: daher Papierkorb nach freedesktop.org ($XDG_DATA_HOME/Trash)
        Dim Voll = IO.Path.GetFullPath(Pfad.Replace("\", "/")).TrimEnd("/"c)
        Dim Korb = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        ' An unset or empty XDG_DATA_HOME falls back to ~/.local/share under the user profile.
        If Korb = "" Then Korb = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/.local/share"
        Korb &= "/Trash/"
        IO.Directory.CreateDirectory(Korb & "files") : IO.Directory.CreateDirectory(Korb & "info")
        Dim Name = IO.Path.GetFileName(Voll), n = Name, i = 1
        ' A name counts as free only if neither its .trashinfo file nor a file or folder under
        ' files exists, so a second "a.txt" becomes "a.txt.2".
        Do While IO.File.Exists(Korb & "info/" & n & ".trashinfo") OrElse IO.File.Exists(Korb & "files/" & n) OrElse IO.Directory.Exists(Korb & "files/" & n)
            i += 1 : n = Name & "." & i
        Loop
        ' The info file is written before the move, and each path segment is percent-escaped, so
        ' "/home/u/my file" is stored as "/home/u/my%20file".
        IO.File.WriteAllText(Korb & "info/" & n & ".trashinfo", "[Trash Info]" & vbLf & "Path=" & String.Join("/", Voll.Split("/"c).Select(AddressOf Uri.EscapeDataString)) & vbLf & "DeletionDate=" & Now.ToString("s") & vbLf)
        If IO.Directory.Exists(Voll) Then IO.Directory.Move(Voll, Korb & "files/" & n) Else IO.File.Move(Voll, Korb & "files/" & n)
    End Sub
End Class
