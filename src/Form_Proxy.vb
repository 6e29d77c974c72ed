' Proxy-Einstellungen für die SFTP-Verbindung (ProxyType 0 = keiner, 1 = HTTP, 2 = SOCKS)
Public Class Form_Proxy

    Private Sub Form_Proxy_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Proxy_Typ.SelectedIndex = ProxyType
        Proxy_Host.Text = ProxyHost : Proxy_Port.Text = ProxyPort
        Proxy_User.Text = ProxyUser : Proxy_Passwort.Text = ProxyPassword
    End Sub

    ' Die Felder sind nur mit gewähltem Proxy bearbeitbar
    Private Sub Proxy_Typ_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Proxy_Typ.SelectedIndexChanged
        For Each t In {Proxy_Host, Proxy_Port, Proxy_User, Proxy_Passwort}
            t.Enabled = Proxy_Typ.SelectedIndex > 0
        Next
    End Sub

    ' Nur OK schreibt zurück, Abbrechen lässt die Werte unverändert
    Private Sub But_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_OK.Click
        ProxyType = Proxy_Typ.SelectedIndex
        ProxyHost = Proxy_Host.Text : ProxyPort = Proxy_Port.Text
        ProxyUser = Proxy_User.Text : ProxyPassword = Proxy_Passwort.Text
    End Sub
End Class
