' Builds, validates and moves the invoice files described by an XML package. The constructor loads
' a template package from resources. descdoit then rebuilds the shared CommXML document from
' FileList, cloning the template's szamla node once per file with its Base64 content and appending
' the template's group node. descszamlaparser instead checks a package already loaded into
' CommXML, filling in defaults and Base64 data wherever data elements are empty. filemove
' afterwards moves or deletes the same FileList entries; the XML methods report failure by adding
' to hibalist and returning False, and filemove returns the exception text instead of "OK".
Imports Chilkat
Imports System.Xml
Imports System.Text

Public Class CAlter
   ''' <summary>
   ''' Supplied by the constructor; descszamlaparser writes its upper-cased form into
   ''' package/group/ftype when that element is empty.
   ''' </summary>
   Private _tip As String = ""
   ''' <summary>
   ''' Shared by descdoit, which overwrites it completely, and descszamlaparser, which validates and
   ''' edits it in place; callers reach it through CommXML.
   ''' </summary>
   Private _CommXML As XmlDocument = New XmlDocument
   ''' <summary>
   ''' Template loaded once in the constructor; descdoit clones its szamla and group nodes, so if
   ''' loading failed those selections find nothing and descdoit ends with an error entry.
   ''' </summary>
   Private _SablonXML As XmlDocument = New XmlDocument
   ''' <summary>
   ''' Error messages accumulate here across calls; nothing in this class clears the list.
   ''' </summary>
   Private _hibalist As ArrayList = New ArrayList
   Public ReadOnly Property hibalist() As ArrayList
      Get
         Return _hibalist
      End Get
   End Property
   Private _descmodeauto As Boolean = False
   Public Property descmodeauto As Boolean
      Get
         Return _descmodeauto
      End Get
      Set(value As Boolean)
         _descmodeauto = value
      End Set
   End Property
   ''' <summary>
   ''' Row i holds two paths. descdoit reads the file at column 0 and stores column 1 as fname.
   ''' filemove takes column 1 as the source, falling back to column 0 when it is Nothing, and uses
   ''' column 0 as the target folder when no folder is given.
   ''' </summary>
   Private _filelist(,) As String
   Public Property FileList() As String(,)
      Get
         Return _filelist
      End Get
      Set(ByVal value As String(,))
         _filelist = value
      End Set
   End Property
   ''' <summary>
   ''' When True, filemove deletes sources instead of moving them, but only for a target folder
   ''' whose path contains FILES_OK in any letter case.
   ''' </summary>
   Private _torolnikell As Boolean = False
   Dim _csatlist As List(Of csat)

   Public ReadOnly Property CommXML() As XmlDocument
      Get
         Return _CommXML
      End Get
   End Property
   ''' <summary>
   ''' Set only when the template fails to load in the constructor.
   ''' </summary>
   Public hiba As Boolean = False
   Public Sub New(ByVal Tip As String, Optional torolnikell As Boolean = False)
      _tip = Tip
      _torolnikell = torolnikell
      Try
         _SablonXML.LoadXml(My.Resources.feladas)
      Catch ex As Exception
         hiba = True
         _hibalist.Add("Hiba a kommunikációs sablon XML betöltésekor: " & ex.Message)
      End Try
   End Sub
   Private Structure csat
      Dim csatid As String
      Dim csattip As Integer '1-partner, 2-tulajdonos , 3-harmadik (egyeb)
      Dim csatmime As String
      Dim csatdata As String
   End Structure

   ''' <summary>
   ''' Validates a package already placed in CommXML and completes it in place; at the first
   ''' violation it records "Hibás leíró file: " plus the reason and returns False, keeping any
   ''' edits made so far.
   ''' </summary>
   Function descszamlaparser() As Boolean
      Try
         If _CommXML.SelectSingleNode("package/mode/ftype") Is Nothing Then
         End If
         If _CommXML.SelectSingleNode("package/group/ftype") Is Nothing Then Throw New Exception("Hiányzó group/ftype mező a leíró XML-ben")
         ' An empty ftype takes the constructor's type; a given one must be TXT or PDF in any
         ' case, e.g. "pdf" passes but "DOC" is rejected.
         If _CommXML.SelectSingleNode("package/group/ftype").InnerText = "" Then
            _CommXML.SelectSingleNode("package/group/ftype").InnerText = _tip.ToUpper
         Else
            Dim allowed As String() = {"TXT", "PDF"}
            If Not allowed.Contains(_CommXML.SelectSingleNode("package/group/ftype").InnerText.ToUpper) Then _
               Throw New Exception("A package/group/ftype mező értéke nem lehet: " & _CommXML.SelectSingleNode("package/group/ftype").InnerText)
         End If
         If _CommXML.SelectSingleNode("package/group/enc") Is Nothing Then Throw New Exception("Hiányzó group/enc mező a leíró XML-ben")
         If _CommXML.SelectSingleNode("package/group/enc").InnerText = "" Then
            _CommXML.SelectSingleNode("package/group/enc").InnerText = "utf-8"
         End If
         Dim n As XmlNodeList = _CommXML.SelectNodes("package/szamlak/szamla")
         If n.Count = 0 Then Throw New Exception("A leíró nem tartalmaz számlákat!")
         ' 1-based position of the szamla node, used both in messages and to require IDs 1, 2, 3
         ' in document order.
         Dim i As Integer = 1
         ' IDs of attachments already processed, so an attachment shared by several invoices is
         ' read and encoded only once.
         Dim csatfileok As New List(Of String)
         For Each a As XmlNode In n
            If a.Attributes("ID") Is Nothing Then Throw New Exception("Hiányzó ID attribútum a szamla node-nál! " & i.ToString & ". számlánál")
            If Not a.SelectSingleNode("fname") Is Nothing Then
               If a.SelectSingleNode("fname").InnerText = "" Then Throw New Exception("Az fname mező kitöltése kötelező! Hiányzó adat " & i.ToString & ". számlánál")
            Else
               Throw New Exception("Hiányzó fname mező " & i.ToString & ". számlánál")
            End If
            If Not a.SelectSingleNode("data") Is Nothing Then
               ' IDs are compared as text with the position, e.g. IDs 1, 3 fail at the second node
               ' with "3<>2".
               If a.Attributes("ID").Value <> i.ToString Then Throw New Exception("A számlák ID értéke nem folytonos: " & a.Attributes("ID").Value & "<>" & i.ToString)
               ' Empty data means fname is a path to read and encode; non-empty data is kept and
               ' fname is cut down to its bare file name, e.g. C:\in\a.pdf becomes a.pdf.
               If a.SelectSingleNode("data").InnerText = "" Then
                  Dim s As String = a.SelectSingleNode("fname").InnerText
                  If Not IO.File.Exists(s) Then Throw New Exception(s & " állomány nem található! " & i.ToString & ". számlánál")
                  Dim filetartalom As String = ""
                  Dim b64res As String = ""
                  ' The result must be "OK" for the encoded text left in filetartalom to be used;
                  ' any other value is reported as the error text.
                  b64res = MUproc.FileToBase64(s, filetartalom)
                  If b64res <> "OK" Then Throw New Exception("Hiba a " & s & " file BASE64-re kódolásakor: " & b64res)
                  a.SelectSingleNode("data").InnerText = filetartalom
               Else
                  a.SelectSingleNode("fname").InnerText = IO.Path.GetFileName(a.SelectSingleNode("fname").InnerText)
               End If
            Else
               Throw New Exception("Hiányzó data mező " & i.ToString & ". számlánál")
            End If
            'Beágyazott csatolmányok betöltése-----
            If Not a.SelectSingleNode("csatoltfile") Is Nothing Then
               If a.SelectSingleNode("csatoltfile").InnerText <> "" Then
                  ' csatoltfile lists attachment IDs separated by semicolons, each of which must
                  ' match a file node under package/szamlak/csatoltfileok.
                  Dim csatfileoktomb() As String = Split(a.SelectSingleNode("csatoltfile").InnerText, ";")
                  For Each csatid As String In csatfileoktomb
                     Dim csatnode As XmlNode
                     csatnode = _CommXML.SelectSingleNode("package/szamlak/csatoltfileok/file[@ID='" + csatid + "']")
                     If csatnode Is Nothing Then Throw New Exception(csatid & "azonosítójú csatolmány nem létezik a leíró XML-ben. Hiba a " & i.ToString & ". számlánál")
                     'próbálja meg csak egyszer rákötni---
                     If Not csatfileok.Contains(csatid) Then
                        If csatnode.SelectSingleNode("tipus") Is Nothing Then Throw New Exception("Hiányzó tipus mező" & csatid & "csatolmánynál")
                        ' An empty tipus defaults to 3, the other category in csat's numbering.
                        If csatnode.SelectSingleNode("tipus").InnerText = "" Then csatnode.SelectSingleNode("tipus").InnerText = "3" 'Egyéb
                        If csatnode.SelectSingleNode("filename") Is Nothing Then Throw New Exception("Hiányzó filename mező " & csatid & "csatolmánynál")
                        If csatnode.SelectSingleNode("data") Is Nothing Then Throw New Exception("Hiányzó data mező " & csatid & "csatolmánynál")
                        ' Same rule as for invoices: empty data is filled from the file named in
                        ' filename, otherwise filename is reduced to its bare name.
                        If csatnode.SelectSingleNode("data").InnerText = "" Then
                           Dim s As String = csatnode.SelectSingleNode("filename").InnerText
                           If Not IO.File.Exists(s) Then Throw New Exception(s & " állomány nem található! " & csatid & "csatolmánynál")
                           Dim filetartalom As String = ""
                           Dim b64res As String = ""
                           b64res = MUproc.FileToBase64(s, filetartalom)
                           If b64res <> "OK" Then Throw New Exception("Hiba a " & s & " file BASE64-re kódolásakor: " & b64res)
                           csatnode.SelectSingleNode("data").InnerText = filetartalom
                        Else
                           csatnode.SelectSingleNode("filename").InnerText = IO.Path.GetFileName(csatnode.SelectSingleNode("filename").InnerText)
                        End If
                        csatfileok.Add(csatid)
                     End If
                  Next
               End If
            End If
            i = i + 1
         Next
      Catch ex As Exception
         _hibalist.Add("Hibás leíró file: " & ex.Message)
         Return False
      End Try
      Return True
   End Function
   ''' <summary>
   ''' Rebuilds CommXML from scratch for FileList, discarding any earlier content, with hivastip as
   ''' the mode text; a failure is logged and returns False.
   ''' </summary>
   Function descdoit(ByVal hivastip As String) As Boolean
      Try
         _CommXML.LoadXml("<?xml version=""1.0"" encoding=""utf-8""?><package><clientinfo><MachineName></MachineName><OSVersion></OSVersion><CurrentDirectory></CurrentDirectory><UserDomainName></UserDomainName><UserName></UserName></clientinfo><mode></mode><szamlak NO=""""></szamlak></package>")
         Dim i As Integer = 0
         _CommXML.SelectSingleNode("package/mode").InnerText = hivastip
         ' Client details are best effort: an exception here is swallowed and the remaining
         ' clientinfo fields stay empty.
         Try
            _CommXML.SelectSingleNode("package/clientinfo/MachineName").InnerText = Environment.MachineName
            _CommXML.SelectSingleNode("package/clientinfo/OSVersion").InnerText = Environment.OSVersion.VersionString
            _CommXML.SelectSingleNode("package/clientinfo/CurrentDirectory").InnerText = Environment.CurrentDirectory
            _CommXML.SelectSingleNode("package/clientinfo/UserDomainName").InnerText = Environment.UserDomainName
            _CommXML.SelectSingleNode("package/clientinfo/UserName").InnerText = Environment.UserName
         Catch ex As Exception
         End Try

         For i = 0 To FileList.GetUpperBound(0)
            Dim s As String = FileList(i, 0)
            Dim filetartalom As String = ""
            Dim b64res As String = ""
            ' Each row gets a deep copy of the template szamla imported into CommXML, so the
            ' template stays untouched for later rows.
            Dim sablonnode As XmlElement = _CommXML.ImportNode(_SablonXML.SelectSingleNode("package/szamlak/szamla"), True)
            sablonnode.SelectSingleNode("fname").InnerText = FileList(i, 1)
            b64res = MUproc.FileToBase64(s, filetartalom)
            If b64res <> "OK" Then Throw New Exception("Hiba a " & s & " file BASE64-re kódolásakor: " & b64res)
            sablonnode.SelectSingleNode("data").InnerText = filetartalom
            ' IDs run 1..n in row order, matching the continuity rule descszamlaparser enforces.
            sablonnode.Attributes("ID").Value = Convert.ToString(i + 1)
            _CommXML.SelectSingleNode("package/szamlak").AppendChild(sablonnode)
         Next
         ' After the loop i is one past the upper bound, i.e. the row count: 3 rows give upper
         ' bound 2 and NO="3"; an empty array gives NO="0".
         _CommXML.SelectSingleNode("package/szamlak").Attributes("NO").Value = Convert.ToString(i)
         ' The group element is copied from the template unchanged, after all szamla nodes.
         _CommXML.SelectSingleNode("package").AppendChild(_CommXML.ImportNode(_SablonXML.SelectSingleNode("package/group"), True))
      Catch ex As Exception
         _hibalist.Add("Hiba a leíró XML feltötésekor: " & ex.Message)
         Return False
      End Try
      Return True
   End Function
   ''' <summary>
   ''' Moves or deletes every FileList source; returns "OK", or the exception message at the first
   ''' failure, with earlier rows already handled.
   ''' </summary>
   Function filemove(Optional ByVal hovapath As String = "") As String
      Try
         Dim innerhova As Boolean = False    'azt állapítja meg, hogy a szöveget kell-e hozzáfűzni, vagy mindig csak ugyanoda mozgat
         ' With no folder given, each row's column 0 is its own target folder; otherwise all rows
         ' go to hovapath.
         If hovapath = "" Then innerhova = True
         For i As Integer = 0 To FileList.GetUpperBound(0)
            Dim forras As String = FileList(i, 1)
            If innerhova Then hovapath = FileList(i, 0)
            If Not IO.Directory.Exists(hovapath) Then IO.Directory.CreateDirectory(hovapath)
            If forras Is Nothing Then forras = FileList(i, 0)
            If _torolnikell And hovapath.ToUpper.Contains("FILES_OK") Then
               If IO.File.Exists(forras) Then IO.File.Delete(forras)
            Else
               IO.File.Move(forras, hovapath & IO.Path.GetFileNameWithoutExtension(forras) & Now.ToString("HHmmss-FF") & IO.Path.GetExtension(forras))
            End If
         Next
         Return "OK"
      Catch ex As Exception
         Return ex.Message
      End Try

   End Function

End Class
