' Turns a fixed-layout text file into XML by filling a descriptor document with values cut from
' given rows and columns of the file's pages. The constructor loads the descriptor (fixtxt.xml
' beside the application, else the embedded resource), takes page size and formula definitions
' from its props node, drops that node, and splits the text into pages of padded lines. feldolgoz
' then walks the descriptor recursively. It replaces position texts with read values for single
' fields, and clones record templates once per row of a TART range, marking each clone with an OK
' number. attr_rendez must run afterwards: it turns those OK marks into ID attributes and removes
' templates, comments and helper attributes, leaving the result in XMLOUT. Failures travel up as
' message strings, with "OK" meaning success.
Imports System.Xml
Imports System.IO
Public Class CFixTXT
    ''' <summary>
    ''' Descriptor document; feldolgoz and attr_rendez rewrite it in place, and XMLOUT hands out
    ''' this same instance.
    ''' </summary>
    Private _leiroXML As XmlDocument = New XmlDocument
    ''' <summary>
    ''' Lines per page and padded line width; these defaults hold unless props/pageline or
    ''' props/pagecolumn has a non-empty value.
    ''' </summary>
    Private _pageline As Integer = 25
    Private _pagecolumn As Integer = 82
    ''' <summary>
    ''' One entry per page, each a list of lines padded to _pagecolumn; page 0 starts with the line
    ''' after the file's first line.
    ''' </summary>
    Private _szamlatxt() As List(Of String)
    ''' <summary>
    ''' Children of props/forms, searched by element name when a template carries a FORMULA
    ''' attribute; stays Nothing if there is no forms node.
    ''' </summary>
    Private _FormulaList As XmlNodeList


    ''' <summary>
    ''' Returns the descriptor itself, so it shows read values only once feldolgoz has run on it.
    ''' </summary>
    Public ReadOnly Property XMLOUT As XmlDocument
        Get
            Return Me._leiroXML
        End Get
    End Property

    ''' <summary>
    ''' pozicio is "from-to;rowoffset", e.g. "5-12;2" reads columns 5 to 12 of the row two below
    ''' aktsor, and a single number reads one column. Failures come back as a message, not an
    ''' exception.
    ''' </summary>
    Private Function kiolvas(ByVal aktoldal As Integer, ByVal aktsor As Integer, ByVal pozicio As String, ByRef ertek As String) As String
        Try
            ertek = ""
            Dim apoz() As String = Split(pozicio, ";")
            Dim oszloptol As Integer = 0
            Dim oszlopig As Integer = 0
            Dim ysor As Integer = 0
            ' Position parse errors get their own prefix here and are then wrapped again by the
            ' outer handler, so callers only see a returned string.
            Try
                'VÁLTOZÓ POZÍCIÓ FELDOLGOZÁSA
                If apoz.Count > 1 Then
                    ysor = CInt(apoz(1))
                End If
                ' The offset moves the row before reading; with no ';' part it stays 0, so "7" at
                ' row 10 reads column 7 of row 10.
                aktsor = aktsor + ysor
                Dim akoz() As String = Split(apoz(0), "-")
                oszloptol = CInt(akoz(0))
                ' A single column makes from and to equal, so one character is taken.
                If akoz.Count < 2 Then
                    oszlopig = oszloptol
                Else
                    oszlopig = CInt(akoz(1))
                End If
            Catch ex As Exception
                Throw New Exception("Hibás pozíció érték: " & ex.Message)
            End Try
            Dim txtret As String = ""
            ' aktoldal picks the page; an index outside the page array raises, and that ends up in
            ' the returned message.
            txtret = txtolvas(_szamlatxt(aktoldal), aktsor, oszloptol, oszlopig, ertek)
            If txtret <> "OK" Then
                Throw New Exception(txtret)
            End If
            kiolvas = "OK"
        Catch ex As Exception
            kiolvas = "Hiba az érték kiolvasásakor: " & ex.Message
        End Try
    End Function

    Private Function txtolvas(ByVal szamlaoldal As List(Of String), ByVal sor As Integer, ByVal oszloptol As Integer, ByVal oszlopig As Integer, ByRef ertek As String) As String
        Try
            ertek = ""
            sor = sor - 1
            ' An index outside the page makes List.Item throw, and the Catch turns that into the
            ' returned message.
            If szamlaoldal.Item(sor - 1) Is Nothing Then
                Throw New Exception("Nem létezik " & sor.ToString & ". sor a txt-ben")
            End If
            Dim aktsor As String = szamlaoldal.Item(sor - 1)
            ' Lines are padded to _pagecolumn, so any column within that width exists even on
            ' short source lines.
            If aktsor.Length < oszlopig - 1 Then
                Throw New Exception("Nem létező oszlop pozícioó a txt " & sor.ToString & " sorában: " & oszloptol.ToString & "-" & oszlopig.ToString)
            End If
            ' Columns are 1-based and inclusive: 5-12 becomes Substring(4, 8), and the padding
            ' spaces of the fixed layout are trimmed away.
            ertek = Trim(aktsor.Substring(oszloptol - 1, oszlopig - oszloptol + 1))
            txtolvas = "OK"
        Catch ex As Exception
            txtolvas = "Hiba a txt olvasásakor: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Recursive walk over the descriptor; a caller passes Nothing to start at the root. sortol,
    ''' sorig and sorstep go down by value, so a TART sets the row range for its element and
    ''' descendants only. With sortol or sorig at 0, a field's text is a single row;position pair;
    ''' otherwise the field's template is cloned for every row of every page. Errors come back as
    ''' messages.
    ''' </summary>
    Public Function feldolgoz(ByRef elem As XmlNode, ByVal sortol As Integer, ByVal sorig As Integer, ByVal sorstep As Integer, ByVal formulasorok As List(Of String)) As String
        Try
            If elem Is Nothing Then
                elem = _leiroXML.DocumentElement
            End If
            ' Records cloned below are appended next to their template with an OK attribute, so
            ' when the enclosing loop reaches them they return at once instead of being cloned
            ' again.
            If Not elem.Attributes("OK") Is Nothing Then
                'A CSOPORTOKAT NEM KELL FELDOLGOZNI
                Return "OK"
            End If

            Dim tartomany As String = ""
            ' TART is "from-to;step", e.g. "10-30;2" gives rows 10, 12, ... 30. Without ';' the
            ' caller's step is kept, and a single number makes from and to equal.
            If Not elem.Attributes("TART") Is Nothing Then
                tartomany = elem.Attributes("TART").Value
                Dim apoz() As String = Split(elem.Attributes("TART").Value, ";")
                If apoz.Count > 1 Then
                    sorstep = CInt(apoz(1))
                    tartomany = apoz(0)
                End If
                Dim akoz() As String = Split(tartomany, "-")
                If akoz.Count = 0 Then
                    Throw New Exception("Hiányzó sor tartomány " & elem.Name)
                End If
                Try
                    sortol = CInt(akoz(0))
                    If akoz.Count = 1 Then
                        sorig = sortol
                    Else
                        sorig = CInt(akoz(1))
                    End If
                Catch ex As Exception
                    Throw New Exception("Hibás sor érték " & elem.Name)
                End Try
            End If

            If Not elem.Attributes("FORMULAS") Is Nothing Then
                'A FORMULAS MEGJELÖLÉSSEL RENDELKEZŐ FORMÁK LESZNEK DUPLIKÁLÁSRON ALAPÉRTELMEZETTEN
                'csak egy szintig vesszük, azaz a gyerekelemeiket nem
                If elem.Attributes("FORMULAS").Value.ToUpper = "I" Then
                    ' A list is created only if none was handed down; descendants receive the same
                    ' list object and add to it, so rows claimed under one template are seen by
                    ' the other templates below this element.
                    If formulasorok Is Nothing Then
                        formulasorok = New List(Of String)
                    End If
                End If
            End If

            If elem.HasChildNodes Then
                Dim nlist As XmlNodeList = elem.ChildNodes
                ' Element children are handled first-to-last; a non-OK reply is rethrown, so the
                ' first failure aborts the whole walk with its message nested inside.
                For Each child As XmlNode In nlist
                    Select Case child.NodeType
                        Case XmlNodeType.Element
                            Dim ret As String = ""
                            'recorze haladunk visszafele
                            ret = feldolgoz(child, sortol, sorig, sorstep, formulasorok)
                            If ret <> "OK" Then
                                Throw New Exception(ret)
                            End If
                        Case XmlNodeType.Text
                            'érték kipakolása
                            'végig kell lépni a tartományon
                            'kérdés a formulásoknál mi a szabály!!
                            'az első gazdasági eseményenként veszünk fel új sort??? 
                            'vagy minden gazdasági eseményre vesz fel egy sort.
                            Dim Ertek As String = ""
                            Dim hiba As String = ""
                            ' child is a text node, so its parent is the field whose text holds
                            ' the position; a field with empty text is left alone.
                            If child.ParentNode.InnerText = "" Then
                                Continue For
                            End If
                            ' Without a row range the field text is "row;position", e.g. "3;5-12"
                            ' reads columns 5 to 12 of row 3 on the first page. Anything after a
                            ' second ';' is not used, since only the first two parts are passed
                            ' on.
                            If (sortol = 0) Or (sorig = 0) Then
                                'sor függő érték lekérés --> csak egy értéket kérünk le rögtön:
                                'kérem itt megvizsgálni, hogy többször előfordulhat-e ugyanaz a védett blokk
                                'nehéz lesz majd ezt feldolgozni
                                Try
                                    Dim apoz() As String = Split(child.ParentNode.InnerText, ";")
                                    hiba = kiolvas(0, CInt(apoz(0)), apoz(1), Ertek)
                                    If hiba <> "OK" Then
                                        Throw New Exception(hiba)
                                    End If
                                    'A kapott értéket beírom...
                                    child.ParentNode.InnerText = Ertek
                                Catch ex As Exception
                                    Throw New Exception("Hibás leíró érték " & ex.Message & "(" & child.ParentNode.Name & "=" & child.ParentNode.InnerText & ")")
                                End Try
                            Else
                                ' akttabla numbers the records this field fills and restarts at 1
                                ' for every field, so the n-th produced row of one field meets the
                                ' n-th row of its sibling fields in one record. aktcsopertek and
                                ' aktcsopmezo carry the last group row's value and field name.
                                Dim akttabla As Integer = 1
                                Dim aktcsopertek As String = ""
                                Dim formula As Boolean = False
                                Dim aktcsopmezo As String = ""
                                Dim formulaerteelem As Boolean = False
                                ' Every page is scanned with the same row range, so one template
                                ' describes a block repeating at the same place on each page.
                                For i = 0 To _szamlatxt.Count - 1
                                    For aktsor = sortol To sorig Step sorstep
                                        Dim formulanev As String = ""
                                        ' child.ParentNode.ParentNode is the record template
                                        ' holding this field; its FORMULA names the _FormulaList
                                        ' entry that decides whether a row counts.
                                        If Not (child.ParentNode.ParentNode.Attributes("FORMULA") Is Nothing) Then
                                            'a számomra elem formula attributummal van ellátva
                                            formulanev = child.ParentNode.ParentNode.Attributes("FORMULA").Value.ToUpper
                                            Dim formula_node As XmlNode
                                            ' Both sides are upper-cased, so the formula element's
                                            ' name only has to match the attribute value ignoring
                                            ' case.
                                            For Each n As XmlNode In _FormulaList
                                                If n.Name.ToUpper = formulanev Then
                                                    formula_node = n
                                                    Exit For
                                                End If
                                            Next
                                            If Not formula_node Is Nothing Then
                                                'Ezen a ponton biztosan az oszlop szerint ismétlődő formókról van szó!! - awk legyen ilyen
                                                If formula_node.SelectSingleNode("type") Is Nothing Then
                                                    Throw New Exception("Hibás formula: " & formulanev & ", hiányzó type mező")
                                                End If
                                                Dim formulatipus As String = formula_node.SelectSingleNode("type").InnerText
                                                Select Case formulatipus.ToUpper
                                                    Case "DC"
                                                        'DC EDDIG TELJESEN OK
                                                        'az adott oszlopban vannak adatok az esetek feléb - mivel ugye minden adathoz van negy mező
                                                        'tehát jöhet pl: kto=12Ft;tko=15Ft -->agg
                                                        'vagy mivel biztosan öt mező: kto=12Ft;tko=15Ft;src=;kft=0Ft;ktd=15% -->desc
                                                        Dim ildb As Integer = 0
                                                        Dim isep As String = ""
                                                        If formula_node.SelectSingleNode("count") Is Nothing Then
                                                            Throw New Exception("Hibás formula: " & formulanev & ", hiányzó count mező")
                                                        End If
                                                        ' A DC formula needs count, sep and poz; a row
                                                        ' qualifies only when the text at poz splits by sep
                                                        ' into exactly count non-empty pieces.
                                                        ildb = CInt(formula_node.SelectSingleNode("count").InnerText)
                                                        If formula_node.SelectSingleNode("sep") Is Nothing Then
                                                            Throw New Exception("Hibás formula: " & formulanev & ", hiányzó sep mező")
                                                        End If
                                                        isep = formula_node.SelectSingleNode("sep").InnerText
                                                        'FOCO: szóköz probléma - Egyszerüen oldjuk meg! mert baromság!
                                                        Dim vtomb As Char() = isep.ToCharArray
                                                        ' A sep written as underscore plus space loses the
                                                        ' underscore, so "_ ;" splits on " ;".
                                                        If vtomb.Count >= 2 Then
                                                            If vtomb(0) = "_" And vtomb(1) = " " Then
                                                                vtomb(0) = ""
                                                                isep = ""
                                                                For i2 = 1 To vtomb.Count - 1
                                                                    isep = isep & vtomb(i2)
                                                                Next
                                                                vtomb = isep.ToCharArray
                                                            End If
                                                        End If
                                                        If formula_node.SelectSingleNode("poz") Is Nothing Then
                                                            Throw New Exception("Hibás formula: " & formulanev & ", hiányzó poz mező")
                                                        End If
                                                        Dim ilista As String = ""
                                                        ' poz uses the same "from-to;rowoffset" syntax as
                                                        ' field positions and is read at the current page
                                                        ' and row.
                                                        hiba = kiolvas(i, aktsor, formula_node.SelectSingleNode("poz").InnerText, ilista)
                                                        If hiba <> "OK" Then
                                                            Throw New Exception("Hibás oszlop pozíció a formulában: " & formulanev)
                                                        End If
                                                        ' Example: with sep ";" and count 2,
                                                        ' "kto=12Ft;tko=15Ft" gives two non-empty pieces and
                                                        ' qualifies, while "kto=12Ft;" gives one and does
                                                        ' not.
                                                        Dim value() As String = Split(ilista, isep)
                                                        Dim ksdb As Integer = 0
                                                        For Each e As String In value
                                                            If e <> "" Then
                                                                ksdb = ksdb + 1
                                                            End If
                                                        Next
                                                        If ksdb = ildb Then
                                                            'PROBLÉMA: EZ MÉG MINDIG SOK, P&L AGG-BÓL MEG IS KÉR NEKEM, DE 
                                                            'JELENLEG OK, HISZEN POZITIVAN VISZSZAADJA A FORMULA OSZLOPOKAT
                                                            'CSAK TOVÁBBI feldolgozás kell a formula csoportokra bontásához
                                                            If formulasorok Is Nothing Then
                                                                Throw New Exception("A szülő elemnél hiányzik a FORMULA attribútum: " & formulanev)
                                                            End If
                                                            ' A qualifying row is recorded as "page;row" in the
                                                            ' shared list, and this field counts as a formula
                                                            ' field for the rest of its scan, since
                                                            ' formulaerteelem is never reset.
                                                            formulasorok.Add(i.ToString & ";" & aktsor.ToString)
                                                            formulaerteelem = True
                                                        Else
                                                            ' A row failing the formula still uses up a record
                                                            ' number, keeping later rows aligned with the other
                                                            ' fields, and Continue For moves to the next row.
                                                            akttabla = akttabla + 1
                                                            Continue For
                                                        End If
                                                    ' BOOL makes no check, so such rows go on to be
                                                    ' cloned like rows without a formula.
                                                    Case "BOOL"

                                                        'BOOL - Csak akkor illeszt be új sort, haha egy adott oszlopban csak egy érték van

                                                    Case Else
                                                        Throw New Exception("Hibás formula típus: " & formulatipus & " Formula: " & formulanev)
                                                End Select
                                            Else
                                                Throw New Exception("Nincs ilyen nevű formula: " & formulanev)
                                            End If
                                        End If
                                        ' Rows already claimed in the shared list are skipped by a
                                        ' field that has not matched a formula row itself. The
                                        ' page and row parts are strings, compared numerically
                                        ' with i and aktsor.
                                        If Not formulasorok Is Nothing Then
                                            'Azokat a szülő elemeket kell végigkövetni, amelyek szöveges ismétlődést tartalmaznak
                                            Dim felvan As Boolean = False
                                            For Each formulasor As String In formulasorok
                                                Dim formulasorresz() As String = Split(formulasor, ";")
                                                If formulasorresz(0) = i And formulasorresz(1) = aktsor Then
                                                    felvan = True
                                                    Exit For
                                                End If
                                            Next
                                            If formulaerteelem = False And felvan = True Then
                                                Continue For
                                            End If
                                        End If
                                        ' Each row works on a fresh deep copy of the template; its
                                        ' fields are all emptied below before one of them is
                                        ' filled.
                                        Dim celelem As XmlElement = CType(child.ParentNode.ParentNode.CloneNode(True), XmlElement)
                                        Dim formulasormezo As String = ""
                                        Dim csopmezo As String = ""
                                        For Each celelemchild As XmlNode In celelem
                                            If celelemchild.NodeType = XmlNodeType.Element Then
                                                If Not celelemchild.Attributes("CSOP") Is Nothing Then
                                                    ' A non-empty CSOP="I" field marks the row as a
                                                    ' group row and remembers which field carried it; an
                                                    ' empty one clears the mark.
                                                    If celelemchild.Attributes("CSOP").Value = "I" Then
                                                        hiba = kiolvas(i, aktsor, celelemchild.InnerText, formulasormezo)
                                                        If hiba <> "OK" Then
                                                            Throw New Exception("Hibás leíró érték (" & celelemchild.Name & "=" & celelemchild.InnerText & ")")
                                                        End If
                                                        If formulasormezo = "" Then
                                                            formula = False
                                                        Else
                                                            csopmezo = celelemchild.Name
                                                            formula = True
                                                        End If
                                                    ElseIf celelemchild.Attributes("CSOP").Value = "N" Then
                                                        ' A non-empty CSOP="N" field cancels any group mark
                                                        ' found so far in this row, making it a normal
                                                        ' record. The checks run in child order, so a later
                                                        ' CSOP="I" field can set the mark again.
                                                        Dim hformulasormezo As String = ""
                                                        hiba = kiolvas(i, aktsor, celelemchild.InnerText, hformulasormezo)
                                                        If hiba <> "OK" Then
                                                            Throw New Exception("Hibás leíró érték (" & celelemchild.Name & "=" & celelemchild.InnerText & ")")
                                                        End If
                                                        If hformulasormezo <> "" Then
                                                            'Ha egy olyan CSOP ismétlődik, amely nem az, amely az ismétlődési szabály, akkor amennyiben az nem NULL értéket ad vissza
                                                            'a fülőbb itt lévő sorokat figyelmen kívül kell hagynunk...
                                                            'Ez akkor lehet, amikor csak adott tételszámra ismétlődik a nyugta - Pl: számlatükör, üzemanyagadó, kommunikációs adó
                                                            'ilyenkor csak a szabály azonosításra kerülő sorokat marad.
                                                            formulasormezo = ""
                                                            formula = False
                                                            csopmezo = ""
                                                        End If
                                                    End If
                                                End If
                                                ' Every element of the copy is emptied, so fields
                                                ' other than the one being filled stay blank unless
                                                ' a sibling's scan fills them in the same record.
                                                celelemchild.InnerText = ""
                                            End If
                                        Next
                                        ' A non-empty CSOP="I" field makes the row a group row,
                                        ' and no clone is appended for it. Its value later
                                        ' replaces the field named by aktcsopmezo in the
                                        ' following records.
                                        If formula = True Then
                                            'formula csoportot kell azonosítani amely adott oszlop szerinti ismétlődés: Pl: DC sortípus
                                            aktcsopertek = formulasormezo
                                            ' The group value carries over to later rows and pages
                                            ' until another group row replaces it.
                                            aktcsopmezo = csopmezo
                                        Else
                                            'A következő részlet nem túl elegáns, de gyorsan megoldja azt a problémát, hogy ne szúródjanak be
                                            'üres szoveges sorok a nyers sorozatba
                                            celelem.Attributes.RemoveAll()
                                            ' Dropping the copy's attributes removes TART and
                                            ' FORMULA, so attr_rendez, which deletes elements
                                            ' still carrying TART, keeps the copy. OK carries the
                                            ' record number, which stops feldolgoz from revisiting
                                            ' the copy and lets later fields find it.
                                            Dim attr1 As XmlAttribute = _leiroXML.CreateAttribute("OK")
                                            attr1.Value = Convert.ToString(akttabla)
                                            celelem.Attributes.Append(attr1)
                                            ' The field's own position is read at the current page
                                            ' and row; an empty result adds nothing, but the
                                            ' record number is still used up below.
                                            hiba = kiolvas(i, aktsor, child.ParentNode.InnerText, Ertek)
                                            If hiba <> "OK" Then
                                                Throw New Exception("Hibás leíró érték (" & child.ParentNode.Name & "=" & child.ParentNode.InnerText & ")")
                                            End If
                                            If Ertek <> "" Then
                                                ' When this field carried the last group row, the
                                                ' remembered group value is written instead of the
                                                ' row's own text.
                                                If child.ParentNode.Name = aktcsopmezo Then
                                                    'X ITT CSOP MÓDOSÍTÓ IS LEHET - EZ EGY CSOP ISMÉTLŐDÉS VOLT...
                                                    celelem.SelectSingleNode(child.ParentNode.Name).InnerText = aktcsopertek
                                                Else
                                                    celelem.SelectSingleNode(child.ParentNode.Name).InnerText = Ertek
                                                End If
                                                ' Ez a próbálkozás eléggé önkényes
                                                Dim akterteke As XmlNode = child.ParentNode.ParentNode.ParentNode.SelectSingleNode(child.ParentNode.ParentNode.Name & " [@OK='" & akttabla.ToString & "']")
                                                If akterteke Is Nothing Then
                                                    child.ParentNode.ParentNode.ParentNode.AppendChild(celelem)
                                                Else
                                                    akterteke.SelectSingleNode(child.ParentNode.Name).InnerText = celelem.SelectSingleNode(child.ParentNode.Name).InnerText
                                                End If
                                            End If
                                            ' Advances once per processed row, empty or not, but
                                            ' group rows never reach here and so take no record
                                            ' number.
                                            akttabla += 1
                                        End If
                                    Next
                                Next
                            End If
                        Case Else
                    End Select
                Next
            Else

            End If

            'Ezen a szinten már nincsenek gyermekelemek, amelyek feldolgozásra várnak...
            Return "OK"
        Catch ex As Exception
            Return "Hiba a feldolgozás során: " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Reports failure through hiba instead of throwing; an empty hiba means the descriptor and the
    ''' text pages are ready for feldolgoz.
    ''' </summary>
    Sub New(ByVal txtpath As String, ByRef hiba As String, ByVal encname As String)
        Try
            hiba = ""
            ' A fixtxt.xml beside the application takes precedence over the descriptor embedded in
            ' the resources.
            If File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "fixtxt.xml") Then
                Me._leiroXML.Load(System.AppDomain.CurrentDomain.BaseDirectory & "fixtxt.xml")
            Else
                Me._leiroXML.LoadXml(My.Resources.fixtxt)
            End If
            ' A non-numeric pageline or pagecolumn makes CInt throw, and construction ends with a
            ' message in hiba.
            If Not _leiroXML.SelectSingleNode("szamla/props") Is Nothing Then
                If Not _leiroXML.SelectSingleNode("szamla/props/pageline") Is Nothing Then
                    If _leiroXML.SelectSingleNode("szamla/props/pageline").InnerText <> "" Then
                        Me._pageline = CInt(_leiroXML.SelectSingleNode("szamla/props/pageline").InnerText)
                    End If
                End If
                If Not _leiroXML.SelectSingleNode("szamla/props/pagecolumn") Is Nothing Then
                    If _leiroXML.SelectSingleNode("szamla/props/pagecolumn").InnerText <> "" Then
                        Me._pagecolumn = CInt(_leiroXML.SelectSingleNode("szamla/props/pagecolumn").InnerText)
                    End If
                End If

                'FORMOK BEOLVASÁSA - xmlpath\szamla\props\forms
            End If
            ' Taken before props is removed below, since the path no longer finds forms
            ' afterwards; the list keeps referring to the detached forms element's children.
            If Not _leiroXML.SelectSingleNode("szamla/props/forms") Is Nothing Then
                'Mivel az adatok ugyanabban a forródában vannak egy xmln élül tartva - igy ezt lekérdezille a kezdéskor
                Me._FormulaList = _leiroXML.SelectSingleNode("szamla/props/forms").ChildNodes
            End If


            'A PROPSOK NEM KELLENEK, NE ADJUK BE AZ EREDMÉNY XML be sem
            'karbantartan amikor inicializálni kell a fájlt...
            Dim ngyoker As XmlNode = Me._leiroXML.DocumentElement
            ' RemoveChild gets whatever SelectSingleNode finds, so the descriptor needs a props
            ' element under its root for construction to succeed.
            ngyoker.RemoveChild(ngyoker.SelectSingleNode("props"))

            If Not File.Exists(txtpath) Then
                Throw New Exception(txtpath & " file nem található")
            End If
            ' An unknown encoding name falls back to the system default instead of failing.
            Dim enc As System.Text.Encoding
            Try
                enc = System.Text.Encoding.GetEncoding(encname)
            Catch ex As Exception
                enc = System.Text.Encoding.Default
            End Try
            ' The whole text is read once only to count CRLF-separated lines for the first page
            ' estimate; the pages themselves come from the StreamReader pass below.
            Dim adatotxt As String() = Split(File.ReadAllText(txtpath, enc), vbCrLf)
            ' "/" divides in floating point and the Integer assignment rounds: 101 lines give 100
            ' / 25 = 4 pages, 60 lines give 2.36, rounded to 2.
            Dim ilapszam As Integer = (adatotxt.Length - 1) / _pageline
            ReDim _szamlatxt(0 To ilapszam - 1)
            Using sr As StreamReader = New StreamReader(txtpath, enc)
                Dim asor As String
                ' The file's first line is skipped and belongs to no page.
                sr.ReadLine()
                Dim i As Integer = 1
                Do
                    Dim lapsor As Integer = 0
                    ' When the estimate was too small, the array grows one page at a time, keeping
                    ' the pages already read.
                    If i > _szamlatxt.Length Then
                        ReDim Preserve _szamlatxt(0 To i - 1)
                    End If
                    _szamlatxt(i - 1) = New List(Of String)
                    Do
                        lapsor = lapsor + 1
                        asor = sr.ReadLine()
                        Dim feltolsor As String = ""
                        ' At end of file a blank padded line is still stored and the page ends
                        ' there, so the last page can be shorter than _pageline.
                        If asor Is Nothing Then
                            feltolsor = feltolsor.PadRight(_pagecolumn)
                        Else
                            feltolsor = asor.PadRight(_pagecolumn)
                        End If
                        _szamlatxt(i - 1).Add(feltolsor)
                    Loop Until (lapsor = _pageline) Or asor Is Nothing
                    ' Reading stops when the stream ends, either inside a page or right after a
                    ' full one.
                    i = i + 1
                Loop Until asor Is Nothing Or sr.Peek() = -1
            End Using
        Catch ex As Exception
            hiba = "Hiba a TXT-t feldolgozó objektum létrehozásakor: " & ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Final clean-up after feldolgoz, started with Nothing for the root. Each element marked OK
    ''' gets an ID from idvalue instead of its OK. CSOP and FORMULAS attributes are dropped.
    ''' Elements still carrying TART (the templates) and comment nodes are removed, and every other
    ''' element is visited recursively.
    ''' </summary>
    Public Function attr_rendez(ByRef elem As XmlNode, ByVal idvalue As Integer) As String
        Try
            Dim elemsor As XmlNodeList
            Dim attr_prop() As String
            If elem Is Nothing Then
                elem = Me._leiroXML.DocumentElement
            End If

            If Not elem.Attributes("OK") Is Nothing Then
                Dim newattr As XmlAttribute = _leiroXML.CreateAttribute("ID")
                newattr.Value = idvalue.ToString
                elem.Attributes.Append(newattr)
                elem.Attributes.Remove(elem.Attributes("OK"))
            End If

            attr_prop = New String() {"CSOP", "FORMULAS"}
            For Each prop As String In attr_prop
                If Not elem.Attributes(prop) Is Nothing Then
                    elem.Attributes.Remove(elem.Attributes(prop))
                End If
            Next
            elemsor = elem.ChildNodes
            Dim i As Integer = 0
            ' ChildNodes is a live list, so after a removal the index steps back to revisit the
            ' node that moved into this slot.
            While i < elemsor.Count
                If Not elemsor(i) Is Nothing Then
                    Select Case elemsor(i).NodeType
                        Case XmlNodeType.Element
                            'rekurzó hívás saját magát...
                            If Not elemsor(i).Attributes("TART") Is Nothing Then
                                ' Templates go here; the records cloned from them lost TART in
                                ' feldolgoz and stay.
                                elemsor(i).ParentNode.RemoveChild(elemsor(i))
                                i = i - 1
                            Else
                                ' idvalue is a by-value copy raised once per OK-marked child, so
                                ' records under one parent are numbered consecutively from the
                                ' caller's value plus one, in document order. For example, three
                                ' records under a root called with 0 get IDs 1, 2 and 3, whatever
                                ' their OK numbers were.
                                If Not elemsor(i).Attributes("OK") Is Nothing Then
                                    idvalue = idvalue + 1
                                End If
                                Dim ret As String = ""
                                ret = attr_rendez(elemsor(i), idvalue)
                                If ret <> "OK" Then
                                    Throw New Exception(ret)
                                End If
                            End If
                        ' Comment nodes are removed as well, so the output holds only elements and
                        ' their text.
                        Case XmlNodeType.Comment
                            elemsor(i).ParentNode.RemoveChild(elemsor(i))
                            i = i - 1
                        Case Else
                    End Select
                End If
                i = i + 1
            End While
            Return "OK"
        Catch ex As Exception
            Return "Hiba az attríbútumok véglegesítésénél: " & ex.Message
        End Try
    End Function
End Class
