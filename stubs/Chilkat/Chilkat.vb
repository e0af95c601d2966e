' Stand-in for the Chilkat .NET component (Zip, ZipEntry, Ftp2), which no registry serves here.
' Only the members that xmlPost calls. The zip work is done by System.IO.Compression, the FTP work
' by FtpWebRequest. UnlockComponent with any code begins a 30-day trial on this machine: the first
' unlock is recorded, and after 30 days it answers False. An object's other members work only
' after its own UnlockComponent succeeded.

Friend Module Trial

    Private ReadOnly TrialFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "chilkat-standin", "trial-start.txt")

    Function Unlock(ByRef hiba As String) As Boolean
        Try
            If Not File.Exists(TrialFile) Then
                Directory.CreateDirectory(Path.GetDirectoryName(TrialFile))
                ' Written aside and renamed, so a program starting at the same moment never reads half a date.
                Dim uj As String = TrialFile & "." & Guid.NewGuid().ToString("N")
                File.WriteAllText(uj, DateTime.UtcNow.ToString("o"))
                Try
                    File.Move(uj, TrialFile)
                Catch ex As IOException
                    File.Delete(uj)
                End Try
            End If
            Dim kezdet As DateTime = DateTime.Parse(File.ReadAllText(TrialFile), Nothing, Globalization.DateTimeStyles.RoundtripKind)
            Dim eltelt As Double = (DateTime.UtcNow - kezdet).TotalDays
            If eltelt >= 0 AndAlso eltelt <= 30 Then Return True
            hiba = "The 30-day trial that began " & kezdet.ToString("yyyy-MM-dd") & " has expired."
        Catch ex As Exception
            hiba = "The trial could not be checked: " & ex.Message
        End Try
        Return False
    End Function

End Module

Public Class ZipEntry

    Friend Data As Byte()

    Public Function InflateToString3(charset As String) As String
        Using sr As New StreamReader(New MemoryStream(Data), Encoding.GetEncoding(charset), True)
            Return sr.ReadToEnd()
        End Using
    End Function

End Class

Public Class Zip
    Implements IDisposable

    Private _unlocked As Boolean
    Private ReadOnly _entries As New List(Of KeyValuePair(Of String, ZipEntry))

    Public Property FileName As String = ""
    Public Property LastErrorText As String = ""

    ''' <summary>
    ''' The code argument is ignored, so a purchased code also runs only the shared 30-day trial
    ''' here; Chilkat itself unlocks for good with a purchased code.
    ''' </summary>
    Public Function UnlockComponent(code As String) As Boolean
        _unlocked = Trial.Unlock(LastErrorText)
        Return _unlocked
    End Function

    Private Function Fails(ByVal action As Action) As Boolean
        If Not _unlocked Then LastErrorText = "Component is not unlocked." : Return True
        Try
            action()
            Return False
        Catch ex As Exception
            LastErrorText = ex.Message
            Return True
        End Try
    End Function

    Private Sub Load(ByVal s As Stream)
        _entries.Clear()
        Using archive As New Compression.ZipArchive(s, Compression.ZipArchiveMode.Read)
            For Each e As Compression.ZipArchiveEntry In archive.Entries
                Using ms As New MemoryStream, es As Stream = e.Open()
                    es.CopyTo(ms)
                    _entries.Add(New KeyValuePair(Of String, ZipEntry)(e.FullName, New ZipEntry With {.Data = ms.ToArray()}))
                End Using
            Next
        End Using
    End Sub

    Public Function OpenZip(path As String) As Boolean
        Return Not Fails(Sub() Load(File.OpenRead(path)))
    End Function

    Public Function OpenFromMemory(data As Byte()) As Boolean
        Return Not Fails(Sub() Load(New MemoryStream(data)))
    End Function

    Public Function GetEntryByIndex(index As Integer) As ZipEntry
        If Fails(Sub() If index >= _entries.Count Then Throw New ArgumentOutOfRangeException("index")) Then Return Nothing
        Return _entries(index).Value
    End Function

    Public Function Unzip(dirPath As String) As Integer
        If Fails(Sub()
                     For Each e As KeyValuePair(Of String, ZipEntry) In _entries
                         Dim cel As String = Path.Combine(dirPath, e.Key)
                         Directory.CreateDirectory(Path.GetDirectoryName(cel))
                         File.WriteAllBytes(cel, e.Value.Data)
                     Next
                 End Sub) Then Return -1
        Return _entries.Count
    End Function

    Public Function AppendString2(name As String, text As String, charset As String) As ZipEntry
        Dim entry As New ZipEntry
        If Fails(Sub() entry.Data = Encoding.GetEncoding(charset).GetBytes(text)) Then Return Nothing
        _entries.Add(New KeyValuePair(Of String, ZipEntry)(name, entry))
        Return entry
    End Function

    Public Function WriteZipAndClose() As Boolean
        Dim ok As Boolean = Not Fails(Sub()
                                          Using archive As New Compression.ZipArchive(File.Create(FileName), Compression.ZipArchiveMode.Create)
                                              For Each e As KeyValuePair(Of String, ZipEntry) In _entries
                                                  Using es As Stream = archive.CreateEntry(e.Key).Open()
                                                      es.Write(e.Value.Data, 0, e.Value.Data.Length)
                                                  End Using
                                              Next
                                          End Using
                                      End Sub)
        CloseZip()
        Return ok
    End Function

    Public Sub CloseZip()
        _entries.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseZip()
    End Sub

