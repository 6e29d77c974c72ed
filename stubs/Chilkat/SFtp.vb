' Ersatz für Chilkats SFtp (ChilkatDotNet4.dll, für Mono nicht zu haben): nur was sFTPServer.vb nutzt, die Arbeit macht SSH.NET.
Imports Renci.SshNet

Namespace Chilkat

    Public Class PercentDoneEventArgs
        Inherits EventArgs
        Public ReadOnly Property PercentDone As Integer
        Public Sub New(nProzent As Integer)
            PercentDone = nProzent
        End Sub
    End Class

    Public Class SFtp
        ' Es gibt keinen gekauften Freischaltcode: nur Tests setzen dies.
        Public Shared Freigeschaltet As Boolean
        Public Event OnPercentDone(sender As Object, args As PercentDoneEventArgs)
        Public Property LastMethodSuccess As Boolean
        Public Property LastErrorText As String = ""
        Public Property AbortCurrent As Boolean
        Public Property HttpProxyHostname As String = ""
        Public Property HttpProxyPort As Integer
        Public Property HttpProxyUsername As String = ""
        Public Property HttpProxyPassword As String = ""
        Public Property SocksHostname As String = ""
        Public Property SocksPort As Integer
        Public Property SocksUsername As String = ""
        Public Property SocksPassword As String = ""
        Private Host As String
        Private Port As Integer
        Private Client As SftpClient
        Private Offen As New Dictionary(Of String, IO.Stream)

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return Client IsNot Nothing AndAlso Client.IsConnected
            End Get
        End Property

        Private ReadOnly Property Sitzung As SftpClient
            Get
                If Not IsConnected Then Throw New InvalidOperationException("Keine SFTP-Verbindung.")
                Return Client
            End Get
        End Property

        ' Jeder Aufruf setzt LastMethodSuccess und LastErrorText.
        Private Function Tun(Of T)(nName As String, nFehlwert As T, nArbeit As Func(Of T)) As T
            LastErrorText = nName & ":" & vbCrLf
            Try
                Tun = nArbeit()
                LastMethodSuccess = True
            Catch ex As Exception
                LastErrorText &= "    " & ex.Message & vbCrLf
                LastMethodSuccess = False
                Tun = nFehlwert
            End Try
        End Function

        ''' <summary>
        ''' unlockCode is ignored; success depends only on the shared Freigeschaltet, whereas
        ''' Chilkat checks the code it is given.
        ''' </summary>
        Public Function UnlockComponent(unlockCode As String) As Boolean
            Return Tun("UnlockComponent", False, Function()
                If Not Freigeschaltet Then Throw New Exception("Kein gekaufter Freischaltcode vorhanden, die Komponente bleibt gesperrt.")
                LastErrorText &= "    Component successfully unlocked using purchased unlock code." & vbCrLf
                Return True
            End Function)
        End Function

        ' Prüft nur, ob Server bzw. Proxy erreichbar sind; die SSH-Sitzung baut AuthenticatePw auf.
        Public Function Connect(hostname As String, port As Integer) As Boolean
            Return Tun("Connect", False, Function()
                If Not Freigeschaltet Then Throw New Exception("Komponente nicht freigeschaltet.")
                Using c As New Net.Sockets.TcpClient(If(HttpProxyHostname <> "", HttpProxyHostname, If(SocksHostname <> "", SocksHostname, hostname)),
                                                     If(HttpProxyHostname <> "", HttpProxyPort, If(SocksHostname <> "", SocksPort, port)))
                End Using
                Host = hostname
                Me.Port = port
                Return True
            End Function)
        End Function

        Public Function AuthenticatePw(login As String, password As String) As Boolean
            Return Tun("AuthenticatePw", False, Function()
                Dim Http As Boolean = HttpProxyHostname <> ""
                Dim Art As ProxyTypes = If(Http, ProxyTypes.Http, If(SocksHostname <> "", ProxyTypes.Socks5, ProxyTypes.None))
                Dim c As New SftpClient(New ConnectionInfo(Host, Port, login, Art, If(Http, HttpProxyHostname, SocksHostname), If(Http, HttpProxyPort, SocksPort),
                                                           If(Http, HttpProxyUsername, SocksUsername), If(Http, HttpProxyPassword, SocksPassword), New PasswordAuthenticationMethod(login, password)))
                c.Connect()
                Client?.Dispose()
                Client = c
                Return True
            End Function)
        End Function

        ' Der SFTP-Kanal steht schon nach AuthenticatePw.
        Public Function InitializeSftp() As Boolean
            Return Tun("InitializeSftp", False, Function() Sitzung IsNot Nothing)
        End Function

        ''' <summary>
        ''' followLinks and isHandle are ignored, and filename is always taken as a remote path,
        ''' whereas Chilkat treats it as a handle from OpenFile when isHandle is True. Sizes above
        ''' Integer.MaxValue make CInt throw, so the result is -1.
        ''' </summary>
        Public Function GetFileSize32(filename As String, followLinks As Boolean, isHandle As Boolean) As Integer
            Return Tun("GetFileSize32", -1, Function() CInt(Sitzung.GetAttributes(filename).Size))
        End Function

        Public Function DownloadFileByName(remoteFilePath As String, localFilePath As String) As Boolean
            AbortCurrent = False
            ' Progress is raised only when the whole-percent value changes; Gesamt is at least 1,
            ' so an empty file does not divide by zero.
            Return Tun("DownloadFileByName", False, Function()
                Using Quelle As IO.Stream = Sitzung.OpenRead(remoteFilePath), Ziel As IO.Stream = IO.File.Create(localFilePath)
                    Dim Puffer(32767) As Byte, n As Integer, Geladen As Long, Prozent As Integer
                    Dim Gesamt As Long = Math.Max(Quelle.Length, 1)
                    Do
                        n = Quelle.Read(Puffer, 0, Puffer.Length)
                        If n = 0 Then Exit Do
                        Ziel.Write(Puffer, 0, n)
                        Geladen += n
                        If CInt(Geladen * 100 \ Gesamt) <> Prozent Then
                            Prozent = CInt(Geladen * 100 \ Gesamt)
                            RaiseEvent OnPercentDone(Me, New PercentDoneEventArgs(Prozent))
                        End If
                        ' Abbruch lässt die Teildatei liegen.
                        If AbortCurrent Then Throw New OperationCanceledException("Abgebrochen (AbortCurrent).")
                    Loop
                End Using
                Return True
            End Function)
        End Function

        ' Nur lesend, wie sFTPServer.vb öffnet.
        Public Function OpenFile(remotePath As String, access As String, createDisposition As String) As String
            Return Tun(Of String)("OpenFile", Nothing, Function()
                Dim h As String = (Offen.Count + 1).ToString("X8")
                Offen(h) = Sitzung.OpenRead(remotePath)
                Return h
            End Function)
        End Function

        ' "unicode" ist UTF-16.
        Public Function ReadFileText(handle As String, numBytes As Integer, charset As String) As String
            Return Tun(Of String)("ReadFileText", Nothing, Function() Text.Encoding.GetEncoding(charset).GetString(New IO.BinaryReader(Offen(handle)).ReadBytes(numBytes)))
        End Function

        Public Sub Disconnect()
            Tun("Disconnect", False, Function()
                For Each s As IO.Stream In Offen.Values
                    s.Dispose()
                Next
                Offen.Clear()
                Client?.Dispose()
                Client = Nothing
                Return True
            End Function)
        End Sub

    End Class

End Namespace
