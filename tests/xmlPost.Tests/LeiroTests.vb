' The descriptor jobs (MODE with DESC:A or DESC:M), posted to A00_FILE of the service stand-in.
Public Class LeiroTests

    ''' <summary>
    ''' Used both as a path segment under svc.Adat and as the key for svc.Kapott, so every upload
    ''' check below depends on this value.
    ''' </summary>
    Const Adoszam As String = "12345678"

    ''' <summary>
    ''' Takes name and content pairs and writes each pair as a file in a new folder; for example,
    ''' ("a.PDF", "x", "b.PDF", "y") loops with i = 0 and i = 2. With no arguments the loop does not
    ''' run and the folder stays empty, while an odd count fails on fajlok(i + 1).
    ''' </summary>
    Private Shared Function Forras(ParamArray fajlok As String()) As String
        Dim d As String = UjMappa()
        For i As Integer = 0 To fajlok.Length - 1 Step 2
            Fajl(d, fajlok(i), fajlok(i + 1))
        Next
        Return d
    End Function

    <Fact>
    Sub PdfekFeladvaEsSzetvalogatva()
        Using svc As New Szolgaltatas
            ' The content of c.PDF lacks the %PDF- start that a.PDF and b.PDF have, and the
            ' assertions below expect c alone to land in FILES_ERROR.
            Dim dir As String = Telepit(), be As String = Forras("a.PDF", "%PDF-1.4 a", "b.PDF", "%PDF-1.4 b", "c.PDF", "hibás")
            XmlPost(dir, be & ";MODE:PDF;DESC:A;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            ' The source folder must end up empty, so the failed file is moved out as well.
            Assert.Empty(Directory.GetFiles(be))
            ' Only the first character of each stored name is compared, so whatever follows it
            ' does not matter, but the order must be a then b.
            Assert.Equal({"a", "b"}, Mappa(dir, "FILES_OK").Select(Function(f) f.Substring(0, 1)))
            Assert.StartsWith("c", Assert.Single(Mappa(dir, "FILES_ERROR")))
            Assert.Contains("<servicelog><fname>c.PDF</fname>", Hibatxt(dir))
            ' Only a and b reach the service, under the SZAMLA-VP folder of this tax number.
            Assert.Equal({"a.PDF", "b.PDF"}, svc.Kapott(Adoszam, "SZAMLA-VP").Select(AddressOf Path.GetFileName))

            dir = Telepit()
            be = Forras("d.PDF", "%PDF-1.4 d")
            ' With FILEDEL:1 the source still empties, but FILES_OK stays empty and Hibatxt
            ' reports nothing.
            XmlPost(dir, be & ";MODE:PDF;DESC:A;FILEDEL:1;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            Assert.Empty(Directory.GetFiles(be))
            Assert.Empty(Mappa(dir, "FILES_OK"))
            Assert.Equal("", Hibatxt(dir))
        End Using
    End Sub

    <Fact>
    Sub XmlEsTxtUtf8raAlakitva()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit(), be As String = Forras("egy.XML", "<szamla><szamlaszam>X1</szamlaszam><megj>A & B</megj></szamla>")
            ' Written in iso-8859-2 with a matching declaration, so the Hungarian invoice number
            ' only survives if the encoding is honoured.
            Fajl(be, "ket.XML", "<?xml version=""1.0"" encoding=""iso-8859-2""?><szamlak><szamla><szamlaszam>Árvíztűrő</szamlaszam></szamla><szamla /></szamlak>", Text.Encoding.GetEncoding("iso-8859-2"))
            Fajl(be, "ketto.XML", "<csomag><szamla><szamlaszam>K1</szamlaszam></szamla><szamla><szamlaszam>K2</szamlaszam></szamla></csomag>")
            Fajl(be, "kiterjesztes99.XML", "<csomag><szamla /><extension><group id=""99""><kv a=""1"" /></group></extension></csomag>")
            Fajl(be, "kiterjesztes.XML", "<csomag><szamla /><extension><grp template=""csoport"" id=""G1"" label=""Csop""><tetel id=""T1""><kv k=""x"" /></tetel><tetel id=""T2"" /><kv k=""y"" /></grp>" &
                 "<o template=""oszamla"" id=""O1""><sor k=""z"" /></o></extension></csomag>")
            XmlPost(dir, be & ";MODE:XML;DESC:A;ENC:iso-8859-2;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            Assert.Equal("", Hibatxt(dir))
            ' Reads the copy the service stored at svc.Adat/Adoszam/SZAMLA-VP/name.
            Dim kapott As Func(Of String, XmlDocument) = Function(nev) Xml(Path.Combine(svc.Adat, Adoszam, "SZAMLA-VP", nev))
            Assert.Equal("A & B", kapott("egy.XML").SelectSingleNode("szamlak/szamla[@ID='1']/megj").InnerText)
            Assert.Equal("Árvíztűrő", kapott("ket.XML").SelectSingleNode("szamlak/szamla/szamlaszam").InnerText)
            Assert.Equal({"K1", "K2"}, kapott("ketto.XML").SelectNodes("szamlak/szamla/szamlaszam").Cast(Of XmlNode).Select(Function(n) n.InnerText))
            ' A group with id 99 loses its wrapper, and its kv gains only an empty oszamlaid.
            Assert.Equal("<extension><kv a=""1"" oszamlaid="""" /></extension>", kapott("kiterjesztes99.XML").SelectSingleNode("szamlak/szamla[@ID='1']/extension").OuterXml)
            ' Traced: kv k="x" under tetel T1 in grp G1 becomes kv tetelid="T1" groupid="G1"
            ' groupnev="Csop" k="x". The empty tetel T2 still yields a kv, the bare kv gets
            ' groupid only, and the sor under o O1 gets oszamlaid="O1".
            Assert.Equal("<extension><kv tetelid=""T1"" groupid=""G1"" groupnev=""Csop"" k=""x"" /><kv tetelid=""T2"" groupid=""G1"" groupnev=""Csop"" /><kv groupid=""G1"" k=""y"" /><sor oszamlaid=""O1"" k=""z"" /></extension>",
                         kapott("kiterjesztes.XML").SelectSingleNode("szamlak/szamla/extension").OuterXml)

            dir = Telepit()
            ' The file is created empty and then rewritten in iso-8859-2, so it holds non-UTF-8
            ' bytes.
            be = Forras("nyomtat.PRN", "")
            Fajl(be, "nyomtat.PRN", "Számla összesen", Text.Encoding.GetEncoding("iso-8859-2"))
            Fajl(be, "kimarad.TXT", "más")
            ' EXT:PRN narrows the pick to .PRN files, so kimarad.TXT must stay in the source
            ' folder.
            XmlPost(dir, be & ";MODE:TXT;DESC:A;EXT:PRN;ENC:iso-8859-2;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            ' File.ReadAllText reads UTF-8 by default, so equal text shows the content was
            ' converted.
            Assert.Equal("Számla összesen", File.ReadAllText(Path.Combine(svc.Adat, Adoszam, "SZAMLA-VP", "nyomtat.PRN")))
            Assert.True(File.Exists(Path.Combine(be, "kimarad.TXT")))
        End Using
    End Sub

    <Fact>
    Sub MaxFileDarabSzerintKotegekben()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit(), be As String = Forras("1.TXT", "a", "2.TXT", "b", "3.TXT", "c", "4.TXT", "d", "5.TXT", "e")
            XmlPost(dir, be & ";MODE:TXT;DESC:A;MAXFILEDARAB:2;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            ' The split count minus one gives the number of HTTP calls; five files with
            ' MAXFILEDARAB:2 make batches of 2, 2 and 1, which is 3 calls.
            Assert.Equal(3, Naplo(dir).Split({"SERVICE : HTTP hívás"}, StringSplitOptions.None).Length - 1)
            Assert.Equal(5, Mappa(dir, "FILES_OK").Length)
            Assert.Equal(5, svc.Kapott(Adoszam, "SZAMLA-VP").Length)
        End Using
    End Sub

    <Fact>
    Sub KeziLeiroBetoltve()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit(), be As String = Forras("m.XML", "<szamlak><szamla><szamlaszam>M1</szamlaszam></szamla></szamlak>", "csatolt.TXT", "melléklet")
            ' The descriptor names m.XML by full path, and its csatoltfile value 1 links it to
            ' file ID 1, which is csatolt.TXT.
            Dim leiro As String = Fajl(be, "leiro.XML", "<package><mode>SZAMLA-VP</mode><szamlak><szamla ID=""1""><fname>" & Path.Combine(be, "m.XML") & "</fname><data></data><csatoltfile>1</csatoltfile></szamla>" &
                "<csatoltfileok><file ID=""1""><tipus></tipus><filename>" & Path.Combine(be, "csatolt.TXT") & "</filename><data></data></file></csatoltfileok></szamlak><group><ftype></ftype><enc></enc></group></package>")
            XmlPost(dir, leiro & ";MODE:XML;DESC:M;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            Assert.Equal("", Hibatxt(dir))
            Assert.Equal({"csatolt.TXT", "m.XML"}, svc.Kapott(Adoszam, "SZAMLA-VP").Select(AddressOf Path.GetFileName).OrderBy(Function(f) f))
            Assert.StartsWith("leiro", Assert.Single(Mappa(dir, "FILES_OK")))

            ' Reuses the descriptor copy kept in today's yy-MM-dd FILES_OK folder with m.XML
            ' swapped for a file that does not exist.
            leiro = Fajl(be, "leiro2.XML", File.ReadAllText(Path.Combine(dir, "XMLPOSTLOG", Now.ToString("yy-MM-dd"), "FILES_OK", Mappa(dir, "FILES_OK")(0))).Replace("m.XML", "nincs.XML"))
            XmlPost(dir, leiro & ";MODE:XML;DESC:M;URL:" & svc.Url, svc.Url, Adoszam, "AZ1")
            Assert.Contains(Path.Combine(be, "nincs.XML") & " állomány nem található!", Hibatxt(dir))
        End Using
    End Sub

    <Theory>
    <InlineData(";MODE:DOC;DESC:A", "Hibás mód paraméter MODE értéke nem lehet: DOC")>
    <InlineData(";MODE:PDF;DESC:X", "Hibás DESC paraméter, értéke nem lehet: X")>
    <InlineData("a.PDF;MODE:TXT;DESC:A", "A file kiterjesztése nem egyezik meg a megadott MODE értékkel")>
    <InlineData(";MODE:XML;DESC:A", "könyvtárban egyetlen .XML állomány sem található")>
    Sub HibasErtekek(elso As String, uzenet As String)
        Dim dir As String = Telepit(), be As String = Forras("a.PDF", "%PDF-1.4 a")
        ' Path.Combine puts a separator between the folder and each row's text, so the third row
        ' names a.PDF inside the folder. The fourth row's folder holds only a.PDF, which is why no
        ' .XML is found.
        XmlPost(dir, Path.Combine(be, elso), "http://127.0.0.1:1/", Adoszam, "AZ1")
        Assert.Contains(uzenet, Hibatxt(dir))
    End Sub

End Class
