' The rules of CFixTXT, through its own public calls, with the descriptor as fixtxt.xml beside the program.
Public Class CFixTXTTests

    ''' <summary>
    ''' Builds a CFixTXT from a descriptor text and printout lines. It overwrites the one fixtxt.xml
    ''' in the test's base folder, and the assembly attribute in Futtato, which runs the tests one
    ''' at a time, keeps these writes from clashing.
    ''' </summary>
    Private Shared Function Uj(leiro As String, sorok As String(), ByRef hiba As String) As CFixTXT
        File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory & "fixtxt.xml", leiro)
        ' Nothing for sorok gives a path in a fresh empty folder that is never written, for the
        ' missing-file error; otherwise the lines are joined by CRLF with no line break after the
        ' last.
        Dim txt As String = If(sorok Is Nothing, Path.Combine(UjMappa(), "nincs.txt"), Fajl(UjMappa(), "nyomtat.txt", String.Join(vbCrLf, sorok)))
        Return New CFixTXT(txt, hiba, "utf-8")
    End Function

    ''' <summary>
    ''' Runs the whole path a printout takes: the constructor, then feldolgoz, then attr_rendez. It
    ''' fails the test unless hiba stays empty and both calls answer OK, and it gives back the
    ''' XMLOUT document.
    ''' </summary>
    Private Shared Function Feldolgoz(leiro As String, ParamArray sorok As String()) As XmlDocument
        Dim hiba As String = ""
        Dim fix As CFixTXT = Uj(leiro, sorok, hiba)
        Assert.Equal("", hiba)
        Assert.Equal("OK", fix.feldolgoz(Nothing, 0, 0, 1, Nothing))
        Assert.Equal("OK", fix.attr_rendez(Nothing, 0))
        Return fix.XMLOUT
    End Function

    Private Shared Function Ertekek(x As XmlDocument, utvonal As String) As String()
        Return x.SelectNodes(utvonal).Cast(Of XmlNode).Select(Function(n) n.InnerText).ToArray()
    End Function

    <Fact>
    Sub FejlecEsTartomanyokTobbOldalon()
        Dim x As XmlDocument = Feldolgoz("<szamla><props><pageline>5</pageline><pagecolumn>20</pagecolumn><forms /></props><!-- megjegyzés --><szam>2;1-4</szam>" &
                                         "<sorok><sor TART=""3-6""><t>1-3</t></sor></sorok><masodik><m TART=""3-6;2""><t>1-3</t></m></masodik></szamla>",
                                         "FEJ", "SZ1", "L3", "L4", "L5", "L6", "L7", "L8", "L9", "L10")
        Assert.Equal("SZ1", x.SelectSingleNode("szamla/szam").InnerText)
        ' The second page's rows 3-5 give L8-L10. L7, its row 2, is in no range, while L6 still
        ' follows L5. The step of 2 in m keeps rows 3 and 5 of each page.
        Assert.Equal({"L3", "L4", "L5", "L6", "L8", "L9", "L10"}, Ertekek(x, "szamla/sorok/sor/t"))
        Assert.Equal({"L3", "L5", "L8", "L10"}, Ertekek(x, "szamla/masodik/m/t"))
        ' IDs count from 1 within each parent, so sorok and masodik number their own records.
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7"}, Ertekek(x, "szamla/sorok/sor/@ID"))
        Assert.Equal({"1", "2", "3", "4"}, Ertekek(x, "szamla/masodik/m/@ID"))
        Assert.DoesNotContain("TART", x.OuterXml)
        Assert.DoesNotContain("OK=", x.OuterXml)
        Assert.DoesNotContain("<!--", x.OuterXml)
        Assert.Null(x.SelectSingleNode("szamla/props"))
    End Sub

    <Fact>
    Sub FormulaSorokEsCsoportok()
        Dim x As XmlDocument = Feldolgoz("<szamla><props><pageline>10</pageline><pagecolumn>30</pagecolumn><forms><dc><type>DC</type><count>2</count><sep>;</sep><poz>1-20</poz></dc></forms></props>" &
                                         "<tetelek FORMULAS=""I""><ado TART=""3-9"" FORMULA=""DC""><kulcs>1-20</kulcs></ado><tetel TART=""3-9""><csop CSOP=""I"">1-3</csop><nev>4-20</nev></tetel></tetelek></szamla>",
                                         "FEJ", "SZ-1", "GR1", "   Alma", "a=1;b=2", "   Korte", "GR2", "   Szilva", "", "")
        ' The DC row (two ;-parts) is the formula record's alone; CSOP group rows make no record.
        Assert.Equal({"a=1;b=2"}, Ertekek(x, "szamla/tetelek/ado/kulcs"))
        Assert.Equal({"Alma", "Korte", "Szilva"}, Ertekek(x, "szamla/tetelek/tetel/nev"))
        ' The ado and tetel records share one count under the FORMULAS parent: four records, IDs
        ' 1-4.
        Assert.Equal({"1", "2", "3", "4"}, Ertekek(x, "szamla/tetelek/*/@ID"))
        Assert.DoesNotContain("FORMULAS", x.OuterXml)
        Assert.DoesNotContain("CSOP", x.OuterXml)

        Dim hiba As String = ""
        Dim fix As CFixTXT = Uj("<szamla><props><forms><dc><type>DC</type><count>2</count><sep>;</sep><poz>1-20</poz></dc></forms></props><tetelek><ado TART=""3-4"" FORMULA=""DC""><kulcs>1-20</kulcs></ado></tetelek></szamla>",
                                {"FEJ", "SZ", "a=1;b=2", ""}, hiba)
        ' feldolgoz reports two cases: a FORMULA on a child whose parent has no FORMULAS, and a
        ' FORMULA naming no form under forms.
        Assert.Contains("A szülő elemnél hiányzik a FORMULA attribútum: DC", fix.feldolgoz(Nothing, 0, 0, 1, Nothing))
        fix = Uj("<szamla><props><forms /></props><tetelek FORMULAS=""I""><ado TART=""3-4"" FORMULA=""XY""><kulcs>1-20</kulcs></ado></tetelek></szamla>", {"FEJ", "SZ", "a", ""}, hiba)
        Assert.Contains("Nincs ilyen nevű formula: XY", fix.feldolgoz(Nothing, 0, 0, 1, Nothing))
    End Sub

    <Fact>
    Sub KonstruktorHibai()
        Dim hiba As String = ""
        ' A descriptor without props fails in the constructor, which puts the message in hiba.
        Uj("<szamla><szam>2;1-4</szam></szamla>", {"FEJ", "SZ1"}, hiba)
        Assert.StartsWith("Hiba a TXT-t feldolgozó objektum létrehozásakor: ", hiba)
        Uj("<szamla><props /><szam>2;1-4</szam></szamla>", Nothing, hiba)
        Assert.Contains("nincs.txt file nem található", hiba)
    End Sub

End Class
