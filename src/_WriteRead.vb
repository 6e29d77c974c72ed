' Textdateien schreiben
Module _WriteRead
    ' Text anhängen oder überschreiben, Unicode (UTF-16) oder Standard-Codepage; False bei Fehler
    Public Function txt_WriteAll(ByVal Datei As String, ByVal Inhalt As String, ByVal Anhaengen As Boolean, ByVal Unicode As Boolean) As Boolean
        Try
            Using sw As New IO.StreamWriter(Datei, Anhaengen, If(Unicode, System.Text.Encoding.Unicode, System.Text.Encoding.Default))
                sw.Write(Inhalt)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
