' Fixed-position printouts (MODE:TXT;DESC:F): read by the built-in descriptor or fixtxt.xml, then posted.
Public Class FixTxtTests

    Const Adoszam As String = "12345678"

    ' A printout in the built-in layout (see the README): header rows 2-4, items from row 7. With
    ' oldalak it is that many whole pages of 60 lines, each with its items from row 7.
    Private Shared Function Nyomtatvany(dir As String, n As Integer, Optional oldalak As Integer = 0) As String
        ' FEJLEC is row 1, so each page block starts at row 2. A block is 7 content lines, then 24
        ' blank lines for a single page, or 53 to fill each 60-line page; a later page's row 1 is
        ' then the previous block's last blank line.
        Dim sorok As New List(Of String) From {"FEJLEC"}
        For oldal = 1 To Math.Max(oldalak, 1)
            sorok.AddRange({"SZ-2026-" & n, "2026-12-01", "Vevo Kft " & n, "", "Megnevezes"})
            ' Name in columns 1-40, quantity right-aligned in 41-50, value in 51-65.
            sorok.Add("Alma".PadRight(40) & "3".PadLeft(10) & "300".PadLeft(15))
            ' Korte's quantity is the page number plus 1, so every page's items differ: 2 on page
            ' 1, 3 on page 2.
            sorok.Add("Korte".PadRight(40) & CStr(oldal + 1).PadLeft(10) & "250".PadLeft(15))
            sorok.AddRange(Enumerable.Repeat("", If(oldalak = 0, 24, 53)))
        Next
        Return Fajl(dir, "p" & n & ".TXT", String.Join(vbCrLf, sorok) & vbCrLf)
    End Function

    <Fact>
    Sub KonyvtarNyomtatvanyaiFeladva()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit(), be As String = UjMappa()
            Nyomtatvany(be, 1)
            Nyomtatvany(be, 2)
            XmlPost(dir, be & ";MODE:TXT;DESC:F", svc.Url, Adoszam, "AZ1")
            Assert.Equal("", Hibatxt(dir))
            Dim kapott As XmlDocument() = svc.Kapott(Adoszam, "SZAMLA-POST").Select(AddressOf Xml).ToArray()
            Assert.Equal({"SZ-2026-1", "SZ-2026-2"}, kapott.Select(Function(x) x.SelectSingleNode("szamlak/szamla/szamlaszam").InnerText).OrderBy(Function(s) s))
            Dim elso As XmlNode = kapott(0).SelectSingleNode("szamlak/szamla")
            Assert.Equal("2026-12-01", elso("kelt").InnerText)
            ' Both printouts carry the same items, and only the header rows depend on n, so the
            ' first arrival can be checked either way.
            Assert.Equal({"Alma|3|300", "Korte|2|250"}, elso.SelectNodes("tetelek/tetel").Cast(Of XmlNode).Select(Function(t) t("megnevezes").InnerText & "|" & t("mennyiseg").InnerText & "|" & t("ertek").InnerText))
            Assert.Contains("OK|SZAMLA-POST;ZIP|enc:utf-8|1 szamla", Naplo(dir))
        End Using
    End Sub

    <Fact>
    Sub TeljesOldalakraVegzodoNyomtatvanyok()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit(), be As String = UjMappa()
            Nyomtatvany(be, 6, 1)
            Nyomtatvany(be, 7, 2)
            XmlPost(dir, be & ";MODE:TXT;DESC:F", svc.Url, Adoszam, "AZ1")
            Assert.Equal("", Hibatxt(dir))
            Dim tetelek As String() = svc.Kapott(Adoszam, "SZAMLA-POST").Select(AddressOf Xml).OrderBy(Function(x) x.SelectSingleNode("szamlak/szamla/szamlaszam").InnerText).
                Select(Function(x) String.Join(",", x.SelectNodes("szamlak/szamla/tetelek/tetel/mennyiseg").Cast(Of XmlNode).Select(Function(t) t.InnerText))).ToArray()
            ' p6 is one page: Alma 3, Korte 2. p7 is two pages, the second adding Alma 3 and Korte
            ' 3, all in one invoice.
            Assert.Equal({"3,2", "3,2,3,3"}, tetelek)
        End Using
    End Sub

    <Fact>
    Sub EgyNyomtatvanyFeladva()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit()
            XmlPost(dir, Nyomtatvany(UjMappa(), 3) & ";MODE:TXT;DESC:F", svc.Url, Adoszam, "AZ1")
            Assert.Equal("", Hibatxt(dir))
            Assert.Equal("Vevo Kft 3", Xml(Assert.Single(svc.Kapott(Adoszam, "SZAMLA-POST"))).SelectSingleNode("szamlak/szamla/vevo").InnerText)
        End Using
    End Sub

    <Fact>
    Sub FixtxtXmlFeluliras()
        Using svc As New Szolgaltatas
            Dim dir As String = Telepit()
            Fajl(dir, "fixtxt.xml", "<szamla><props><pageline>60</pageline><pagecolumn>80</pagecolumn><forms /></props><sorszam>2;4-9</sorszam></szamla>")
            XmlPost(dir, Nyomtatvany(UjMappa(), 4) & ";MODE:TXT;DESC:F", svc.Url, Adoszam, "AZ1")
            Dim szamla As XmlNode = Xml(Assert.Single(svc.Kapott(Adoszam, "SZAMLA-POST"))).SelectSingleNode("szamlak/szamla")
            ' sorszam reads row 2, columns 4-9, of SZ-2026-4, which gives 2026-4. Built-in fields
            ' such as vevo are gone because the file replaces the built-in descriptor rather than
            ' adding to it.
            Assert.Equal("2026-4", szamla("sorszam").InnerText)
            Assert.Null(szamla("vevo"))
        End Using
    End Sub

    <Fact>
    Sub HibasBemenet()
        Dim dir As String = Telepit(), txt As String = Nyomtatvany(UjMappa(), 5)
        File.Copy(txt, Path.ChangeExtension(txt, "PDF"))
        XmlPost(dir, Path.ChangeExtension(txt, "PDF") & ";MODE:PDF;DESC:F", "http://127.0.0.1:1/", Adoszam, "AZ1")
        Assert.Contains("Fix pozíciós feldolgozásnál a bemeneti állomány csak txt lehet", Hibatxt(dir))

        ' Columns 70-90 reach past the pagecolumn of 80, which gives the descriptor-value error.
        Fajl(dir, "fixtxt.xml", "<szamla><props><pagecolumn>80</pagecolumn></props><sorszam>2;70-90</sorszam></szamla>")
        XmlPost(dir, txt & ";MODE:TXT;DESC:F", "http://127.0.0.1:1/", Adoszam, "AZ1")
        Assert.Contains("Hibás leíró érték", Hibatxt(dir))
    End Sub

End Class
