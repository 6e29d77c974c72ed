''' <summary>
''' Wraps one shared Chilkat SFTP client in module functions that a caller runs in order:
''' sFTPunlock, then sFTPconnect, then sFTPsize, sFTPdownload or sFTPtoString, then sFTPdisconnect.
''' Each public function resets the shared nSuccess flag and catches exceptions, so it reports
''' failure as False or a size of -1 rather than throwing. Most functions append the client's
''' LastErrorText to an optional log file after sFTPlog masks the unlock code in it. During a
''' download, the OnPercentDone handler uses the progress bars and cancel box that sFTPdownload
''' stored in module fields.
''' </summary>
Module sFTPServer

    'https://www.example-code.com/vb2015/sftp_linux_download_file.asp
    'https://www.example-code.com/vb2015/sftp_connect.asp

    Private WithEvents sFTP As New Chilkat.SFtp
    ''' <summary>
    ''' Set by sFTPdownload and checked by the progress handler; a Tag of "cancel" aborts the
    ''' running transfer.
    ''' </summary>
    Private CancelButton As TextBox = Nothing
    Private ProgressDetail As ProgressBarEX = Nothing
    Private ProgressAll As ProgressBarEX = Nothing
    ''' <summary>
    ''' Baseline for the overall bar, read from ProgressAll.Tag when a download starts, so this
    ''' file's progress is added on top of the earlier total.
    ''' </summary>
    Private ProgressAllValue As Long = 0
    ''' <summary>
    ''' Shared by every function, and each one resets it at its start.
    ''' </summary>
    Private nSuccess As Boolean = False
    ''' <summary>
    ''' Last value the progress handler gave the detail bar.
    ''' </summary>
    Private nValue As Long = 0

    ''' <summary>
    ''' Fits the ResolveEventHandler signature. For a name starting with ChilkatDotNet it loads
    ''' ChilkatDotNet4.dll from the first folder that has it: the startup path, then PfadTmp, then
    ''' PfadSystem. Any other name, or no file found, returns Nothing.
    ''' </summary>
    Public Function sFTPeventHandler(ByVal sender As Object, ByVal args As ResolveEventArgs) As System.Reflection.Assembly
        If args.Name.StartsWith("ChilkatDotNet") Then
            If IO.File.Exists(Application.StartupPath & "\ChilkatDotNet4.dll") Then Return Reflection.Assembly.LoadFile(Application.StartupPath & "\ChilkatDotNet4.dll")
            If IO.File.Exists(PfadTmp & "\ChilkatDotNet4.dll") Then Return Reflection.Assembly.LoadFile(PfadTmp & "\ChilkatDotNet4.dll")
            If IO.File.Exists(PfadSystem & "\ChilkatDotNet4.dll") Then Return Reflection.Assembly.LoadFile(PfadSystem & "\ChilkatDotNet4.dll")
            Return Nothing
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Deleting the old log first means each unlock starts a new log. A failed delete is ignored.
    ''' </summary>
    Public Function sFTPunlock(Optional nLogFile As String = "") As Boolean
        nSuccess = False
        Try
            If nLogFile.Trim <> "" AndAlso IO.File.Exists(nLogFile) Then IO.File.Delete(nLogFile)
        Catch ex As Exception
        End Try
        Try
            nSuccess = sFTP.UnlockComponent("PLACEHOLDER_A.PLACEHOLDER_B_PLACEHOLDER_C")
        Catch ex As Exception
        Finally
            ' Runs in Finally, so the log is written even when UnlockComponent throws.
            If nLogFile.Trim <> "" Then _WriteRead.txt_WriteAll(nLogFile, sFTPlog(sFTP.LastErrorText), True, True)
        End Try
        Return nSuccess
    End Function

    Public Function sFTPconnect(ByVal sftp_Hostname As String, ByVal sftp_Port As Integer, ByVal sftp_Username As String, ByVal sftp_Password As String, ByVal ProxyType As Integer, ByVal Proxy_Hostname As String, ByVal Proxy_Port As String, ByVal Proxy_Username As String, ByVal Proxy_Password As String, Optional nLogFile As String = "") As Boolean
        nSuccess = False
        Try

            ''Proxy Settings
            sFTP.HttpProxyHostname = ""
            ' Every proxy setting is reset on each call so a proxy from an earlier connection does
            ' not carry over. Ports 3128 and 1080 stay in place when the given port is blank or
            ' not numeric.
            sFTP.HttpProxyPort = 3128
            sFTP.HttpProxyUsername = ""
            sFTP.HttpProxyPassword = ""
            sFTP.SocksHostname = ""
            sFTP.SocksPort = 1080
            sFTP.SocksUsername = ""
            sFTP.SocksPassword = ""
            ' ProxyType 1 fills the HTTP proxy and 2 fills SOCKS; any other value leaves both
            ' hostnames empty. Example: ProxyType 2 with Proxy_Port "abc" fails IsNumeric, so
            ' SocksPort stays 1080.
            If ProxyType = 1 Then
                If Proxy_Hostname.Trim <> "" Then sFTP.HttpProxyHostname = Proxy_Hostname.Trim
                If Proxy_Port.Trim <> "" AndAlso IsNumeric(Proxy_Port.Trim) Then sFTP.HttpProxyPort = CInt(Proxy_Port.Trim)
                If Proxy_Username.Trim <> "" Then sFTP.HttpProxyUsername = Proxy_Username.Trim
                If Proxy_Password.Trim <> "" Then sFTP.HttpProxyPassword = Proxy_Password.Trim
            ElseIf ProxyType = 2 Then
                If Proxy_Hostname.Trim <> "" Then sFTP.SocksHostname = Proxy_Hostname.Trim
                If Proxy_Port.Trim <> "" AndAlso IsNumeric(Proxy_Port.Trim) Then sFTP.SocksPort = CInt(Proxy_Port.Trim)
                If Proxy_Username.Trim <> "" Then sFTP.SocksUsername = Proxy_Username.Trim
                If Proxy_Password.Trim <> "" Then sFTP.SocksPassword = Proxy_Password.Trim
            End If

            ''Connect to SSH Server
            Try : nSuccess = sFTP.Connect(sftp_Hostname.Trim, sftp_Port) : Catch ex As Exception : End Try
            ' Connect, authenticate and InitializeSftp are chained. Each runs only if the step
            ' before returned True. nSuccess is cleared before each step, so an exception in a
            ' step leaves the result False.
            If nSuccess = True Then
                ''Authenticate with the SSH Server
                nSuccess = False
                Try : nSuccess = sFTP.AuthenticatePw(sftp_Username.Trim, sftp_Password.Trim) : Catch ex As Exception : End Try
            End If
            ''Open an SFTP Session
            If nSuccess = True Then
                nSuccess = False
                Try : nSuccess = sFTP.InitializeSftp() : Catch ex As Exception : End Try
            End If
        Catch ex As Exception
        Finally
            ' The username and password are replaced by "*" before the error text is written.
            If nLogFile.Trim <> "" Then _WriteRead.txt_WriteAll(nLogFile, Replace(Replace(sFTPlog(sFTP.LastErrorText), sftp_Username, "*"), sftp_Password, "*"), True, True)
        End Try
        Return nSuccess
    End Function

    Public Function sFTPsize(ByVal RemoteFilePath As String, Optional nLogFile As String = "") As Integer
        ' Starting at -1 means an exception returns -1; otherwise the library's value is returned
        ' unchanged.
        sFTPsize = -1
        Try
            sFTPsize = sFTP.GetFileSize32(RemoteFilePath, False, False)
        Catch ex As Exception
        Finally
            If nLogFile.Trim <> "" Then _WriteRead.txt_WriteAll(nLogFile, sFTPlog(sFTP.LastErrorText), True, True)
        End Try
        Return sFTPsize
    End Function

    Public Function sFTPdownload(ByVal RemoteFilePath As String, ByVal LocalFilePath As String, ByVal nProgressColor As System.Drawing.Color, ByVal nProgressDetail As ProgressBarEX, ByVal nProgressAll As ProgressBarEX, ByVal nCancelButton As TextBox, Optional nLogFile As String = "") As Boolean
        nSuccess = False
        Try
            ' Stored in module fields because the OnPercentDone handler has no other way to reach
            ' these controls.
            CancelButton = nCancelButton
            ProgressDetail = nProgressDetail
            If Not IsNothing(nProgressDetail) Then
                ProgressDetail.colorAverage = nProgressColor
                ProgressDetail.colorValue = nProgressColor
            End If
            ProgressAll = nProgressAll
            If Not IsNothing(nProgressAll) Then
                ProgressAll.colorAverage = nProgressColor
                ProgressAll.colorValue = nProgressColor
            End If
            ' CLng turns a Nothing Tag into 0. A non-numeric Tag throws, is caught, and leaves
            ' ProgressAllValue as it was.
            If Not IsNothing(ProgressAll) Then ProgressAllValue = CLng(nProgressAll.Tag) Else ProgressAllValue = 0
        Catch ex As Exception
        End Try

        Try
            ''Download the remote file with the same name into the current local working directory.
            Try
                ' Removing the old local file first keeps a failed download from leaving stale
                ' content behind. A failed delete is ignored.
                If IO.File.Exists(LocalFilePath) Then IO.File.Delete(LocalFilePath)
            Catch ex As Exception
            End Try
            Try : nSuccess = sFTP.DownloadFileByName(RemoteFilePath, LocalFilePath) : Catch ex As Exception : End Try
        Catch ex As Exception
        Finally
            If nLogFile.Trim <> "" Then _WriteRead.txt_WriteAll(nLogFile, sFTPlog(sFTP.LastErrorText), True, True)
        End Try
        Return nSuccess
    End Function

    ''' <summary>
    ''' Reads the remote size, opens a handle to the file, then reads that many bytes as text in
    ''' Charset. It writes to no log, only to debug output. nString is cleared first and filled only
    ''' on success.
    ''' </summary>
    Public Function sFTPtoString(ByRef nString As String, ByVal RemoteFilePath As String, Optional ByVal Charset As String = "unicode") As Boolean
        nSuccess = False
        nString = ""

        Dim nRemoteFilePath As String = ""
        Dim nRemoteSize As Integer = 0
        Dim nData As String = ""
        Try
            ''READ REMOTE FILE SIZE
            nRemoteSize = sFTPsize(RemoteFilePath)
            ' A size of 0 still passes here, but the empty text it produces makes the result False
            ' at the end.
            If nRemoteSize > -1 Then nSuccess = True

            ''OPEN REMOTE FILE
            If nSuccess = True Then
                nSuccess = False
                Try : nRemoteFilePath = sFTP.OpenFile(RemoteFilePath, "readOnly", "openExisting") : Catch ex As Exception : End Try
                If sFTP.LastMethodSuccess = False Then
                    System.Diagnostics.Debug.WriteLine(sFTP.LastErrorText)
                Else
                    nSuccess = True
                End If
            End If

            ''READ REMOTE FILE
            If nSuccess = True Then
                nSuccess = False
                Try : nData = sFTP.ReadFileText(nRemoteFilePath, nRemoteSize, Charset) : Catch ex As Exception : End Try
                If sFTP.LastMethodSuccess = False Then
                    System.Diagnostics.Debug.WriteLine(sFTP.LastErrorText)
                Else
                    nSuccess = True
                End If
            End If

        Catch ex As Exception
        Finally
            ' Runs in Finally, so the return value is set on every path. Text must be non-empty as
            ' well as every step succeeding.
            If nData <> "" AndAlso nSuccess = True Then
                sFTPtoString = True
                nString = nData
            Else
                sFTPtoString = False
            End If
        End Try
    End Function

    Public Function sFTPdisconnect(Optional nLogFile As String = "") As Boolean
        nSuccess = False
        Try
            ' Not being connected returns False at once. If IsConnected throws, the disconnect is
            ' still tried.
            If sFTP.IsConnected = False Then Return False
        Catch ex As Exception
        End Try
        Try
            Try
                sFTP.Disconnect()
            Catch ex As Exception
            Finally
                ' Disconnect returns no value, so success is read from LastMethodSuccess.
                If sFTP.LastMethodSuccess = False Then
                    System.Diagnostics.Debug.WriteLine(sFTP.LastErrorText)
                Else
                    nSuccess = True
                End If
            End Try
        Catch ex As Exception
        Finally
            sFTPdisconnect = nSuccess
            If nLogFile.Trim <> "" Then _WriteRead.txt_WriteAll(nLogFile, sFTPlog(sFTP.LastErrorText), True, True)
        End Try
    End Function

    ''' <summary>
    ''' Converts the library's percent into bar units. Example: maximumValue 2000 and 25 percent
    ''' gives 2000/100*25 = 500. The detail bar gets 500 and the overall Tag becomes baseline + 500.
    ''' DoEvents lets the UI handle clicks that set the cancel Tag. On Error Resume Next keeps a UI
    ''' error from breaking the transfer.
    ''' </summary>
    Private Sub sftp_OnPercentDone(sender As Object, args As Chilkat.PercentDoneEventArgs) Handles sFTP.OnPercentDone
        '  Show our progress...
        On Error Resume Next
        If Not IsNothing(ProgressDetail) Then
            Dim Percent As Integer = args.PercentDone
            nValue = CLng(CLng(ProgressDetail.maximumValue) / 100 * Percent)
            ProgressDetail.AddValue(nValue)
            If Not IsNothing(ProgressAll) Then
                ProgressAll.Tag = ProgressAllValue + nValue
                ProgressAll.AddValue(CSng(ProgressAll.Tag))
            End If
            Application.DoEvents()
            If Not IsNothing(CancelButton) AndAlso CStr(CancelButton.Tag) = "cancel" Then
                sFTP.AbortCurrent = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Masks the unlock code in log text, case-insensitively. The full code is replaced first, then
    ''' its pieces longest first, so a shorter match never splits a longer one. It also removes the
    ''' line that reports a successful unlock.
    ''' </summary>
    Private Function sFTPlog(ByVal nString As String) As String
        sFTPlog = nString
        sFTPlog = Replace(sFTPlog, "PLACEHOLDER_A.PLACEHOLDER_B_PLACEHOLDER_C", "*", , , CompareMethod.Text)
        sFTPlog = Replace(sFTPlog, "PLACEHOLDER_A.", "*", , , CompareMethod.Text)
        sFTPlog = Replace(sFTPlog, "PLACEHOLDER_A", "*", , , CompareMethod.Text)
        sFTPlog = Replace(sFTPlog, "PLACEHOLDER_B_", "*", , , CompareMethod.Text)
        sFTPlog = Replace(sFTPlog, "PLACEHOLDER_B", "*", , , CompareMethod.Text)
        sFTPlog = Replace(sFTPlog, "PLACEHOLDER_C", "*", , , CompareMethod.Text)

        sFTPlog = Replace(sFTPlog, "    Component successfully unlocked using purchased unlock code." & vbCrLf, "", , , CompareMethod.Text)

    End Function

End Module
