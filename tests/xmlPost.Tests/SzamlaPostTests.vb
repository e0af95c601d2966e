' The jobs that post to the invoicing service (XMLRequest), against its stand-in.
Public Class SzamlaPostTests

    Const Adoszam As String = "12345678"
    ''' <summary>
    ''' The second invoice number has non-ASCII letters, so every post checks that the encoding
    ''' survived the round trip.
    ''' </summary>
    Const Ketszamla As String = "<szamlak NO=""2""><szamla ID=""1""><szamlaszam>A1</szamlaszam></szamla><szamla ID=""2""><szamlaszam>Árvíztűrő</szamlaszam></szamla></szamlak>"

    <Fact>
    Sub PartnerListaMentveAtnevezveVagyHibaba()
        Using svc As New Szolgaltatas
            Directory.CreateDirectory(Path.Combine(svc.Adat, Adoszam))
            ' Places the partner list where PART-OUT expects it for this tax number.
            Fajl(Path.Combine(svc.Adat, Adoszam), "partner.xml", "<partnerek><partner><nev>Teszt Kft</nev></partner></partnerek>")
            Dim dir As String = Telepit(), partnerek As String = Path.Combine(dir, "PARTNEREK")
            XmlPost(dir, "PART-OUT", svc.Url, Adoszam, "AZ1")
            ' The second run must keep exactly one earlier copy matching
            ' partner??????-??????-*.xml beside the current partner.xml.
            XmlPost(dir, "PART-OUT", svc.Url, Adoszam, "AZ1")
            Assert.Contains("Teszt Kft", File.ReadAllText(Path.Combine(partnerek, "partner.xml")))
            Assert.Single(Directory.GetFiles(partnerek, "partner??????-??????-*.xml"))

            ' With an unknown tax number the error goes to PARTNEREK/hiba.txt rather than to
            ' Hibatxt.
            XmlPost(dir, "PART-OUT", svc.Url, "99999999", "AZ1")
            Assert.Contains("ERROR|Nincs partner lista a(z) 99999999 adószámhoz", File.ReadAllText(Path.Combine(partnerek, "hiba.txt")))
        End Using
    End Sub

    <Theory>
    <InlineData("", "", "SZAMLA-POST", "OK|SZAMLA-POST;ZIP||2 szamla")>
    <InlineData("", ";SZAMLA-REP", "SZAMLA-REP", "OK|SZAMLA-REP;ZIP||2 szamla")>
    <InlineData(";ARCHIV", "", "ARCHIV", "OK|ARCHIV;ZIP||2 szamla")>
    <InlineData(";ENC:iso-8859-2", "", "SZAMLA-POST", "OK|SZAMLA-POST;ZIP|enc:iso-8859-2|2 szamla")>
    <InlineData(";CHECK:false;EMAIL:it@invoices.example;TIMEOUT:40000;OUT:XML", "", "SZAMLA-POST", "OK|SZAMLA-POST;ZIP|OUT:XML;CHECK:false|2 szamla")>
    Sub SzamlaCsomagFeladva(opciok As String, urlvege As String, funkcio As String, valasz As String)
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit()
            ' Nothing means no ENC option, and the declaration then says utf-8.
            Dim kodolas As Text.Encoding = If(opciok.Contains("ENC:"), Text.Encoding.GetEncoding("iso-8859-2"), Nothing)
            Dim zip As String = ZipFajl(dir, "csomag.zip", "<?xml version=""1.0"" encoding=""" & If(kodolas Is Nothing, "utf-8", "iso-8859-2") & """?>" & Ketszamla, kodolas)
            XmlPost(dir, zip & opciok, svc.Url & urlvege, Adoszam, "AZ1")
            Assert.Contains(valasz, Naplo(dir))
            Assert.Equal("", Hibatxt(dir))
            Assert.Contains("Árvíztűrő", Xml(Assert.Single(svc.Kapott(Adoszam, funkcio))).InnerText)
            ' The service must also hold the exact zip bytes as zip/1.zip.
            Assert.Equal(File.ReadAllBytes(zip), File.ReadAllBytes(Path.Combine(svc.Adat, Adoszam, funkcio, "zip", "1.zip")))
        End Using
    End Sub

    <Fact>
    Sub NemZipFileHibat()
        Dim dir As String = Telepit()
        Dim xml As String = Fajl(dir, "szamla.xml", Ketszamla)
        ' A plain XML file is given where a zip is required.
        XmlPost(dir, xml, "http://127.0.0.1:1/", Adoszam, "AZ1")
        Assert.Contains("Nem létező, vagy nem zip file: " & xml, Hibatxt(dir))
    End Sub

    <Fact>
    Sub CsatolmanyokBase64kentMennek()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit()
            Dim pdf As String = Fajl(dir, "melleklet.pdf", "%PDF-1.4 melléklet")
            ' The data element holds the full local path of the PDF.
            Dim zip As String = ZipFajl(dir, "csomag.zip", "<szamlak NO=""1""><szamla ID=""1""><csatoltfile>1</csatoltfile></szamla><csatoltfileok><file ID=""1""><filename>melleklet.pdf</filename><data>" & pdf & "</data></file></csatoltfileok></szamlak>")
            Dim eredeti As Byte() = File.ReadAllBytes(zip)
            XmlPost(dir, zip & ";ATT", svc.Url, Adoszam, "AZ1")
            Assert.Equal(Convert.ToBase64String(File.ReadAllBytes(pdf)), Xml(Assert.Single(svc.Kapott(Adoszam, "SZAMLA-POST"))).SelectSingleNode("szamlak/csatoltfileok/file/data").InnerText)
            Assert.Equal(eredeti, File.ReadAllBytes(zip))

            zip = ZipFajl(dir, "csomag2.zip", Ketszamla)
            XmlPost(dir, zip & ";ATT", svc.Url, Adoszam, "AZ1")
            ' Ketszamla has no csatoltfile markers, so ATT must fail.
            Assert.Contains("Az XML-ben hibásan, vagy nincsenek megjelölve csatolandó állományok!", Hibatxt(dir))
        End Using
    End Sub

    <Fact>
    Sub NagyCsomagDarabolvaMindenSzamlaEgyszer()
        Using svc As New Szolgaltatas
            ' The fixed seed makes the random payload repeatable, and each call yields 600 bytes,
            ' which is 800 Base64 characters.
            Dim dir As String = Telepit(), veletlen As New Random(1)
            Dim adat As Func(Of String) = Function()
                                              Dim b(599) As Byte
                                              veletlen.NextBytes(b)
                                              Return Convert.ToBase64String(b)
                                          End Function
            Dim szamlak As String = "", csatolt As String = ""
            For i As Integer = 1 To 6
                szamlak &= "<szamla ID=""" & i & """><szamlaszam>S" & i & "</szamlaszam><adat>" & adat() & "</adat><csatoltfile>" & i & "</csatoltfile></szamla>"
                csatolt &= "<file ID=""" & i & """><filename>c" & i & ".pdf</filename><data>" & adat() & "</data></file>"
            Next
            Dim zip As String = ZipFajl(dir, "nagy.zip", "<?xml version=""1.0"" encoding=""utf-8""?><szamlak NO=""6"">" & szamlak & "<csatoltfileok>" & csatolt & "</csatoltfileok></szamlak>")
            ' With a limit of half the zip length, integer division, the package must be split
            ' into more than one post.
            XmlPost(dir, zip & ";MAXFILESIZE:" & (New FileInfo(zip).Length \ 2), svc.Url, Adoszam, "AZ1")
            Assert.Equal("", Hibatxt(dir))
            Dim reszek As String() = svc.Kapott(Adoszam, "SZAMLA-POST")
            Assert.True(reszek.Length > 1)
            Dim szamok As New List(Of String)
            For Each resz As String In reszek
                Dim x As XmlDocument = Xml(resz)
                For Each sz As XmlNode In x.SelectNodes("szamlak/szamla")
                    szamok.Add(sz("szamlaszam").InnerText)
                    ' Every part must carry the attachment that each of its invoices references.
                    Assert.NotNull(x.SelectSingleNode("szamlak/csatoltfileok/file[@ID='" & sz("csatoltfile").InnerText & "']"))
                Next
            Next
            ' Sorted across parts the numbers must be exactly S1 to S6, so no invoice is lost or
            ' repeated.
            Assert.Equal({"S1", "S2", "S3", "S4", "S5", "S6"}, szamok.OrderBy(Function(s) s))

            ' A single invoice with a doubled payload cannot be split, so the size limit must give
            ' an error.
            zip = ZipFajl(dir, "egy.zip", "<szamlak NO=""1""><szamla ID=""1""><adat>" & adat() & adat() & "</adat></szamla></szamlak>")
            XmlPost(dir, zip & ";MAXFILESIZE:" & (New FileInfo(zip).Length \ 2), svc.Url, Adoszam, "AZ1")
            Assert.Contains("Az XML nem darabolható, és mérete túl nagy", Hibatxt(dir))
        End Using
    End Sub

    <Fact>
    Sub KiegyenlitesekEzresevel()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit()
            ' 2001 items are expected to go out in chunks of 1000, 1000 and 1, which gives three
            ' KIEGY-IN log lines, and each chunk gets the tax number added.
            Dim tetelek As String = String.Concat(Enumerable.Range(1, 2001).Select(Function(i) "<tetel><szamlaszam>S" & i & "</szamlaszam></tetel>"))
            Dim zip As String = ZipFajl(dir, "kiegy.zip", "<?xml version=""1.0"" encoding=""utf-8""?><kiegyenlites>" & tetelek & "</kiegyenlites>")
            XmlPost(dir, zip & ";KIEGY", svc.Url, Adoszam, "AZ1")
            Assert.Equal(3, Naplo(dir).Split({"OK|KIEGY-IN;ZIP|enc:utf-8|"}, StringSplitOptions.None).Length - 1)
            Dim darabok As XmlDocument() = svc.Kapott(Adoszam, "KIEGY-IN").Select(AddressOf Xml).ToArray()
            Assert.Equal({1000, 1000, 1}, darabok.Select(Function(x) x.SelectNodes("kiegyenlites/tetel").Count))
            Assert.All(darabok, Sub(x) Assert.Equal(Adoszam, x.SelectSingleNode("kiegyenlites/adoszam").InnerText))
        End Using
    End Sub

    <Fact>
    Sub ProxynKeresztul()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit(), port As Integer = SzabadPort(), naplofajl As String = Path.Combine(dir, "tinyproxy.log")
            Dim conf As String = Fajl(dir, "tinyproxy.conf", "Port " & port & vbLf & "Listen 127.0.0.1" & vbLf & "LogLevel Connect" & vbLf & "LogFile """ & naplofajl & """" & vbLf)
            Dim proxy As Diagnostics.Process = Indit("tinyproxy", "-d -c " & conf)
            Try
                Dim t As DateTime = Now
                ' AndAlso binds tighter than OrElse, so the wait ends once the proxy log shows
                ' Initializing or after 10 seconds.
                Do Until File.Exists(naplofajl) AndAlso File.ReadAllText(naplofajl).Contains("Initializing") OrElse Now - t > TimeSpan.FromSeconds(10)
                    Threading.Thread.Sleep(100)
                Loop
                ' The service by this machine's name: a loopback address never goes through a proxy.
                Dim url As String = "http://" & Net.Dns.GetHostName() & ":" & svc.Port & "/"
                XmlPost(dir, ZipFajl(dir, "csomag.zip", Ketszamla) & ";PROXY:127.0.0.1:" & port & ":tartomany", url, Adoszam, "AZ1")
                Assert.Contains("OK|SZAMLA-POST;ZIP||2 szamla", Naplo(dir))
                ' The proxy log must show the full URL being posted, which proves the call went
                ' through the proxy.
                Assert.Contains("POST " & url, File.ReadAllText(naplofajl))

                ' A00_FILE at the URL: option, path as given.
                Dim be As String = UjMappa()
                Fajl(be, "a.PDF", "%PDF-1.4 a")
                XmlPost(dir, be & ";MODE:PDF;DESC:A;PROXY:127.0.0.1:" & port & ":tartomany;URL:" & url & "Wmxml.asmx", url, Adoszam, "AZ1")
                Assert.Contains("POST " & url & "Wmxml.asmx", File.ReadAllText(naplofajl))
            Finally
                ' The proxy is killed in Finally so that a failed assertion does not leave it
                ' running.
                proxy.Kill()
            End Try

            ' A PROXY value with only a host must be rejected as incomplete.
            XmlPost(dir, ZipFajl(dir, "csomag.zip", Ketszamla) & ";PROXY:127.0.0.1", svc.Url, Adoszam, "AZ1")
            Assert.Contains("Hiányzó adat a proxy beállításokhoz", Hibatxt(dir))
        End Using
    End Sub

End Class