End Class

Public Class Ftp2

    Private _unlocked As Boolean
    Private _dir As String = "/"

    Public Property Hostname As String = ""
    Public Property Username As String = ""
    Public Property Password As String = ""
    Public Property Passive As Boolean = True
    Public Property IsConnected As Boolean
    Public Property LastErrorText As String = ""

    Public Function UnlockComponent(code As String) As Boolean
        _unlocked = Trial.Unlock(LastErrorText)
        Return _unlocked
    End Function

    ' One FTP command against the path below the current remote folder; False with LastErrorText on failure.
    Private Function Command(ByVal method As String, ByVal remotePath As String, Optional ByVal localFile As String = Nothing) As Boolean
        If Not _unlocked Then LastErrorText = "Component is not unlocked." : Return False
        If Not IsConnected AndAlso method <> Net.WebRequestMethods.Ftp.PrintWorkingDirectory Then LastErrorText = "Not connected." : Return False
        Try
            Dim req As Net.FtpWebRequest = CType(Net.WebRequest.Create("ftp://" & Hostname & remotePath), Net.FtpWebRequest)
            req.Method = method
            req.Credentials = New Net.NetworkCredential(Username, Password)
            req.UsePassive = Passive
            req.KeepAlive = False
            If localFile IsNot Nothing Then
                Dim adat As Byte() = File.ReadAllBytes(localFile)
                Using rs As Stream = req.GetRequestStream()
                    rs.Write(adat, 0, adat.Length)
                End Using
            End If
            req.GetResponse().Close()
            Return True
        Catch ex As Exception
            LastErrorText = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Connect only sends one PWD request and keeps no session: each later command in Command is a
    ''' fresh request with KeepAlive off that logs in again, while Chilkat holds one logged-in
    ''' control connection from Connect until Disconnect.
    ''' </summary>
    Public Function Connect() As Boolean
        _dir = "/"
        IsConnected = Command(Net.WebRequestMethods.Ftp.PrintWorkingDirectory, "/")
        Return IsConnected
    End Function

    ''' <summary>
    ''' The remote folder lives only in _dir, checked by listing it, and no CWD is sent; Chilkat
    ''' changes the server's working folder, while here only the paths later built from _dir change.
    ''' </summary>
    Public Function ChangeRemoteDir(dirName As String) As Boolean
        If Not Command(Net.WebRequestMethods.Ftp.ListDirectory, _dir & dirName & "/") Then Return False
        _dir &= dirName & "/"
        Return True
    End Function

    Public Function CreateRemoteDir(dirName As String) As Boolean
        Return Command(Net.WebRequestMethods.Ftp.MakeDirectory, _dir & dirName)
    End Function

    Public Function PutFile(localFilename As String, remoteFilename As String) As Boolean
        Return Command(Net.WebRequestMethods.Ftp.UploadFile, _dir & remoteFilename, localFilename)
    End Function

    Public Function Disconnect() As Boolean
        IsConnected = False
        Return True
    End Function

End Class
