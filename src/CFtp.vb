''' <summary>
''' Wraps one Chilkat Ftp2 connection so that callers get a status string instead of exceptions:
''' each operation returns "OK" on success or the library's last error text on failure. The
''' constructor unlocks the component and reports its result through a ByRef argument. connect then
''' sets host, user, password and passive mode on the shared _ftp object and opens it. The directory
''' and upload calls act on that same connection and its remote current directory, so connect must
''' succeed first, and changedir decides where createdir and fileupload take effect.
''' </summary>
Public Class CFtp
    Property ftphost As String = ""               'a feltöltő ftp host neve
    Property ftpuser As String = ""               'felhasználó név
    Property ftppassw As String = ""              'felhasználó jelszó
    ''' <summary>
    ''' Created in the constructor and shared by every method, so the remote current directory set
    ''' by one call carries over to the next.
    ''' </summary>
    Dim _ftp As Chilkat.Ftp2                      'az ftp kapcsolat.

    ''' <summary>
    ''' Reports the unlock result through hibamsg rather than throwing, so the caller must check it
    ''' for "OK" before connecting.
    ''' </summary>
    Public Sub New(ByRef hibamsg As String)
        _ftp = New Chilkat.Ftp2()
        Dim bSuccess As Boolean
        hibamsg = ""
        Try
            bSuccess = _ftp.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            If (bSuccess <> True) Then
                ' A failed call is turned into an exception only to reach the Catch, which copies
                ' the library error text into the message; the other methods follow the same
                ' pattern.
                Throw New Exception(_ftp.LastErrorText)
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                hibamsg = ex.Message
            End If
        End Try
        If hibamsg = "" Then hibamsg = "OK"
    End Sub

    ''' <summary>
    ''' ftp kapcsolat felépitő
    ''' </summary>
    Public Function connect(ftphost As String, ftpuser As String, ftppassw As String, Optional passive As Boolean = False) As String
        Dim hibamsg As String = ""
        Try
            _ftp.Hostname = ftphost
            _ftp.Username = ftpuser
            _ftp.Password = ftppassw
            ' Passive defaults to False, so active mode is used unless the caller asks otherwise.
            _ftp.Passive = passive
            Dim bSuccess As Boolean = _ftp.Connect()
            If (bSuccess <> True) Then
                Throw New Exception(_ftp.LastErrorText)
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                hibamsg = ex.Message
            End If
        End Try
        If hibamsg = "" Then hibamsg = "OK"
        Return hibamsg
    End Function

    ''' <summary>
    ''' directory létrehozás
    ''' az aktuális könyvtárban létrehozza
    ''' </summary>
    Public Function createdir(dirname As String) As String
        Dim hibamsg As String = ""
        Try
            If (Not _ftp.CreateRemoteDir(dirname)) Then
                Throw New Exception(_ftp.LastErrorText)
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                hibamsg = ex.Message
            End If
        End Try
        If hibamsg = "" Then hibamsg = "OK"
        Return hibamsg
    End Function

    ''' <summary>
    ''' könyvtár váltás
    ''' </summary>
    Public Function changedir(dirname As String, Optional create As Boolean = False) As String
        Dim hibamsg As String = ""
        Try
            ' With create set, a failed change is retried once after createdir. For example,
            ' changedir("out", True) on a server without "out" creates it and then enters it. A
            ' non-"OK" createdir message is rethrown and returned unchanged.
            If (Not _ftp.ChangeRemoteDir(dirname)) Then
                If create Then
                    hibamsg = Me.createdir(dirname)
                    If hibamsg <> "OK" Then Throw New Exception(hibamsg)
                    If (Not _ftp.ChangeRemoteDir(dirname)) Then
                        Throw New Exception(_ftp.LastErrorText)
                    End If
                Else
                    Throw New Exception(_ftp.LastErrorText)
                End If
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                hibamsg = ex.Message
            End If
        End Try
        If hibamsg = "" Then hibamsg = "OK"
        Return hibamsg
    End Function

    ''' <summary>
    ''' Fájl feltöltés
    ''' </summary>
    Public Function fileupload(localFilename As String, remoteFilename As String) As String
        Dim hibamsg As String = ""
        Try
            If (Not _ftp.PutFile(localFilename, remoteFilename)) Then
                Throw New Exception(_ftp.LastErrorText)
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                hibamsg = ex.Message
            End If
        End Try
        If hibamsg = "" Then hibamsg = "OK"
        Return hibamsg
    End Function

    Public Function disconnect() As String
        Dim hibamsg As String = ""
        Try
            ' The call is skipped when there is no connection, so disconnect returns "OK" even if
            ' connect never succeeded and can be called unconditionally during cleanup.
            If _ftp.IsConnected Then
                If (Not _ftp.Disconnect()) Then
                    Throw New Exception(_ftp.LastErrorText)
                End If
            End If
        Catch ex As Exception
            If ex.Message <> "" Then
                hibamsg = ex.Message
            End If
        End Try
        If hibamsg = "" Then hibamsg = "OK"
        Return hibamsg
    End Function
End Class
