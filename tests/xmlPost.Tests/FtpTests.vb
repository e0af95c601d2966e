' FTP:1 uploads to a real FTP server (python3-pyftpdlib) on this machine, named by the ftphost setting.
Public Class FtpTests

    Const Adoszam As String = "12345678"

    ' Runs xmlPost against an FTP server on port 21, serving gyoker, that knows ftpuser with the given password.
    Private Shared Function Feltolt(gyoker As String, jelszo As String, elso As String) As String
        Dim dir As String = Telepit()
        Dim config As String = Path.Combine(dir, "xmlPost.exe.config")
        ' Points the FTP host in the copied config at this machine; only the copy is changed.
        File.WriteAllText(config, File.ReadAllText(config).Replace("ftp.customer.example", "localhost"))
        ' -w gives ftpuser write access to gyoker, and a new server is started for every run.
        Using szerver As Diagnostics.Process = Indit("/usr/bin/python3", "-m pyftpdlib -p 21 -u ftpuser -P " & jelszo & " -d " & gyoker & " -w")
            Try
                ' Polls every 200 ms until port 21 accepts a TCP connection, and rethrows the
                ' socket error once 15 seconds have passed, so a server that never comes up fails
                ' the test.
                Dim t As DateTime = Now
                Do
                    Threading.Thread.Sleep(200)
                    Try
                        Using c As New Net.Sockets.TcpClient("127.0.0.1", 21)
                        End Using
                        Exit Do
                    Catch ex As Net.Sockets.SocketException
                        If Now - t > TimeSpan.FromSeconds(15) Then Throw
                    End Try
                Loop
                XmlPost(dir, elso, "http://127.0.0.1:1/", Adoszam, "AZ1")
            Finally
                ' Runs even when xmlPost or the wait failed, so no server from this run keeps port
                ' 21 for the next test.
                szerver.Kill()
                szerver.WaitForExit()
            End Try
        End Using
        Return dir
    End Function

    Private Shared Function Feltoltott(gyoker As String) As String()
        ' Files land below the server root under XMLPOSTUP, then the tax number, then today's
        ' yy-MM-dd date.
        Return Nevek(Path.Combine(gyoker, "XMLPOSTUP", Adoszam, Now.ToString("yy-MM-dd")))
    End Function

    <Fact>
    Sub PdfekFeltoltve()
        Dim be As String = UjMappa()
        Fajl(be, "a.PDF", "%PDF-1.4 a")
        Fajl(be, "b.PDF", "%PDF-1.4 b")
        Dim gyoker As String = UjMappa(), dir As String = Feltolt(gyoker, "FTP_PASSWORD", be & ";MODE:PDF;DESC:A;FTP:1")
        Assert.Equal("", Hibatxt(dir))
        Assert.Equal({"a.PDF", "b.PDF"}, Feltoltott(gyoker))
        Assert.Equal(2, Mappa(dir, "FILES_OK").Length)
    End Sub

    <Fact>
    Sub TxtEredetijeFeltoltveEsAthelyezve()
        Dim be As String = UjMappa()
        Fajl(be, "a.TXT", "Számla")
        Dim gyoker As String = UjMappa(), dir As String = Feltolt(gyoker, "FTP_PASSWORD", be & ";MODE:TXT;DESC:A;FTP:1")
        Assert.Equal("", Hibatxt(dir))
        Assert.Equal({"a.TXT"}, Feltoltott(gyoker))
        ' The TXT is logged in FILES_OK and moved out of the input folder, which ends up empty.
        Assert.StartsWith("a", Assert.Single(Mappa(dir, "FILES_OK")))
        Assert.Empty(Directory.GetFiles(be))
    End Sub

    <Fact>
    Sub ElutasitottBelepes()
        Dim be As String = UjMappa()
        Fajl(be, "a.PDF", "%PDF-1.4 a")
        ' The server's password differs from the one the first two tests use, so the login fails,
        ' the file stays in the input folder and nothing is uploaded.
        Dim gyoker As String = UjMappa(), dir As String = Feltolt(gyoker, "masik", be & ";MODE:PDF;DESC:A;FTP:1")
        Assert.Contains("FTP hiba: ", Hibatxt(dir))
        Assert.True(File.Exists(Path.Combine(be, "a.PDF")))
        Assert.Empty(Feltoltott(gyoker))
    End Sub

End Class
