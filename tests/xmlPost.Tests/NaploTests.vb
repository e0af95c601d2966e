' The run report: the log, hiba.txt, the DBLOGGER copy and what the viewer stand-in printed.
Public Class NaploTests

    <Fact>
    Sub JoEsHibasFutasJelentese()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit()
            Directory.CreateDirectory(Path.Combine(dir, "SZAMLATEMP"))
            Fajl(Path.Combine(dir, "SZAMLATEMP"), "hiba.txt", "korábbi hiba")
            Dim zip As String = ZipFajl(dir, "csomag.zip", "<szamlak NO=""1""><szamla ID=""1"" /></szamlak>")
            Dim kiirt As String = XmlPost(dir, zip & ";DBLOGGER:db.log;LOGSHOW:TRUE", svc.Url, "12345678", "AZ1")
            Dim futasnaplo As String = Naplo(dir)
            Assert.Contains("OK|SZAMLA-POST;ZIP||1 szamla", futasnaplo)
            Assert.False(File.Exists(Path.Combine(dir, "SZAMLATEMP", "hiba.txt")))
            Assert.Equal(futasnaplo, File.ReadAllText(Path.Combine(dir, "db.log")))
            Assert.Equal(futasnaplo, kiirt)

            dir = Telepit()
            ' The zip path does not exist, so this run fails.
            kiirt = XmlPost(dir, Path.Combine(dir, "nincs.zip") & ";DBLOGGER:db.log;LOGSHOW:TRUE", svc.Url, "12345678", "AZ1")
            futasnaplo = Naplo(dir)
            Dim hiba As String = Hibatxt(dir)
            Assert.Contains("Nem létező, vagy nem zip file: ", hiba)
            Assert.Contains(hiba, futasnaplo)
            Assert.Equal(futasnaplo, File.ReadAllText(Path.Combine(dir, "db.log")))
            ' On failure the printed text is the log followed by the error text, which the log
            ' already contains.
            Assert.Equal(futasnaplo & hiba, kiirt)
        End Using
    End Sub

End Class
