' INI-Datei lesen und schreiben (Namen ohne Groß-/Kleinschreibung wie bei Windows)
Public Class INIunicode
    ''' <summary>
    ''' Path of the INI file; each WertLesen and WertSchreiben call reads and parses the file again,
    ''' so nothing is kept between calls.
    ''' </summary>
    Public Pfad As String

    Public Sub New(ByVal nPfad As String)
        Pfad = nPfad
    End Sub

    ' Wert lesen, fehlt Datei, Sektion oder Schlüssel: Standard
    Public Function WertLesen(ByVal Sektion As String, ByVal Schluessel As String, ByVal Standard As String, ByVal Laenge As Integer) As String
        Try
            Dim Zeilen As New List(Of String), BOM, Ende As Integer
            Lesen(Zeilen, BOM)
            Dim i = Suchen(Zeilen, Sektion, Schluessel, Ende)
            ' The value is the text after the first '=', trimmed and cut to Laenge characters:
            ' "Port = 8080 " with Laenge 2 gives "80". A missing file, or a negative Laenge that
            ' makes Left throw, ends in the Catch and returns Standard.
            If i >= 0 Then Return Left(Zeilen(i).Substring(Zeilen(i).IndexOf("="c) + 1).Trim, Laenge)
        Catch
        End Try
        Return Standard
    End Function

    ' Wert schreiben, Datei (neu: Unicode), Sektion und Schlüssel werden bei Bedarf angelegt
    Public Sub WertSchreiben(ByVal Sektion As String, ByVal Schluessel As String, ByVal Wert As String)
        Try
            ' BOM 2 is the length of the UTF-16 preamble written for a new file. For an existing
            ' file, Lesen replaces it with the preamble length it found (0 when there is none), so
            ' the rewritten file keeps its encoding and its BOM state.
            Dim Zeilen As New List(Of String), BOM As Integer = 2, Ende As Integer
            Dim Kodierung = If(IO.File.Exists(Pfad), Lesen(Zeilen, BOM), Text.Encoding.Unicode)
            Dim i = Suchen(Zeilen, Sektion, Schluessel, Ende)
            If i >= 0 Then
                Zeilen(i) = Schluessel & "=" & Wert
            ElseIf Ende >= 0 Then
                Zeilen.Insert(Ende, Schluessel & "=" & Wert)
            Else
                Zeilen.Add("[" & Sektion & "]") : Zeilen.Add(Schluessel & "=" & Wert)
            End If
            ' Lines are joined with CRLF and end with a trailing CRLF. Any failure, such as a
            ' locked file, is swallowed, so the caller gets no signal.
            IO.File.WriteAllBytes(Pfad, Kodierung.GetPreamble.Take(BOM).Concat(Kodierung.GetBytes(String.Join(vbCrLf, Zeilen) & vbCrLf)).ToArray)
        Catch
        End Try
    End Sub

    ' Zeilen lesen; Kodierung nach BOM, ohne BOM die Standard-Codepage (ANSI)
    Private Function Lesen(ByVal Zeilen As List(Of String), ByRef BOM As Integer) As Text.Encoding
        Dim b = IO.File.ReadAllBytes(Pfad)
        Lesen = Text.Encoding.Default : BOM = 0
        For Each k In {Text.Encoding.Unicode, Text.Encoding.BigEndianUnicode, Text.Encoding.UTF8}
            If b.Take(k.GetPreamble.Length).SequenceEqual(k.GetPreamble) Then Lesen = k : BOM = k.GetPreamble.Length : Exit For
        Next
        Using r As New IO.StringReader(Lesen.GetString(b, BOM, b.Length - BOM))
            Dim z = r.ReadLine
            Do Until z Is Nothing
                Zeilen.Add(z) : z = r.ReadLine
            Loop
        End Using
    End Function

    ' Zeile des Schlüssels oder -1; Ende = Einfügestelle in der Sektion (-1: Sektion fehlt)
    Private Function Suchen(ByVal Zeilen As List(Of String), ByVal Sektion As String, ByVal Schluessel As String, ByRef Ende As Integer) As Integer
        Ende = -1
        For i = 0 To Zeilen.Count - 1
            Dim z = Zeilen(i).Trim
            If z.StartsWith("[") Then
                ' The next header after the matched one ends the search, so only the first section
                ' with that name is used.
                If Ende >= 0 Then Exit For
                If String.Equals(z.Substring(1).Split("]"c)(0).Trim, Sektion.Trim, StringComparison.OrdinalIgnoreCase) Then Ende = i + 1
            ElseIf Ende >= 0 AndAlso z <> "" Then
                ' Each non-empty line of the section moves Ende past itself, so blank lines at the
                ' end of a section stay below an inserted key. For example, [A], k=1, a blank
                ' line, [B], searched for key m, gives Ende 2, and the new key goes right after
                ' k=1.
                Ende = i + 1
                If z.Contains("=") AndAlso String.Equals(z.Split("="c)(0).Trim, Schluessel.Trim, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function
End Class
