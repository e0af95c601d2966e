' Stand-in for the invoicing web service, which can't be had here: its SOAP 1.1 document/literal
' operations XMLRequest (xmlservice.Service1) and A00_FILE (webmakexml_a00.WebMakeXML), answered in
' the namespace the call came in. Start: mono XmlServiceStub.exe <port> <data folder>. It answers on
' this machine under any host name (so a proxy can reach it by the machine's name) and keeps what it
' receives in the data folder, by tax number:
'   <data>\<adoszam>\partner.xml              the partner list PART-OUT returns (put there by hand)
'   <data>\<adoszam>\<function>\<n>.xml       the documents the ZIP functions received
'   <data>\<adoszam>\<function>\zip\<n>.zip   the zip each of them came in, byte for byte
'   <data>\<adoszam>\<package mode>\<fname>   the files A00_FILE accepted
Imports System.Net

''' <summary>
''' Serves requests one at a time in a single loop. The first element under the SOAP Body names the
''' operation, and its parameters are read as child elements in that element's namespace. The
''' handler's string, or "ERROR|" plus the message of any exception it throws, goes back XML-escaped
''' as the text of the operation's Result element. XMLRequest numbers each stored document one past
''' the files already in its folder. A00_FILE answers with one servicelog element per rejected
''' invoice file, so an empty result means every invoice file was written.
''' </summary>
Module XmlServiceStub

    Private adat As String

    Sub Main(args As String())
        adat = args(1)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("listening on " & args(0))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim keres As New XmlDocument
            keres.Load(ctx.Request.InputStream)
            Dim hivas As XmlElement = CType(keres.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")(0).FirstChild, XmlElement)
            Dim p As Func(Of String, String) = Function(nev) hivas(nev, hivas.NamespaceURI).InnerText
            Dim eredmeny As String
            Try
                If hivas.LocalName = "XMLRequest" Then
                    eredmeny = XMLRequest(p("XMLData"), p("XMLType"), p("Adoszam"))
                Else
                    eredmeny = A00_FILE(p("file_data"), p("adosz"))
                End If
            Catch ex As Exception
                eredmeny = "ERROR|" & ex.Message
            End Try
            Console.WriteLine(hivas.LocalName & ": " & eredmeny)
            Dim valasz As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" &
                hivas.LocalName & "Response xmlns=""" & hivas.NamespaceURI & """><" & hivas.LocalName & "Result>" & System.Security.SecurityElement.Escape(eredmeny) &
                "</" & hivas.LocalName & "Result></" & hivas.LocalName & "Response></soap:Body></soap:Envelope>")
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.OutputStream.Write(valasz, 0, valasz.Length)
            ctx.Response.Close()
        Loop
    End Sub

    ' The one entry of a Base64 zip, read strictly in the named encoding.
    Private Function Kicsomagol(ByVal base64 As String, ByVal kodolas As String) As String
        Using zip As New Compression.ZipArchive(New MemoryStream(Convert.FromBase64String(base64)))
            If zip.Entries.Count <> 1 Then Throw New Exception("A zip nem egy állományt tartalmaz: " & zip.Entries.Count)
            Using sr As New StreamReader(zip.Entries(0).Open(), Encoding.GetEncoding(kodolas, EncoderFallback.ExceptionFallback, DecoderFallback.ExceptionFallback))
                Return sr.ReadToEnd()
            End Using
        End Using
    End Function

    Private Function XMLRequest(ByVal XMLData As String, ByVal XMLType As String, ByVal Adoszam As String) As String
        Dim reszek As String() = XMLType.Split(";"c)
        If reszek(0) = "PART-OUT" Then
            Dim partner As String = Path.Combine(adat, Adoszam, "partner.xml")
            If File.Exists(partner) Then Return File.ReadAllText(partner)
            Return "ERROR|Nincs partner lista a(z) " & Adoszam & " adószámhoz"
        End If
        If Not {"SZAMLA-POST", "SZAMLA-REP", "ARCHIV", "KIEGY-IN"}.Contains(reszek(0)) OrElse reszek.Length < 2 OrElse reszek(1) <> "ZIP" Then Return "ERROR|Ismeretlen funkció: " & XMLType
        Dim kodolas As String = "utf-8"
        For Each resz As String In reszek.Skip(2)
            Select Case resz.Split(":"c)(0).ToUpper
                Case "ENC" : kodolas = resz.Split(":"c)(1)
                Case "CHECK", "OUT"
                Case Else : Return "ERROR|Ismeretlen rész: " & resz
            End Select
        Next
        Dim xml As New XmlDocument
        xml.LoadXml(Kicsomagol(XMLData, kodolas))
        Dim tag As String = If(xml.DocumentElement.Name = "szamlak", "szamla", If(xml.DocumentElement.Name = "kiegyenlites", "tetel", ""))
        If tag = "" Then Return "ERROR|Ismeretlen gyökérelem: " & xml.DocumentElement.Name
        Dim mappa As String = Path.Combine(adat, Adoszam, reszek(0))
        Directory.CreateDirectory(Path.Combine(mappa, "zip"))
        Dim n As Integer = Directory.GetFiles(mappa).Length + 1
        xml.Save(Path.Combine(mappa, n & ".xml"))
        File.WriteAllBytes(Path.Combine(mappa, "zip", n & ".zip"), Convert.FromBase64String(XMLData))
        Return "OK|" & reszek(0) & ";ZIP|" & String.Join(";", reszek.Skip(2)) & "|" & xml.DocumentElement.SelectNodes(tag).Count & " " & tag
    End Function

    Private Function A00_FILE(ByVal file_data As String, ByVal adosz As String) As String
        Dim csomag As New XmlDocument
        csomag.LoadXml(Kicsomagol(file_data, "utf-8"))
        Dim ftype As String = csomag.SelectSingleNode("package/group/ftype").InnerText.ToUpper
        Dim mappa As String = Path.Combine(adat, adosz, csomag.SelectSingleNode("package/mode").InnerText)
        Directory.CreateDirectory(mappa)
        Dim naplo As New StringBuilder
        For Each szamla As XmlNode In csomag.SelectNodes("package/szamlak/szamla")
            Dim fname As String = Path.GetFileName(szamla("fname").InnerText), ok As String = ""
            Try
                Dim bajtok As Byte() = Convert.FromBase64String(szamla("data").InnerText)
                Select Case ftype
                    Case "PDF" : If Not Encoding.ASCII.GetString(bajtok.Take(4).ToArray()) = "%PDF" Then ok = "Nem PDF állomány"
                    Case "XML" : Call New XmlDocument().Load(New MemoryStream(bajtok))
                    Case "TXT" : If bajtok.Length = 0 Then ok = "Üres állomány"
                    Case Else : ok = "Ismeretlen ftype: " & ftype
                End Select
                If ok = "" Then File.WriteAllBytes(Path.Combine(mappa, fname), bajtok)
            Catch ex As Exception
                ok = ex.Message
            End Try
            If ok <> "" Then naplo.Append("<servicelog><fname>" & System.Security.SecurityElement.Escape(fname) & "</fname><event EventName=""SERVICE"" Error=""True"">" & System.Security.SecurityElement.Escape(ok) & "</event></servicelog>")
        Next
        For Each csatolt As XmlNode In csomag.SelectNodes("package/szamlak/csatoltfileok/file")
            File.WriteAllBytes(Path.Combine(mappa, Path.GetFileName(csatolt("filename").InnerText)), Convert.FromBase64String(csatolt("data").InnerText))
        Next
        Return naplo.ToString
    End Function

End Module
