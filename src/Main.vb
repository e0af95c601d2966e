Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports xmlPost.xmlservice

''' <summary>
''' The form does all of its work inside its Load handler. It reads the command line, prepares or
''' converts invoice files, sends them to a web service or an FTP server, writes the logs and then
''' closes itself, so nothing waits for user input. The fields below hold settings parsed from the
''' option list, plus the message lists that every branch fills before jumping to the shared kimegy
''' label.
''' </summary>
Public Class main

#Region "Declarations"

    ''' <summary>
    ''' vercheck compares its local versiondb value against this constant.
    ''' </summary>
    Private Const version As String = "1.0.5.0"
    ''' <summary>
    ''' Set to True when any segment of args(1) contains PROXY. Both the A00 call and xmlservicecall
    ''' then build a WebProxy from the proxy fields below instead of connecting directly.
    ''' </summary>
    Private kellproxy As Boolean = False
    ''' <summary>
    ''' Filled by a DBLOGGER: option. When it is not empty, kimegy writes the log lines to this name
    ''' under the application base directory in UTF-8, overwriting any earlier file, and adds the
    ''' hiba lines if there were errors.
    ''' </summary>
    Dim dbloggerlogfnev As String = ""
    ''' <summary>
    ''' Milliseconds given as Timeout to both service proxies. A TIMEOUT: option replaces it but is
    ''' raised to at least 30000, so TIMEOUT:10000 ends up as 30000.
    ''' </summary>
    Private srvtimeout As Integer = 60000
    ''' <summary>
    ''' True only when a FILEDEL: option's value is exactly "1". It is handed to the CAlter
    ''' constructor.
    ''' </summary>
    Dim torolnikell As Boolean = False
    ''' <summary>
    ''' Defaults to True. DBINSERT: sets it through Convert.ToBoolean, and any value that is not
    ''' True/False text falls back to True. When it is True, the A00 command string gets
    ''' ";DATABASE".
    ''' </summary>
    Dim dbinsert As Boolean = True
    ''' <summary>
    ''' Set by FTP:1, while any other integer or non-numeric text gives False. When it is True, the
    ''' MODE A/M route uploads the source files over FTP and ends the run without calling a web
    ''' service.
    ''' </summary>
    Dim vanftp As Boolean = False
    ''' <summary>
    ''' Filled only when an option segment, trimmed and upper-cased, is exactly FTP_MODE. It then
    ''' holds that literal text, which is appended as its own segment to the A00 command.
    ''' </summary>
    Dim ftp_mode As String = ""
    ''' <summary>
    ''' Parsed from a segment shaped like PROXY:ip:port:domain[:user:password] and split on colons.
    ''' Index 0 is the keyword and 1 to 3 are required. User and password are taken only when there
    ''' are exactly six parts, so a five-part segment leaves them empty and default credentials are
    ''' used. A non-numeric port throws in the implicit conversion and ends the run through the
    ''' first Catch.
    ''' </summary>
    Dim proxyuser As String = "", proxypassw As String = "", proxyip As String = "", proxyport As Integer = 80, proxydomain As String = ""
    ''' <summary>
    ''' Computed once, when the form is created: the base directory plus XMLPOSTLOG\ plus a yy-MM-dd
    ''' folder. kimegy writes its per-run log here, and the file-sorting steps use its FILES_OK and
    ''' FILES_ERROR subfolders.
    ''' </summary>
    Dim logpath As String = System.AppDomain.CurrentDomain.BaseDirectory & "XMLPOSTLOG\" & Now.ToString("yy-MM-dd")
    ''' <summary>
    ''' main_Load seeds this list with "ERROR|" before anything else, so Count &gt; 1 is the test
    ''' for a real error throughout. The whole list, header included, becomes SZAMLATEMP\hiba.txt at
    ''' the end.
    ''' </summary>
    Dim hiba As New ArrayList
    ''' <summary>
    ''' Timestamped progress lines. kimegy writes them first into the per-run log file and also into
    ''' the DBLOGGER: file when one was given.
    ''' </summary>
    Dim log As New ArrayList
    ''' <summary>
    ''' Seeded the same way as hiba, but used only by the PART-OUT partner download. Its lines go to
    ''' PARTNEREK\hiba.txt and are also appended to the run log.
    ''' </summary>
    Dim partnerhiba As New ArrayList
    ''' <summary>
    ''' Comes from args(2) and is the address xmlservicecall uses. A trailing ;SZAMLA-REP segment is
    ''' cut off in main_Load, and it changes the function name that is sent.
    ''' </summary>
    Dim XMLServUrl As String = ""
    ''' <summary>
    ''' Sent as the email argument of xmlservicecall and as an EMAIL: segment of the A00 command. An
    ''' EMAIL: option replaces it with the text after that option's last colon.
    ''' </summary>
    Dim adminemail As String = "informacio@invoices.example"
    ''' <summary>
    ''' Upper size limit in bytes for one compressed upload; MAXFILESIZE: replaces it. Oversized
    ''' zips trigger XMLSplitter, which also reads this field directly, and fixed-position zips at
    ''' or above it are not queued.
    ''' </summary>
    Dim maxfilesizein As Integer = 5120000
    ''' <summary>
    ''' Passed with its double quotes stripped as the fifth, quoted argument to XMLPostLogshow.exe;
    ''' LOGSHOW: replaces it.
    ''' </summary>
    Dim logshow As String = "FALSE"

#End Region

    ' Fő eljárás

#Region "Main"

    ''' <summary>
    ''' Expects GetCommandLineArgs to hold exactly five items: the executable, a semicolon list, the
    ''' service URL, a value passed on as adoszam, and a value passed on as azonosito. The list's
    ''' first segment is the input path and the rest are options, unless the whole list is PART-OUT.
    ''' Every path, early failures included, ends at kimegy, which writes the logs, starts the
    ''' viewer and closes the form.
    ''' </summary>
    Private Sub main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' args(0) is the executable path, so the user parameters start at index 1.
        Dim args() As String = System.Environment.GetCommandLineArgs
        ' maxfiledarabin is how many files go into one CAlter batch, and MAXFILEDARAB: overrides
        ' it. check, when turned off, is sent to the services as a CHECK:false segment.
        Dim maxfiledarabin As Integer = 15, check As Boolean = True
        hiba.Add("ERROR|")
        partnerhiba.Add("ERROR|")

        ' Set only by the Catch below; befut tests it so a failed first pass skips straight to
        ' kimegy.
        Dim hibakilep As Boolean = False
        Try

            ' With fewer than three user arguments this indexing throws. The Catch records the
            ' message and sets hibakilep, so the run goes straight to kimegy.
            XMLServUrl = args(2)

            ' Only proxy segments are handled in this first pass. The rest of the same list is
            ' parsed later, after the argument count has been checked.
            For Each item As String In Split(args(1), ";")
                If item.ToUpper.Contains("PROXY") Then
                    kellproxy = True
                    log.Add(Now.ToString("HH:mm:ss") & " - proxy beállítás aktív")
                    Dim proxy() As String = Split(item, ":")
                    If proxy.Count >= 4 Then
                        proxyip = proxy(1) : proxyport = proxy(2) : proxydomain = proxy(3)
                        If proxy.Count = 6 Then
                            proxyuser = proxy(4) : proxypassw = proxy(5)
                        End If
                    Else
                        hiba.Add("Hiányzó adat a proxy beállításokhoz")
                        ' Leaving the Try with GoTo still runs the empty Finally and skips befut,
                        ' so a malformed proxy segment ends the run with only this message
                        ' recorded.
                        GoTo kimegy
                    End If
                End If
            Next
            ' Jumps over the Catch to the normal continuation, so hibakilep stays False.
            GoTo befut
        Catch ex As Exception
            hiba.Add(ex.Message)
            hibakilep = True
        Finally


        End Try
' Reached either by the jump above or after the Catch has run.
befut:
        If hibakilep Then GoTo kimegy

        Dim par As String = ""
        ' The full command line is joined back with spaces and logged before any validation, so
        ' the run log shows how even a failed run was called.
        For Each arg As String In args : par += " " & arg : Next
        log.Add(Now.ToString("HH:mm:ss") & " - hívás:" & par)


        ' Five items means exactly four user arguments. Any other count falls through to the final
        ' Else, which records a message in hiba.
        If args.Count = 5 Then
            ' Default function string for xmlservicecall. The SZAMLA-REP marker, ARCHIV, OUT: and
            ' KIEGY change it later, and the MODE A/M route replaces it entirely.
            Dim funkci As String = "SZAMLA-POST;ZIP"

            ' Lets the URL argument carry a marker. For a value ending in ;SZAMLA-REP, the
            ' function becomes SZAMLA-REP;ZIP and XMLServUrl keeps only the text before the first
            ' semicolon.
            If Split(XMLServUrl, ";").Last.ToUpper = "SZAMLA-REP" Then
                funkci = "SZAMLA-REP;ZIP"
                XMLServUrl = Split(XMLServUrl, ";").First
            End If

            Dim zipcontent As String = ""

            ' The whole first argument must equal PART-OUT. partner_sync fills partnerhiba itself
            ' on failure, and the run ends either way without reading any invoice option.
            If args(1).ToUpper = "PART-OUT" Then
                If Not partner_sync(args(3), args(4)) Then GoTo kimegy
                log.Add(Now.ToString("HH:mm:ss") & " - partner.xml elmentve")
                GoTo kimegy
            End If

            Dim encname As String = ""

            Try
                ' Errors here are ignored because the tempdir step below checks the same folder
                ' again and records a failure there.
                If Not FileIO.FileSystem.DirectoryExists(System.AppDomain.CurrentDomain.BaseDirectory & "SZAMLATEMP") Then
                    FileIO.FileSystem.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "SZAMLATEMP")
                End If
            Catch ex As Exception

            End Try

            ' This is the second pass over the same list. The first segment, the input path, is
            ' tested too, and each segment is tested against every option with Contains, so one
            ' segment can set several values. Values are taken after the last colon, so they
            ' cannot themselves contain colons, except for URL:.
            Dim szamlap() As String = Split(args(1), ";")
            Dim vancsatolmany As Boolean = False
            Dim kiegyeztetes As Boolean = False
            Dim archiv As Boolean = False
            Dim tulnagy As Boolean = False
            Dim mode As String = ""
            ' desc chooses the processing route: A or M goes through CAlter, and F goes through
            ' the fixed-position reader. A applies when no DESC: option appears.
            Dim desc As String = "A"
            ' Only the A00 call uses url; xmlservicecall uses XMLServUrl instead.
            Dim url As String = "http://xmlservice.invoices.example:9000/Wmxml.asmx"
            ' The expected extension of the input files. MODE: sets it to TXT, PDF or XML, and
            ' EXT: also sets it, so whichever of the two comes later in the list wins.
            Dim fileext As String = "txt"

            For Each szamlaitem As String In szamlap

                ' ENC: names the encoding of TXT/XML inputs and of the unzipped XML. An empty
                ' encname means Encoding.Default when re-encoding, and detection from the XML
                ' declaration when unzipping.
                If szamlaitem.ToUpper.Contains("ENC:") Then
                    encname = Split(szamlaitem, ":").Last
                Else
                    ' Flag options must match exactly after trimming and upper-casing, unlike the
                    ' key:value options below, which match by substring.
                    Select Case Trim(szamlaitem).ToUpper
                        Case "ATT"
                            vancsatolmany = True
                        Case "KIEGY"
                            kiegyeztetes = True
                        Case "ARCHIV"
                            archiv = True
                            ' Replaces funkci outright, so a SZAMLA-REP marker or OUT: segments
                            ' handled before this segment are lost. OUT: segments that come after
                            ' ARCHIV are still appended.
                            funkci = "ARCHIV;ZIP"
                    End Select

                End If

                If szamlaitem.ToUpper.Contains("MODE:") Then
                    mode = Split(szamlaitem, ":").Last.ToUpper
                    ' In a single-line If, both statements after Then run only when mode is not
                    ' allowed. For example, MODE:csv gives CSV, records the message and ends the
                    ' run.
                    If Not {"TXT", "PDF", "XML"}.Contains(mode) Then hiba.Add("Hibás mód paraméter MODE értéke nem lehet: " & mode) : GoTo kimegy
                    ' fileext stays upper case here, which is what the later extension test
                    ' compares against.
                    fileext = mode
                End If

                If szamlaitem.ToUpper.Contains("DESC:") Then
                    desc = Split(szamlaitem, ":").Last.ToUpper
                    If Not {"A", "M", "F"}.Contains(desc) Then hiba.Add("Hibás DESC paraméter, értéke nem lehet: " & desc) : GoTo kimegy
                End If

                If szamlaitem.ToUpper.Contains("URL:") Then
                    url = Split(szamlaitem, ":", 2).Last
                End If

                If szamlaitem.ToUpper.Contains("EXT:") Then
                    fileext = Split(szamlaitem, ":").Last.ToUpper
                End If

                If szamlaitem.ToUpper.Contains("DBLOGGER:") Then
                    dbloggerlogfnev = Split(szamlaitem, ":").Last
                End If

                If szamlaitem.ToUpper.Contains("MAXFILEDARAB:") Then
                    ' The text is converted implicitly to Integer and becomes the batch size of
                    ' the CAlter batching loop.
                    maxfiledarabin = Split(szamlaitem, ":").Last
                End If

                If szamlaitem.ToUpper.Contains("MAXFILESIZE:") Then
                    maxfilesizein = Split(szamlaitem, ":").Last
                End If

                If szamlaitem.ToUpper.Contains("TIMEOUT:") Then
                    srvtimeout = Split(szamlaitem, ":").Last
                    ' Lower bound in milliseconds for the service timeout.
                    If srvtimeout < 30000 Then srvtimeout = 30000
                End If

                If szamlaitem.ToUpper.Contains("FILEDEL:") Then
                    ' Only the exact text "1" turns deletion on; values such as "true" or "01"
                    ' leave it off.
                    If Split(szamlaitem, ":").Last = "1" Then
                        torolnikell = True
                    End If
                End If

                If szamlaitem.ToUpper.Contains("CHECK:") Then
                    Try
                        ' Convert.ToBoolean accepts only True or False, in any letter case.
                        ' Anything else, such as "0", is caught and keeps the check on.
                        check = Convert.ToBoolean(Split(szamlaitem, ":").Last)
                    Catch ex As Exception
                        check = True
                    End Try
                End If

                If szamlaitem.ToUpper.Contains("DBINSERT:") Then
                    Try
                        dbinsert = Convert.ToBoolean(Split(szamlaitem, ":").Last)
                    Catch ex As Exception
                        dbinsert = True
                    End Try
                End If

                If szamlaitem.ToUpper.Contains("FTP:") Then
                    Try
                        ' "1" enables FTP, while "0", "2" or non-numeric text disable it.
                        vanftp = (Convert.ToInt32(Split(szamlaitem, ":").Last) = 1)
                    Catch ex As Exception
                        vanftp = False
                    End Try
                End If

                ' An exact match, unlike the substring tests above. The segment FTP_MODE contains
                ' neither "FTP:" nor "MODE:", so it does not also toggle vanftp or mode.
                If Trim(szamlaitem.ToUpper) = "FTP_MODE" Then
                    ftp_mode = Trim(szamlaitem.ToUpper)
                End If

                ' The whole segment, key included, is appended to funkci. For example,
                ' SZAMLA-POST;ZIP with a segment OUT:X gives SZAMLA-POST;ZIP;OUT:X.
                If szamlaitem.ToUpper.StartsWith("OUT:") Then
                    Try
                        funkci &= ";" & szamlaitem
                    Catch ex As Exception

                    End Try

                End If

                If szamlaitem.ToUpper.Contains("EMAIL:") Then
                    Try
                        ' Takes the text after the segment's last colon.
                        adminemail = Split(szamlaitem, ":").Last
                    Catch ex As Exception
                        adminemail = "informacio@invoices.example"
                    End Try

                End If

                If szamlaitem.ToUpper.Contains("LOGSHOW:") Then
                    Try
                        logshow = Split(szamlaitem, ":").Last
                    Catch ex As Exception
                        logshow = "FALSE"
                    End Try

                End If

            Next

            ' The same folder as the one created above, with a trailing separator so file names
            ' can be appended directly.
            Dim tempdir As String = System.AppDomain.CurrentDomain.BaseDirectory & "SZAMLATEMP\"

            If Not System.IO.Directory.Exists(tempdir) Then
                Try
                    System.IO.Directory.CreateDirectory(tempdir)
                Catch ex As Exception
                    hiba.Add(tempdir & " ideiglenes könyvtár létrehozása sikertelen: " & ex.Message)
                    GoTo kimegy
                End Try

            Else
                ' An existing tempdir is emptied at the start of each run, so files written by an
                ' earlier run are removed before new ones are created. A file that cannot be
                ' deleted ends the run.
                Try
                    For Each torlendo As String In System.IO.Directory.GetFiles(tempdir)
                        System.IO.File.Delete(torlendo)
                    Next
                Catch ex As Exception
                    hiba.Add(tempdir & " ideiglenes könyvtárból a fileok törlése sikertelen: " & ex.Message)
                    GoTo kimegy
                End Try

            End If

            ' The first segment is the input path. The zip step further down reuses file, and the
            ' F route overwrites it with its newest zip.
            Dim file As String = Split(args(1), ";").First
            Dim konyvtar As Boolean = False

            ' Input checks apply only when MODE: was given. Without it, the first segment must
            ' already be a zip, which is checked further down.
            If Not mode = "" Then

                If Not System.IO.File.Exists(file) Then
                    If System.IO.Directory.Exists(file) Then
                        konyvtar = True
                        log.Add(Now.ToString("HH:mm:ss") & " - könyvtár feldolgozás kezdődött")
                    Else
                        hiba.Add("Az első paraméterben megadott file vagy könyvtár nem létezik")
                        GoTo kimegy
                    End If
                Else
                    ' The file's extension is upper-cased and compared with "." & fileext. For
                    ' example, a.Xml passes with MODE:XML, while a.txt with MODE:XML is rejected.
                    If Not System.IO.Path.GetExtension(file).ToUpper = "." & fileext Then
                        hiba.Add("A file kiterjesztése nem egyezik meg a megadott MODE értékkel")
                        GoTo kimegy
                    End If
                    log.Add(Now.ToString("HH:mm:ss") & " - file átalakítása kezdődött")
                End If

            End If

            ' Both A and M go through CAlter. funkci is rebuilt here from the flags, ignoring any
            ' earlier value: SZAMLA-VP by default, ARCHIV-VP with ARCHIV, and KIEGY-IN with KIEGY,
            ' which wins when both flags are set.
            If Not mode = "" And (desc = "M" Or desc = "A") Then
                '' szamla kereso létrehozása
                funkci = "SZAMLA-VP"
                If archiv Then funkci = "ARCHIV-VP"
                If kiegyeztetes Then funkci = "KIEGY-IN"
                ' xmlel's hiba flag is read right after construction. A True value skips all
                ' processing, and xmlel's hibalist is copied into hiba.
                Dim xmlel As New CAlter(mode, torolnikell)
                ' A table with one row per file. Column 0 is the working path (a UTF-8 copy in
                ' tempdir for TXT/XML, the original for PDF), column 1 is the source path, and
                ' column 2 is the byte length. Rows follow Directory.GetFiles order.
                Dim filelista(,) As String
                If Not xmlel.hiba Then
                    If konyvtar Then
                        If Directory.GetFiles(file, "*." & fileext).Count > 0 Then


                            ' The upper bound is count minus one, so three matching files give
                            ' rows 0 to 2.
                            ReDim filelista(Directory.GetFiles(file, "*." & fileext).GetUpperBound(0), 2)

                            Dim i As Integer = 0
                            For Each ciklus As String In Directory.GetFiles(file, "*." & fileext)

                                log.Add(Now.ToString("HH:mm:ss") & " - " & ciklus & " beolvasása folyamatban")
                                filelista(i, 2) = FileLen(ciklus)
                                Select Case mode.ToUpper
                                    Case "TXT"
                                        filelista(i, 1) = ciklus
                                        ' The re-encoding step below writes the UTF-8 copy to this
                                        ' path in tempdir. PDF rows keep the source path in column
                                        ' 0, so no copy is made for them.
                                        filelista(i, 0) = tempdir & System.IO.Path.GetFileNameWithoutExtension(ciklus) & "_utf8.txt"
                                    Case "XML"
                                        filelista(i, 1) = ciklus
                                        filelista(i, 0) = tempdir & System.IO.Path.GetFileNameWithoutExtension(ciklus) & "_utf8.xml"

                                    Case "PDF"
                                        filelista(i, 1) = ciklus
                                        filelista(i, 0) = ciklus
                                End Select
                                i += 1
                            Next
                        Else
                            hiba.Add(file & " könyvtárban egyetlen ." & fileext & " állomány sem található")
                            GoTo kimegy
                        End If
                    Else
                        ' A single file becomes a one-row table, so the FTP and batching code
                        ' treat a file and a folder alike.
                        ReDim filelista(0, 2)
                        filelista(0, 2) = FileLen(file)
                        Select Case mode.ToUpper
                            Case "TXT"
                                filelista(0, 1) = file
                                filelista(0, 0) = tempdir & System.IO.Path.GetFileNameWithoutExtension(file) & "_utf8.txt"
                            Case "XML"
                                filelista(0, 1) = file
                                filelista(0, 0) = tempdir & System.IO.Path.GetFileNameWithoutExtension(file) & "_utf8.xml"

                            Case "PDF"
                                filelista(0, 1) = file
                                filelista(0, 0) = file
                        End Select
                    End If

                    ' In FTP mode the source files are uploaded as they are, without re-encoding
                    ' or CAlter processing, and the run then ends.
                    If vanftp Then

                        Dim f As String = ""
                        Dim dt As String = Now.ToString("yy-MM-dd")
                        Dim mentes As String = "XMLPOSTUP"
                        ' The remote target is XMLPOSTUP/<args(3)>/<yy-MM-dd>, entered one level
                        ' at a time.
                        Dim mapplist() As String = {args(3), dt}

                        ' f is the status string the CFtp calls report. Each step must give "OK",
                        ' otherwise the text is thrown and recorded as an FTP error. The status
                        ' left after construction is checked only once FileList has been sized.
                        Dim myFtp As CFtp = New CFtp(f)


                        Try
                            ' FileList gets only the source paths in column 1. Column 0 is filled
                            ' per file below with the folder chosen by that file's upload result.
                            ReDim xmlel.FileList(filelista.GetUpperBound(0), 2)
                            For honnan As Integer = 0 To filelista.GetUpperBound(0)
                                xmlel.FileList(honnan, 1) = filelista(honnan, 1)
                            Next
                            If f <> "OK" Then Throw New Exception(f)

                            f = myFtp.connect(My.Settings.ftphost, "ftpuser", "FTP_PASSWORD", False)
                            If f <> "OK" Then Throw New Exception(f)

                            f = myFtp.changedir(mentes, True)
                            If f <> "OK" Then Throw New Exception(f)

                            For Each item As String In mapplist
                                f = myFtp.changedir(item, True)
                                If f <> "OK" Then Throw New Exception(f)
                            Next


                            For honnan As Integer = 0 To filelista.GetUpperBound(0)
                                Dim feltolt As String = filelista(honnan, 1)
                                Dim filenev As String = System.IO.Path.GetFileName(feltolt)
                                f = myFtp.fileupload(feltolt, filenev)
                                ' Each file is routed to FILES_OK or FILES_ERROR under logpath by
                                ' its own upload result, so one failed upload does not stop the
                                ' others.
                                Dim hova As String = logpath & "\FILES_OK\"
                                If f <> "OK" Then
                                    hiba.Add(feltolt & " - feltöltése sikertelen - " & f)
                                    hova = logpath & "\FILES_ERROR\"
                                Else
                                    log.Add(Now.ToString("HH:mm:ss") & " - " & feltolt & " feltöltés kész")
                                End If
                                xmlel.FileList(honnan, 0) = hova
                            Next

                            ' filemove is called with an empty argument after column 0 already
                            ' holds each file's folder.
                            Dim ki As String = xmlel.filemove("")
                            If ki <> "OK" Then hiba.Add("Hiba a file mozgatása során: " & ki)
                        Catch ex As Exception
                            hiba.Add("FTP hiba: " & ex.Message)
                        Finally
                            ' Runs whether or not an exception occurred, so the connection is
                            ' closed even after a failed changedir.
                            f = myFtp.disconnect
                            If f <> "OK" Then hiba.Add("FTP hiba: " & f)
                        End Try


                        GoTo kimegy

                    End If
                    ' kezdo starts one batch before zero and advances by maxfiledarabin each pass,
                    ' so with the default size batches start at rows 0, 15, 30 and so on. The loop
                    ' stops once the next start would be past the last row.
                    Dim kezdo As Integer = 0 - maxfiledarabin
                    Do While kezdo + maxfiledarabin <= filelista.GetUpperBound(0)
                        kezdo += maxfiledarabin
                        Dim tolog As Integer = maxfiledarabin - 1
                        ' Shortens the last batch; the expression reduces to the last row index
                        ' minus kezdo. Example with 15 per batch and 20 files (rows 0 to 19): in
                        ' pass two kezdo is 15, 15+14 > 19, so tolog = 15 − (29 − 18) = 4 and the
                        ' batch holds rows 15 to 19.
                        If kezdo + tolog > filelista.GetUpperBound(0) Then tolog = maxfiledarabin - (kezdo + tolog - (filelista.GetUpperBound(0) - 1))
                        ' A fresh FileList is made for each batch. All three columns are copied,
                        ' so CAlter sees the working path, the source path and the size.
                        ReDim xmlel.FileList(tolog, 2)
                        Dim sor As Integer = 0
                        For ciklus As Integer = kezdo To kezdo + tolog
                            For oszlopa As Integer = filelista.GetLowerBound(1) To filelista.GetUpperBound(1)
                                xmlel.FileList(sor, oszlopa) = filelista(ciklus, oszlopa)
                            Next
                            sor += 1
                        Next
                        ' PDF rows skip this step and reach CAlter unchanged.
                        If mode.ToUpper = "TXT" Or mode.ToUpper = "XML" Then

                            For fileindex As Integer = 0 To xmlel.FileList.GetUpperBound(0)
                                Dim utf8file As String = xmlel.FileList(fileindex, 0)
                                Dim olvasas As Encoding
                                ' Without ENC: the reader uses Encoding.Default, which on .NET
                                ' Framework is the system ANSI code page.
                                If encname = "" Then
                                    olvasas = Encoding.Default
                                Else
                                    olvasas = Encoding.GetEncoding(encname)
                                End If
                                Dim txtRead As New StreamReader(xmlel.FileList(fileindex, 1), olvasas)
                                Try

                                    ' The reader is closed right after reading, before the UTF-8
                                    ' copy is written, and Finally disposes of it again on every
                                    ' path.
                                    Dim str As String = txtRead.ReadToEnd
                                    txtRead.Close()
                                    If mode.ToUpper = "XML" Then
                                        Dim oxmlk As New XmlDocument
                                        Dim ox As New XmlDocument

                                        ' StringToUtf8 and XMLCharReplace run before LoadXml, so
                                        ' it is their output, not the raw file text, that must be
                                        ' well-formed XML.
                                        str = StringToUtf8(str, encname)
                                        str = XMLCharReplace(mode.ToUpper, str)
                                        ox.LoadXml(str)
                                        ' Two input shapes are accepted: documents that already
                                        ' have a szamlak element, and documents with bare szamla
                                        ' elements that get wrapped. A file with no szamla at all
                                        ' is recorded and skipped.
                                        Dim szamlak As XmlNodeList = ox.GetElementsByTagName("szamlak")
                                        Dim szamla As XmlNodeList = ox.GetElementsByTagName("szamla")
                                        If szamla.Count = 0 Then
                                            hiba.Add(xmlel.FileList(fileindex, 1) & " file-ban nincs szamla mező!")
                                            ' Jumps to the end of the per-file loop, so the file
                                            ' keeps its row in FileList but no UTF-8 copy is
                                            ' written for it.
                                            GoTo kihagy
                                        End If
                                        ' The wrapping case: each szamla is renumbered, and its
                                        ' extension sibling is flattened and moved into it, before
                                        ' the contents are gathered under a new szamlak root.
                                        If szamlak.Count = 0 Then
                                            Dim xmlsz As XmlElement = ox.CreateElement("szamlak")
                                            ' IDs run 1, 2, 3… over all szamla elements of the
                                            ' file in document order. An existing ID attribute in
                                            ' any letter case is removed first, so the new value
                                            ' replaces it.
                                            Dim ov As Integer = 1

                                            For Each sz As XmlNode In szamla
                                                Dim attr As XmlAttributeCollection = sz.Attributes
                                                For i2 As Integer = 0 To attr.Count - 1
                                                    Dim toAttr As XmlAttribute = attr(i2)
                                                    If toAttr IsNot Nothing Then
                                                        If toAttr.Name.ToUpper = "ID" Then
                                                            attr.Remove(toAttr)

                                                            Exit For
                                                        End If
                                                    End If
                                                    i2 += 1
                                                Next

                                                Dim xmlatrib As XmlAttribute = ox.CreateAttribute("ID")
                                                xmlatrib.Value = ov
                                                sz.Attributes.Append(xmlatrib)
                                                ov += 1
                                            Next
                                            ' This second pass works szamla by szamla. An
                                            ' extension element that is a sibling of the szamla is
                                            ' rewritten and moved inside it, and afterwards the
                                            ' parent's contents are copied into the new root.
                                            For v As Integer = 0 To szamla.Count - 1
                                                If Not szamla.Item(v).ParentNode Is Nothing Then
                                                    Dim e2 As XmlNodeList = szamla.Item(v).ParentNode.ChildNodes
                                                    ' An extension sibling is looked for only under
                                                    ' parents with more than one child node. A szamla
                                                    ' that is alone under its parent is copied as it is.
                                                    If e2.Count > 1 Then
                                                        If Not szamla.Item(v).ParentNode.SelectSingleNode("extension") Is Nothing Then
                                                            Dim el As XmlElement = szamla.Item(v).ParentNode.SelectSingleNode("extension")

                                                            ' In the group id 99 case, the extension's content
                                                            ' is replaced by the children of that group. The
                                                            ' first kv descendant must then carry an oszamlaid
                                                            ' attribute, which is added when missing.
                                                            If Not el.SelectSingleNode("group[@id='99']") Is Nothing Then

                                                                Dim group99 As XmlNode = el.SelectSingleNode("group[@id='99']")
                                                                Dim str2 As String = ""
                                                                For Each grandchild As XmlNode In group99.ChildNodes
                                                                    str2 &= grandchild.OuterXml
                                                                Next
                                                                el.InnerXml = str2
                                                                Dim nincsoszamlaid As Boolean = False
                                                                If el.GetElementsByTagName("kv")(0).Attributes.Count = 0 Then
                                                                    nincsoszamlaid = True
                                                                Else
                                                                    If el.GetElementsByTagName("kv")(0).Attributes("oszamlaid") Is Nothing Then
                                                                        nincsoszamlaid = True
                                                                    End If
                                                                End If
                                                                If nincsoszamlaid Then
                                                                    Dim oszamlaidattr As XmlAttribute = ox.CreateAttribute("oszamlaid")
                                                                    oszamlaidattr.Value = ""
                                                                    el.GetElementsByTagName("kv")(0).Attributes.Append(oszamlaidattr)
                                                                End If
                                                            End If

                                                            ' mxml rebuilds the extension's content as text.
                                                            ' Children with template oszamla are dissolved,
                                                            ' children with template csoport become flat kv
                                                            ' elements tagged with their group, and all other
                                                            ' children are copied unchanged.
                                                            Dim mxml As String = ""
                                                            For Each grandchild As XmlNode In el.ChildNodes
                                                                If Not grandchild.Attributes Is Nothing Then
                                                                    If Not grandchild.Attributes("template") Is Nothing Then
                                                                        ' Inside an oszamla element, csoport children are
                                                                        ' flattened as at top level, but each generated kv
                                                                        ' also gets the oszamla's id as oszamlaid. Its other
                                                                        ' children keep their markup with oszamlaid added,
                                                                        ' and the oszamla element itself is not copied.
                                                                        If grandchild.Attributes("template").Value.ToLower = "oszamla" Then

                                                                            For Each chrd As XmlNode In grandchild.ChildNodes
                                                                                If Not chrd.Attributes Is Nothing Then
                                                                                    If Not chrd.Attributes("template") Is Nothing Then
                                                                                        ' This template comparison is case-sensitive, unlike
                                                                                        ' the oszamla test above.
                                                                                        If chrd.Attributes("template").Value = "csoport" Then
                                                                                            Dim lista As XmlNodeList = chrd.SelectNodes("tetel")
                                                                                            For Each lis As XmlNode In lista
                                                                                                ' Each tetel contributes its kv children with
                                                                                                ' tetelid, groupid, groupnev and oszamlaid added. A
                                                                                                ' tetel with no kv yields one empty kv carrying just
                                                                                                ' those attributes, so the item still appears.
                                                                                                Dim kv As XmlNodeList = lis.SelectNodes("kv")
                                                                                                If kv.Count > 0 Then
                                                                                                    For Each key As XmlNode In kv
                                                                                                        Dim kvxml As String = key.OuterXml
                                                                                                        ' Attributes are spliced into the serialized text
                                                                                                        ' right after the element name. For <kv a="1" />,
                                                                                                        ' IndexOf("kv") is 1, so the insertion is at 3 and
                                                                                                        ' gives <kv tetelid='…' … a="1" />. The > 0 test
                                                                                                        ' skips the splice when the name is not found after
                                                                                                        ' the first character.
                                                                                                        If kvxml.IndexOf(key.Name) > 0 Then
                                                                                                            kvxml = kvxml.Insert(kvxml.IndexOf(key.Name) + key.Name.Length, " tetelid='" & lis.Attributes("id").Value & "' groupid='" & chrd.Attributes("id").Value & "' groupnev='" & chrd.Attributes("label").Value & "'  oszamlaid='" & grandchild.Attributes("id").Value & "' ")
                                                                                                        End If
                                                                                                        mxml &= kvxml
                                                                                                    Next
                                                                                                Else
                                                                                                    mxml &= "<kv tetelid='" & lis.Attributes("id").Value & "' groupid='" & chrd.Attributes("id").Value & "' groupnev='" & chrd.Attributes("label").Value & "'  oszamlaid='" & grandchild.Attributes("id").Value & "' />"
                                                                                                End If
                                                                                            Next
                                                                                            ' kv elements sitting directly under the csoport,
                                                                                            ' outside any tetel, get only groupid and oszamlaid.
                                                                                            Dim kv2 As XmlNodeList = chrd.SelectNodes("kv")

                                                                                            For Each key As XmlNode In kv2
                                                                                                Dim kvxml As String = key.OuterXml
                                                                                                If kvxml.IndexOf(key.Name) > 0 Then
                                                                                                    kvxml = kvxml.Insert(kvxml.IndexOf(key.Name) + key.Name.Length, " groupid='" & chrd.Attributes("id").Value & "'  oszamlaid='" & grandchild.Attributes("id").Value & "' ")
                                                                                                End If
                                                                                                mxml &= kvxml
                                                                                            Next
                                                                                            ' Skips the generic copy below, so the csoport
                                                                                            ' element itself does not appear in the output, only
                                                                                            ' the kv elements built from it.
                                                                                            GoTo kihagy1
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                                ' Any other child of the oszamla is copied with
                                                                                ' oszamlaid inserted after its element name.
                                                                                Dim chrdxml As String = chrd.OuterXml
                                                                                If chrdxml.IndexOf(chrd.Name) > 0 Then
                                                                                    chrdxml = chrdxml.Insert(chrdxml.IndexOf(chrd.Name) + chrd.Name.Length, " oszamlaid='" & grandchild.Attributes("id").Value & "'")
                                                                                End If
                                                                                mxml &= chrdxml
kihagy1:
                                                                            Next
                                                                            ' Skips copying the oszamla element, leaving only
                                                                            ' what was built from its children.
                                                                            GoTo kihagy2
                                                                        Else
                                                                            ' A top-level csoport is flattened the same way but
                                                                            ' without oszamlaid, since there is no enclosing
                                                                            ' oszamla.
                                                                            If grandchild.Attributes("template").Value = "csoport" Then
                                                                                Dim lista As XmlNodeList = grandchild.SelectNodes("tetel")
                                                                                For Each lis As XmlNode In lista
                                                                                    Dim kv As XmlNodeList = lis.SelectNodes("kv")
                                                                                    If kv.Count > 0 Then
                                                                                        For Each key As XmlNode In kv
                                                                                            Dim kvxml As String = key.OuterXml
                                                                                            If kvxml.IndexOf(key.Name) > 0 Then
                                                                                                kvxml = kvxml.Insert(kvxml.IndexOf(key.Name) + key.Name.Length, " tetelid='" & lis.Attributes("id").Value & "' groupid='" & grandchild.Attributes("id").Value & "' groupnev='" & grandchild.Attributes("label").Value & "' ")
                                                                                            End If
                                                                                            mxml &= kvxml
                                                                                        Next
                                                                                    Else
                                                                                        mxml &= "<kv tetelid='" & lis.Attributes("id").Value & "' groupid='" & grandchild.Attributes("id").Value & "' groupnev='" & grandchild.Attributes("label").Value & "' />"
                                                                                    End If

                                                                                Next
                                                                                ' Direct kv children of a top-level csoport get only
                                                                                ' a groupid attribute.
                                                                                Dim kv2 As XmlNodeList = grandchild.SelectNodes("kv")

                                                                                For Each key As XmlNode In kv2
                                                                                    Dim kvxml As String = key.OuterXml
                                                                                    If kvxml.IndexOf(key.Name) > 0 Then
                                                                                        kvxml = kvxml.Insert(kvxml.IndexOf(key.Name) + key.Name.Length, " groupid='" & grandchild.Attributes("id").Value & "'")
                                                                                    End If
                                                                                    mxml &= kvxml
                                                                                Next
                                                                                GoTo kihagy2
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                                ' Children with no template attribute, or with
                                                                ' another template value, are copied unchanged.
                                                                mxml &= grandchild.OuterXml
kihagy2:
                                                            Next
                                                            ' Setting InnerXml reparses mxml, so the spliced
                                                            ' attribute text must form valid XML. AppendChild
                                                            ' then moves the extension from beside the szamla to
                                                            ' inside it.
                                                            el.InnerXml = mxml
                                                            szamla.Item(v).AppendChild(el)

                                                        End If
                                                    End If

                                                    ' When the szamla is the root element, its parent is
                                                    ' the document, whose first child may be the XML
                                                    ' declaration. The declaration is removed so that
                                                    ' the InnerXml copied next has none inside szamlak.
                                                    If szamla.Item(v).ParentNode.FirstChild.NodeType = XmlNodeType.XmlDeclaration Then szamla.Item(v).ParentNode.RemoveChild(szamla.Item(v).ParentNode.FirstChild)
                                                    ' A parent's content is appended at its last szamla
                                                    ' in list order, or when the next szamla has a
                                                    ' different parent. A parent holding several szamla
                                                    ' elements is therefore copied once, after all of
                                                    ' them have been rewritten.
                                                    If v = szamla.Count - 1 OrElse szamla.Item(v + 1).ParentNode IsNot szamla.Item(v).ParentNode Then xmlsz.InnerXml &= szamla.Item(v).ParentNode.InnerXml
                                                Else
                                                    xmlsz.AppendChild(szamlak(v))
                                                End If


                                            Next
                                            ' Reloading from the serialized root leaves the new
                                            ' szamlak element as the document's only content.
                                            ox = New XmlDocument
                                            ox.LoadXml(xmlsz.OuterXml)
                                        Else
                                            ' A file may hold only one szamlak element.
                                            If szamlak.Count > 1 Then
                                                hiba.Add(xmlel.FileList(fileindex, 1) & " file-ban nem szerepelhet több szamlak mező!")
                                                GoTo kihagy
                                            End If
                                            ox = New XmlDocument
                                            Dim xk As String = ""
                                            For v As Integer = 0 To szamlak.Count - 1
                                                xk &= szamlak(v).OuterXml
                                            Next
                                            ' Setting InnerXml on the document replaces the
                                            ' placeholder, so the szamlak element becomes the
                                            ' whole document and anything outside it in the source
                                            ' is dropped.
                                            ox.LoadXml("<szamlak></szamlak>")
                                            ox.InnerXml = xk
                                        End If

                                        ' A new document is built from the root element alone and
                                        ' given a utf-8 declaration, so the written text declares
                                        ' the same encoding the StreamWriter uses.
                                        oxmlk.LoadXml(ox.DocumentElement.OuterXml)
                                        Dim xmlDeclaration As XmlDeclaration = oxmlk.CreateXmlDeclaration("1.0", "utf-8", Nothing)
                                        Dim rootElement As XmlElement = oxmlk.DocumentElement
                                        oxmlk.InsertBefore(xmlDeclaration, rootElement)
                                        str = oxmlk.OuterXml
                                    End If
                                    ' Writes the result to the column 0 path; for TXT this is just
                                    ' the re-encoded text. Encoding.UTF8 here also writes a byte
                                    ' order mark.
                                    Using sw As StreamWriter = New StreamWriter(utf8file, False, System.Text.Encoding.UTF8)
                                        sw.Write(str)
                                        sw.Close()
                                    End Using
                                Catch ex As Exception
                                    ' The file is recorded in hiba and skipped, but the remaining
                                    ' files of the batch go on and the CAlter steps still run for
                                    ' the batch.
                                    hiba.Add(xmlel.FileList(fileindex, 1) & " file-ban: " & ex.Message)
                                    GoTo kihagy
                                Finally
                                    If txtRead IsNot Nothing Then
                                        txtRead.Dispose()
                                    End If
                                End Try
                                log.Add(Now.ToString("HH:mm:ss") & " - " & Path.GetFileName(xmlel.FileList(fileindex, 1)) & "beolvasása kész")
kihagy:
                            Next
                        End If
                        ' With desc A, descdoit receives the funkci built above. With desc M,
                        ' CommXML is loaded from the first-segment path instead. descszamlaparser
                        ' runs in both cases, and any failure copies xmlel's messages into hiba
                        ' and moves on to the next batch.
                        If desc = "A" Then
                            If Not xmlel.descdoit(funkci) Then hiba.AddRange(xmlel.hibalist) : GoTo kovetkezo
                        End If
                        If desc = "M" Then
                            xmlel.CommXML.Load(file)
                        End If
                        If Not xmlel.descszamlaparser() Then hiba.AddRange(xmlel.hibalist) : GoTo kovetkezo
                        ' The zip is always rebuilt under the fixed name outxml, and a stale one
                        ' is removed first. BeZip compresses CommXML's text as utf-8, and the
                        ' base64 step below reads tempdir\outxml.zip.
                        If System.IO.File.Exists(tempdir & "\outxml.zip") Then System.IO.File.Delete(tempdir & "\outxml.zip")
                        Dim output As String = ""

                        output = BeZip(xmlel.CommXML.OuterXml, tempdir, "outxml", "utf-8", 0)
                        If output <> "OK" Then
                            hiba.Add("Hiba a kommunikációs XML betömörítése közben: " & output)
                            GoTo kovetkezo
                        End If
                        Dim ki As String = ""
                        Try
                            ' The A00 service is called once per batch with the compressed
                            ' CommXML. Its address is url, not XMLServUrl.
                            Dim webmakexml As New webmakexml_a00.WebMakeXML
                            webmakexml.Timeout = srvtimeout
                            If kellproxy Then
                                Dim ProxyObject As WebProxy = New WebProxy(proxyip, proxyport)
                                ' Expect100Continue is switched off process-wide whenever a proxy
                                ' is used.
                                System.Net.ServicePointManager.Expect100Continue = False
                                Dim ProxyCred As New System.Net.NetworkCredential
                                ProxyCred.Domain = proxydomain
                                ' Explicit credentials are used only when both user and password
                                ' are filled; otherwise the process's default credentials go to
                                ' the proxy.
                                If Not proxyuser = "" And Not proxypassw = "" Then
                                    ProxyCred.UserName = proxyuser
                                    ProxyCred.Password = proxypassw
                                    ProxyObject.Credentials = ProxyCred
                                Else
                                    ProxyObject.Credentials = System.Net.CredentialCache.DefaultCredentials
                                End If

                                webmakexml.Proxy = ProxyObject

                            End If
                            webmakexml.Url = url

                            ' Any URL containing lower-case "https" requires cert.cer in the base
                            ' directory, which is added as a client certificate. Without it, the
                            ' exception below sends the batch to the error handling.
                            If Not webmakexml.Url.IndexOf("https") = -1 Then
                                If IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "\cert.cer") Then
                                    webmakexml.ClientCertificates.Add(New System.Security.Cryptography.X509Certificates.X509Certificate2(System.AppDomain.CurrentDomain.BaseDirectory & "\cert.cer"))
                                    log.Add(Now.ToString("HH:mm:ss") & " - SERVICE : HTTPS hívás.....")
                                Else
                                    Throw New Exception(System.AppDomain.CurrentDomain.BaseDirectory & "\cert.cer állomány nem létezik!")
                                End If
                            Else
                                log.Add(Now.ToString("HH:mm:ss") & " - SERVICE : HTTP hívás.....")
                            End If

                            Dim zipbase64 As String = ""

                            ' The zip is read into base64 and deleted straight away, whether or
                            ' not the encoding succeeded.
                            output = MUproc.FileToBase64(tempdir & "\outxml.zip", zipbase64)

                            If IO.File.Exists(tempdir & "\outxml.zip") Then IO.File.Delete(tempdir & "\outxml.zip")
                            If output <> "OK" Then
                                hiba.Add("Hiba a kimeneti állomány BASE64 kódolása közben: " & output)
                                GoTo kovetkezo
                            End If

                            ' Command segments are added in a fixed order. With ARCHIV,
                            ' CHECK:false, the default DBINSERT, no FTP_MODE and an email set, the
                            ' command is PART0;ARCHIV;CHECK:FALSE;DATABASE;EMAIL:<address>.
                            Dim sendcmd As String = "PART0"

                            If archiv Then sendcmd = "PART0;ARCHIV"
                            If Not check Then sendcmd &= ";CHECK:FALSE"
                            If dbinsert Then sendcmd &= ";DATABASE"
                            If Not ftp_mode = "" Then sendcmd &= ";" & ftp_mode
                            If Not adminemail = "" Then sendcmd &= ";EMAIL:" & adminemail
                            ' An empty reply is the only outcome treated as success. Any reply
                            ' text is parsed for failed file names and then thrown as an error.
                            Dim valasz As String = webmakexml.A00_FILE(zipbase64, sendcmd, args(3), -1, True, args(4))

                            If valasz <> "" Then
                                Try
                                    Dim OrigXMLdoc As New XmlDocument
                                    ' The reply is wrapped in a webmakexml element, so a reply
                                    ' made of several top-level servicelog elements still parses
                                    ' as one document.
                                    Dim rootNode As XmlNode = OrigXMLdoc.CreateElement("webmakexml")
                                    rootNode.InnerXml = valasz
                                    OrigXMLdoc.AppendChild(rootNode)
                                    Dim sxml As XmlNodeList = OrigXMLdoc.SelectNodes("webmakexml/servicelog/fname")

                                    ' A reply without servicelog/fname entries cannot be matched
                                    ' to files. The reply goes to hiba, and the inner Catch sets
                                    ' ki to FILES_ERROR for the filemove call.
                                    If sxml.Count < 1 Then
                                        hiba.Add(valasz)
                                        Throw New Exception
                                    End If

                                    ' Every file of the batch defaults to FILES_OK. Only files
                                    ' whose name, compared case-insensitively without its folder,
                                    ' appears in an fname entry are switched to FILES_ERROR.
                                    For honnan As Integer = 0 To xmlel.FileList.GetUpperBound(0)
                                        xmlel.FileList(honnan, 0) = logpath & "\FILES_OK\"
                                    Next
                                    For Each sn As XmlNode In sxml
                                        Dim hibasfnev As String = sn.InnerText.ToUpper
                                        For honnan As Integer = 0 To xmlel.FileList.GetUpperBound(0)
                                            If Path.GetFileName(xmlel.FileList(honnan, 1)).ToUpper = hibasfnev Then
                                                xmlel.FileList(honnan, 0) = logpath & "\FILES_ERROR\"
                                                Exit For
                                            End If
                                        Next
                                    Next
                                Catch ex As Exception
                                    ' ki carries FILES_ERROR to the filemove call in the outer
                                    ' Catch. When the reply was parsed, ki stays empty and the
                                    ' per-row folders are already set in column 0.
                                    ki = logpath & "\FILES_ERROR\"

                                    For f As Integer = 0 To xmlel.FileList.GetUpperBound(0)
                                        ' For each file, a servicelog-shaped fragment is added to
                                        ' hiba as three separate entries.
                                        hiba.Add("<servicelog><fname>" & Path.GetFileName(xmlel.FileList(f, 0)) & "</fname>")
                                        hiba.Add("<event EventName=""SERVICE"" Log=""Számla ID"" Error=""True"" Szamlasorszam"">Hibás feladás </event>")
                                        hiba.Add("</servicelog>")
                                    Next
                                    Throw New Exception("A hibás file-ok azonosítása nem sikerült, minden állomány az ERROR könyvtárba másolódik")
                                End Try
                                ' Reached after a parsed reply, so the batch still counts as
                                ' failed even though only the named files were marked FILES_ERROR.
                                Throw New Exception(valasz)
                            End If

                        Catch ex As Exception
                            ' Every failure of the service step ends here. The message is
                            ' recorded, the batch's files are passed to filemove with ki, and the
                            ' loop goes on to the next batch.
                            hiba.Add("Hiba a webmakexml futása során! " & vbCrLf & ex.Message)
                            ki = xmlel.filemove(ki)
                            If Not ki = "OK" Then
                                hiba.Add("Hiba a file-ok mozgatása során: " & ki)
                                GoTo kovetkezo
                            Else
                                GoTo kovetkezo
                            End If


                        End Try
                        Dim hibamozg As String = ""

                        ' The success path, reached only after an empty reply: the whole batch
                        ' goes to FILES_OK.
                        hibamozg = xmlel.filemove(logpath & "\FILES_OK\")

                        If Not hibamozg = "OK" Then
                            hiba.Add("Hiba a file-ok mozgatása során: " & hibamozg)
                            GoTo kovetkezo
                        Else
                            GoTo kovetkezo
                        End If

kovetkezo:
                    Loop
                    ' Once all batches are done, any recorded error skips the closing log entry.
                    If hiba.Count > 1 Then GoTo kimegy
                Else
                    hiba.AddRange(xmlel.hibalist)
                    GoTo kimegy
                End If


                log.Add(Now.ToString("HH:mm:ss") & " - feldolgozás kész")

                GoTo kimegy
            End If
            Dim xmlout As New List(Of String)
            ' The fixed-position route accepts only TXT input. CFixTXT turns each file into one
            ' szamla document, which is wrapped in its own szamlak with NO="1", zipped as
            ' tempout_<n>.zip and queued in xmlout for upload.
            If Not mode = "" And desc = "F" Then
                If Not mode = "TXT" Then hiba.Add("Fix pozíciós feldolgozásnál a bemeneti állomány csak txt lehet") : GoTo kimegy
                Try
                    Dim fixtxt As CFixTXT
                    Dim outdoc As New XmlDocument
                    outdoc.LoadXml("<szamlak NO=""""></szamlak>")
                    Dim decl As XmlDeclaration = outdoc.CreateXmlDeclaration("1.0", "utf-8", Nothing)

                    Dim rootElement As XmlElement = outdoc.DocumentElement
                    outdoc.InsertBefore(decl, rootElement)
                        ' A directory gives all of its files with the extension, and a single path
                        ' gives a one-element array, so the Else message below can only appear for
                        ' a directory.
                        Dim fixfileok() As String = If(konyvtar, Directory.GetFiles(file, "*." & fileext), {file})
                        If fixfileok.Count > 0 Then
                            Dim x As Integer = 1
                            For Each fixfile As String In fixfileok
                                Dim hibamsg As String = ""
                                log.Add(Now.ToString("HH:mm:ss") & " - " & fixfile & "feldolgozása folyamatban")
                                ' encname is cleared before each file and handed to the CFixTXT
                                ' constructor together with hibamsg. A non-empty hibamsg
                                ' afterwards ends the run.
                                encname = ""
                                fixtxt = New CFixTXT(fixfile, hibamsg, encname)
                                If Not hibamsg = "" Then
                                    hiba.Add(hibamsg)
                                    GoTo kimegy
                                End If

                                hibamsg = fixtxt.feldolgoz(Nothing, 0, 0, 1, Nothing)
                                If Not hibamsg = "OK" Then hiba.Add(hibamsg) : GoTo kimegy
                                hibamsg = fixtxt.attr_rendez(Nothing, 0)
                                If Not hibamsg = "OK" Then hiba.Add(hibamsg) : GoTo kimegy
                                ' SelectSingleNode on the document finds szamla only as the root
                                ' element. It receives ID x, the 1-based position of the file.
                                If Not fixtxt.XMLOUT.SelectSingleNode("szamla") Is Nothing Then
                                    Dim xmlatrib As XmlAttribute = fixtxt.XMLOUT.CreateAttribute("ID")
                                    xmlatrib.Value = x.ToString
                                    fixtxt.XMLOUT.SelectSingleNode("szamla").Attributes.Append(xmlatrib)
                                Else
                                    hiba.Add("Hiányzó <szamla> mező az XML-ben. " & x.ToString & " számlánál")
                                    GoTo kimegy
                                End If
                                Try
                                    ' outdoc is reloaded for every file, so each zip holds a
                                    ' single invoice and NO is always 1.
                                    outdoc.LoadXml("<szamlak NO=""""></szamlak>")
                                    outdoc.SelectSingleNode("szamlak").AppendChild(outdoc.ImportNode(fixtxt.XMLOUT.DocumentElement, True))
                                    outdoc.SelectSingleNode("szamlak").Attributes("NO").Value = "1"
                                    ' From here on encname stays utf-8, so the later unzip and
                                    ' service calls use and announce that encoding.
                                    encname = "utf-8"
                                    outdoc.Save(tempdir & "tempout_" & x.ToString & ".xml")
                                    Dim output As String = ""
                                    Dim fnev As String = ""
                                    output = BeZip(outdoc.OuterXml, tempdir, "tempout_" & x.ToString, encname, 0)
                                    If output = "OK" Then
                                        fnev = tempdir & "tempout_" & x.ToString & ".zip"
                                    Else
                                        hiba.Add("Hiba kimeneti állomány tömörítése közben: " & fnev & " : " & output)
                                        GoTo kimegy
                                    End If

                                    ' file now points to the newest zip. This lets the zip step
                                    ' below pass its existence and extension test and, when ATT or
                                    ' KIEGY is set, unzip this last zip.
                                    file = fnev
                                    ' A zip at or above maxfilesizein is recorded but not queued,
                                    ' and the remaining files still go on.
                                    If FileLen(file) < maxfilesizein Then
                                        xmlout.Add(file)
                                    Else
                                        hiba.Add("Túl nagy a tömörített fájl mérete: " & FileLen(file) & " : " & fnev & " : " & output)

                                    End If
                                Catch ex As Exception
                                    hiba.Add("Hiba a számlák feldolgozása során: " & ex.Message & " file:" & file)
                                    GoTo kimegy
                                End Try

                                log.Add(Now.ToString("HH:mm:ss") & " - " & fixfile & "feldolgozása kész")

                                x += 1
                            Next
                            outdoc.SelectSingleNode("szamlak").Attributes("NO").Value = Convert.ToString(x - 1)
                        Else
                            hiba.Add(file & " könyvtárban egyetlen ." & fileext & " állomány sem található")
                            GoTo kimegy
                        End If
                Catch ex As Exception
                    hiba.Add("Hiba a feldolgozás során: " & file & ", " & ex.Message)
                    GoTo kimegy
                End Try

            End If

            Dim xmltarolo As New List(Of String)

            ' Without MODE, the first segment must name an existing .zip. In the F route, file has
            ' already been redirected to the last generated zip.
            If Path.GetExtension(file).ToLower = ".zip" And System.IO.File.Exists(file) Then

                Dim len As Long = 0


                len = FileLen(file)
                ' An oversized zip is not queued as it is; tulnagy sends it through the unzip and
                ' split steps instead.
                If len > maxfilesizein Then
                    tulnagy = True
                Else
                    ' In the F route the queue gets every generated zip; otherwise it gets the
                    ' single input zip.
                    If xmlout.Count > 0 Then
                        xmltarolo.AddRange(xmlout)
                    Else
                        xmltarolo.Add(file)
                    End If
                End If

                ' Each of these options needs the XML text. The zip's first entry is read into
                ' zipcontent, and when encname is empty, Unzip fills it from the XML declaration.
                If vancsatolmany Or kiegyeztetes Or tulnagy Then
                    Try
                        If Not Unzip(file, Nothing, "", zipcontent, encname) Then Throw New Exception
                    Catch ex As Exception
                        hiba.Add("Hiba a zip file kicsomagolásakor" & ex.Message)
                        GoTo kimegy
                    End Try

                    Dim xmlcontent As New XmlDocument
                    Try
                        xmlcontent.LoadXml(zipcontent)
                    Catch ex As Exception
                        hiba.Add("Hiba az XML betöltésekor" & ex.Message)
                        GoTo kimegy
                    End Try

                    If vancsatolmany Then
                        Dim output As String = ""
                        Try
                            ' Each file/data element holds a local path, which is replaced by the
                            ' base64 of that file, so the uploaded XML carries the attachment
                            ' content itself.
                            Dim file64 As XmlNodeList = xmlcontent.SelectNodes("szamlak/csatoltfileok/file")
                            If file64.Count > 0 Then
                                For Each file64el As XmlNode In file64
                                    Dim filenev As String = file64el.SelectSingleNode("data").InnerText, file64code As String = ""
                                    output = FileToBase64(filenev, file64code)
                                    If Not output = "OK" Then Throw New Exception(output)
                                    file64el.SelectSingleNode("data").InnerText = file64code
                                Next
                            Else
                                Throw New Exception("Az XML-ben hibásan, vagy nincsenek megjelölve csatolandó állományok!")
                            End If
                            Dim xmlfilename As String = Path.GetFileNameWithoutExtension(file)
                            ' The expanded document is zipped into tempdir only to measure its
                            ' size. If it is too big, that zip is deleted and tulnagy triggers the
                            ' split. Otherwise the send loop below zips the in-memory document
                            ' again under a new name.
                            output = BeZip(xmlcontent.OuterXml, tempdir, xmlfilename, encname, 0)

                            If output = "OK" Then
                                xmlfilename = tempdir & xmlfilename & ".zip"
                                If FileLen(xmlfilename) > maxfilesizein Then
                                    tulnagy = True
                                    len = FileLen(xmlfilename)
                                    System.IO.File.Delete(xmlfilename)
                                End If
                            Else
                                Throw New Exception("Hiba a méret ellenőrzéshez létrehozandó zip állomány készítése közben: " & output)
                            End If
                        Catch ex As Exception
                            hiba.Add(ex.Message)
                            GoTo kimegy

                        End Try

                    End If

                    If tulnagy Then
                        ' darab is the running part number shared by all the recursive XMLSplitter
                        ' calls. It starts at 1, so the parts are szamla1.xml, szamla2.xml and so
                        ' on.
                        Dim darab As Integer = 1
                        xmltarolo.Clear()
                        If Not XMLSplitter(xmlcontent, maxfilesizein, xmltarolo, encname, darab) Then hiba.Add("Hiba a nagyméretű állomány darabolásakor") : GoTo kimegy
                    End If

                    ' The root element must be kiegyenlites. Its items are cut into files of at
                    ' most 1000 tetel, and this list replaces any split list made above.
                    If kiegyeztetes Then
                        Try
                            If xmlcontent.SelectNodes("kiegyenlites").Count = 0 Then Throw New Exception("Az XML nem <kiegyenlites> node-al kezdődik!")
                            funkci = "KIEGY-IN;ZIP"
                            xmltarolo.Clear()
                            Dim darabolas As String = kiegysplitter(xmlcontent, 1000, encname, args(3), tempdir, xmltarolo)
                            If darabolas <> "OK" Then Throw New Exception(darabolas)
                        Catch ex As Exception
                            hiba.Add("Hiba a kiegyenlítések előkészítésekor: " & ex.Message)
                            GoTo kimegy
                        End Try

                    End If

                    Dim xmltarolo2 As New List(Of String)
                    ' Each queued path is re-zipped under its base name plus an HHmmss-FF stamp.
                    ' For split or kiegy parts, the XML is first loaded from that path and the
                    ' part file is deleted afterwards. Otherwise the current in-memory document,
                    ' with attachments expanded, is what gets zipped.
                    For Each fn As String In xmltarolo
                        Try
                            If tulnagy Or kiegyeztetes Then xmlcontent.Load(fn)
                            Dim filenev As String = System.IO.Path.GetFileNameWithoutExtension(fn) & Now.ToString("HHmmss-FF")
                            Dim output As String = BeZip(xmlcontent.OuterXml, tempdir, filenev, encname, 0)
                            If Not output = "OK" Then Throw New Exception(output)
                            Try
                                If tulnagy Or kiegyeztetes Then System.IO.File.Delete(fn)
                            Catch ex As Exception

                            End Try

                            xmltarolo2.Add(tempdir & "\" & filenev & ".zip")
                        Catch ex As Exception
                            hiba.Add(ex.Message)
                            GoTo kimegy
                        End Try

                    Next

                    Try
                        xmltarolo.Clear()
                        xmltarolo.AddRange(xmltarolo2)
                    Catch ex As Exception
                        hiba.Add(ex.Message)
                        GoTo kimegy
                    End Try


                End If

                ' Each zip is sent on its own. A read or encoding failure stops the remaining
                ' sends with Exit For, while a service failure only records the reply and the loop
                ' continues.
                For Each beolvas As String In xmltarolo
                    Dim wholeFileBinary() As Byte
                    Try
                        Dim sourcewholeFile As New System.IO.FileStream(beolvas, IO.FileMode.Open, IO.FileAccess.Read)
                        ' The whole file is read in one Read call into a buffer sized to the file
                        ' length.
                        ReDim wholeFileBinary(CInt(sourcewholeFile.Length) - 1)
                        Dim bytesRead As Long = sourcewholeFile.Read(wholeFileBinary, 0, CInt(sourcewholeFile.Length))
                        sourcewholeFile.Close()
                    Catch ex As Exception
                        hiba.Add("Hiba a zip megnyitásakor: " & ex.Message)
                        Exit For
                    End Try

                    Try
                        Dim base64encfile As String = System.Convert.ToBase64String(wholeFileBinary, 0, wholeFileBinary.Length)
                        zipcontent = base64encfile
                    Catch ex As System.ArgumentNullException
                        hiba.Add("Az base64-re kódolandó adat üres!")
                        Exit For
                    End Try

                    Try
                        Dim ret As String = ""
                        ' funkci keeps its value across iterations, so the Contains test stops
                        ' ;CHECK:false from being appended again for each zip.
                        If Not check And Not funkci.Contains(";CHECK:false") Then
                            funkci &= ";CHECK:false"
                        End If
                        If Not encname = "" Then
                            ' A known encoding is announced as an extra ;enc: segment on this call
                            ' only; funkci itself is left unchanged.
                            ret = xmlservicecall(zipcontent, funkci & ";enc:" & encname, args(3), adminemail, args(4))
                        Else
                            ret = xmlservicecall(zipcontent, funkci, args(3), adminemail, args(4))
                        End If
                        ' A reply starting with OK| is logged as success. Any other text,
                        ' including an exception message returned by xmlservicecall, is recorded
                        ' in hiba.
                        If ret.IndexOf("OK|") = 0 Then
                            log.Add(Now.ToString("HH:mm:ss") & " - " & ret)
                        Else
                            hiba.Add(Now.ToString("HH:mm:ss") & " - " & ret)
                        End If
                    Catch ex As Exception
                        hiba.Add(ex.Message)

                    End Try
                Next

            Else
                ' Reached when the input is not an existing zip.
                hiba.Add("Nem létező, vagy nem zip file: " & file)
            End If

        Else
            hiba.Add("Hiányzó paraméter!")
        End If
' The common exit for every path: writes the log and error files, starts the viewer and closes the
' form.
kimegy:


        Try
            ' Because of the header entries, only a count above 1 means something failed.
            Dim vanhiba As Boolean = (hiba.Count > 1)
            Dim partnerrs As Boolean = (partnerhiba.Count > 1)


            If Not FileIO.FileSystem.DirectoryExists(logpath) Then
                FileIO.FileSystem.CreateDirectory(logpath)
            End If
            ' CreateDirectory does nothing when the folder already exists. It makes sure
            ' SZAMLATEMP is there before hiba.txt is written or deleted in it.
            FileIO.FileSystem.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "SZAMLATEMP")
            ' One log file per run, named by time with hundredths of a second (FF drops trailing
            ' zeros), inside the daily logpath folder.
            Dim filename As String = logpath & "\" & Now.ToString("HHmmss-FF") & ".txt"
            Dim hibaneve As String = System.AppDomain.CurrentDomain.BaseDirectory & "SZAMLATEMP\hiba.txt"
            ' The run log uses Encoding.Default, while the DBLOGGER copy below is written in
            ' UTF-8.
            Dim sw As StreamWriter = New StreamWriter(filename, False, System.Text.Encoding.Default)
            For Each item As String In log
                sw.WriteLine(item)
            Next
            If Not dbloggerlogfnev = "" Then
                Dim swlogger As StreamWriter = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & dbloggerlogfnev, False, System.Text.Encoding.UTF8)

                Try
                    For Each item As String In log
                        swlogger.WriteLine(item)
                    Next
                    If vanhiba Then
                        For Each item As String In hiba
                            swlogger.WriteLine(item)
                        Next
                    End If
                Catch ex As Exception
                Finally
                    If Not swlogger Is Nothing Then swlogger.Close()
                End Try
            End If
            ' Partner errors are written to PARTNEREK\hiba.txt and also appended to the run log.
            ' Otherwise an old PARTNEREK\hiba.txt is deleted so it does not stay behind.
            If partnerrs Then
                If Not FileIO.FileSystem.DirectoryExists(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK") Then FileIO.FileSystem.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK")
                Dim swp As StreamWriter = New StreamWriter(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK\hiba.txt", False, System.Text.Encoding.Default)
                For Each item As String In partnerhiba
                    swp.WriteLine(item)
                    sw.WriteLine(item)
                Next
                swp.Close()
            Else
                Try
                    ' File.Delete does not fail for a missing file, but it throws when the
                    ' PARTNEREK folder itself is missing. That case sets partnerrs, so the viewer
                    ' receives True for partner errors.
                    System.IO.File.Delete(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK\hiba.txt")
                Catch ex As Exception
                    partnerhiba.Add(ex.Message)
                    partnerrs = True
                End Try

            End If
            If vanhiba Then
                ' hiba.txt is rewritten when there are errors and deleted when there are none, so
                ' its presence reflects the latest run.
                Dim swh As StreamWriter = New StreamWriter(hibaneve, False, System.Text.Encoding.Default)
                For Each item As String In hiba
                    swh.WriteLine(item)
                    sw.WriteLine(item)
                Next
                swh.Close()
            Else
                Try
                    System.IO.File.Delete(hibaneve)
                Catch ex As Exception
                    hiba.Add(ex.Message)
                    vanhiba = True
                End Try
            End If


            ' The run log is closed only after both error lists have been appended to it.
            sw.Close()

            Try
                ' The viewer gets five arguments: vanhiba and partnerrs as True/False, then the
                ' quoted log file, error file and logshow value. It is started without waiting,
                ' and a failure to start it is only written to the console.
                Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo("XMLPostLogshow.exe")
                psi.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
                psi.UseShellExecute = False
                psi.Arguments = vanhiba.ToString & " " & partnerrs.ToString & " """ & filename & """ """ & hibaneve & """ """ & logshow.Replace("""", "") & """"

                System.Diagnostics.Process.Start(psi)

            Catch ex As Exception
                System.Console.Write(ex)
            End Try


        Catch ex As Exception
            MsgBox("Hiba a logolás során: " & ex.Message)
        End Try
        ' Closing the form at the end of Load ends the program once the work is done.
        Me.Close()

    End Sub

#End Region

#Region "Verzió"

    ''' <summary>
    ''' Compares versiondb with version. Any exception is recorded in hiba as two entries and gives
    ''' False.
    ''' </summary>
    Private Function vercheck() As Boolean
        Dim versiondb As String = ""
        Dim password As String = ""
        Try
            If versiondb = version Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            hiba.Add("Hiba az aktuális verzió lekérdezése közben:")
            hiba.Add(ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region "Zip funkciók"


    ''' <summary>
    ''' Opens zipfile when it is not empty, otherwise reads zipdata from memory. With outdir empty,
    ''' only the first entry is decoded into zipcontent; with outdir set, all entries are extracted
    ''' there. Returns False when the memory open fails or any exception occurs, and True otherwise,
    ''' including when neither input is given.
    ''' </summary>
    Public Function Unzip(ByVal zipfile As String, ByVal zipdata As Byte(), ByVal outdir As String, ByRef zipcontent As String, ByRef encname As String) As Boolean

        Dim zip As New Chilkat.Zip
        Try

            ' The zip library is unlocked before any other call on the object.
            zip.UnlockComponent("CHILKAT_UNLOCK_CODE")
            If Not zipfile = "" Then
                zip.OpenZip(zipfile)
                If outdir = "" Then
                    Dim xzip As Chilkat.ZipEntry = zip.GetEntryByIndex(0)
                    ' Encoding detection first decodes the entry as utf-8, then takes the text
                    ' from encoding= up to the first > and keeps what lies between its first and
                    ' last quote. For encoding="windows-1250"?> that gives
                    ' encoding="windows-1250"? and then windows-1250. A name that GetEncoding
                    ' rejects, or text without such a declaration, falls back to utf-8.
                    If encname = "" Then
                        Dim cc As String = "utf-8", kodolas As Encoding
                        zipcontent = xzip.InflateToString3(cc)
                        Try
                            cc = zipcontent.Substring(zipcontent.IndexOf("encoding=", StringComparison.OrdinalIgnoreCase), zipcontent.IndexOf(">") - zipcontent.IndexOf("encoding=", StringComparison.OrdinalIgnoreCase))
                            cc = cc.Substring(cc.IndexOf("""") + 1, cc.LastIndexOf("""") - (cc.IndexOf("""") + 1))
                            Try
                                kodolas = Encoding.GetEncoding(cc)
                            Catch ex As Exception
                                cc = "utf-8"
                            End Try
                            encname = cc
                        Catch ex As Exception
                            encname = "utf-8"
                        End Try
                    End If
                    ' The entry is decoded a second time with the chosen name, so non-UTF-8 text
                    ' is read correctly. A name supplied by the caller is used directly, without
                    ' detection.
                    zipcontent = xzip.InflateToString3(encname)
                Else
                    zip.Unzip(outdir)
                End If
            ElseIf Not zipdata Is Nothing Then
                ' Applies the same first-entry logic as above, but to bytes instead of a file
                ' path.
                Dim res As Boolean = zip.OpenFromMemory(zipdata)
                If res Then
                    Dim xzip As Chilkat.ZipEntry = zip.GetEntryByIndex(0)
                    If encname = "" Then
                        Dim cc As String = "utf-8", kodolas As Encoding
                        zipcontent = xzip.InflateToString3(cc)
                        Try
                            cc = zipcontent.Substring(zipcontent.IndexOf("encoding=", StringComparison.OrdinalIgnoreCase), zipcontent.IndexOf(">") - zipcontent.IndexOf("encoding=", StringComparison.OrdinalIgnoreCase))
                            cc = cc.Substring(cc.IndexOf("""") + 1, cc.LastIndexOf("""") - (cc.IndexOf("""") + 1))
                            Try
                                kodolas = Encoding.GetEncoding(cc)
                            Catch ex As Exception
                                cc = "utf-8"
                            End Try
                            encname = cc
                        Catch ex As Exception
                            encname = "utf-8"
                        End Try
                    End If
                    zipcontent = xzip.InflateToString3(encname)
                Else
                    Return False
                End If
            End If

            zip.CloseZip()
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Splits a szamlak document into two halves. Each half whose zip fits maxfilesizein is written
    ''' as szamla&lt;darab&gt;.xml in SZAMLATEMP, and any half that is still too big is split again
    ''' recursively. darab is passed by reference, so parts are numbered consecutively and fpaths
    ''' receives their paths in order. Returns False, with a message in hiba, on failure.
    ''' </summary>
    Function XMLSplitter(ByVal origxml As XmlDocument, ByVal filesize As Long, ByRef fpaths As List(Of String), ByVal encname As String, ByRef darab As Integer) As Boolean
        Try


            Dim sorozat As Integer = 1
            Dim xmlnodes As XmlNodeList = origxml.SelectNodes("szamlak/szamla")
            Dim szamladb As Integer = xmlnodes.Count

            ' A single invoice cannot be split any further, so if it is still too large the
            ' recursion stops with an error.
            If szamladb = 1 And filesize > maxfilesizein Then Throw New Exception("Az XML nem darabolható, és mérete túl nagy")

            Dim outdoc As New XmlDocument
            ' Both halves get the caller's encoding in their declaration and an empty NO
            ' attribute, which is filled in after copying.
            outdoc.LoadXml("<?xml version=""1.0"" encoding=""" & encname & """?><szamlak NO=""""></szamlak>")
            Dim xmlcsatolm As XmlElement = outdoc.CreateElement("csatoltfileok")
            Dim outdoc2 As New XmlDocument
            outdoc2.LoadXml("<?xml version=""1.0"" encoding=""" & encname & """?><szamlak NO=""""></szamlak>")
            Dim xmlcsatolm2 As XmlElement = outdoc2.CreateElement("csatoltfileok")

            For Each szamlasor As XmlNode In xmlnodes
                ' sorozat is 1-based and compared with a floating-point division. For 5 invoices,
                ' positions 1 and 2 (at most 2.5) go to the first half and 3 to 5 go to the
                ' second.
                If sorozat <= szamladb / 2 Then
                    If Not szamlaosszerak(outdoc, szamlasor) Then Throw New Exception("")

                    ' Attachments referenced by a szamla's csatoltfile text, as
                    ' semicolon-separated IDs, are copied into the same half's csatoltfileok, so
                    ' each part carries the files its own invoices need. An ID with no matching
                    ' file aborts the split.
                    If Not szamlasor.SelectSingleNode("csatoltfile") Is Nothing Then
                        If Not Trim(szamlasor.SelectSingleNode("csatoltfile").InnerText) = "" Then
                            For Each strsz As String In Trim(szamlasor.SelectSingleNode("csatoltfile").InnerText).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                                Dim csatoltxml As XmlNode = origxml.SelectSingleNode("szamlak/csatoltfileok/file [@ID='" & strsz & "']")
                                If Not csatoltxml Is Nothing Then
                                    Dim xmlimp As XmlNode = outdoc.ImportNode(csatoltxml, True)
                                    xmlcsatolm.AppendChild(xmlimp)
                                Else
                                    Throw New Exception("Nincs " & strsz & " azonosítójú csatolmány a file-ban!")
                                End If
                            Next
                        End If
                    End If
                Else
                    If Not szamlaosszerak(outdoc2, szamlasor) Then Throw New Exception("")

                    If Not szamlasor.SelectSingleNode("csatoltfile") Is Nothing Then
                        If Not Trim(szamlasor.SelectSingleNode("csatoltfile").InnerText) = "" Then
                            For Each strsz As String In Trim(szamlasor.SelectSingleNode("csatoltfile").InnerText).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                                Dim csatoltxml As XmlNode = origxml.SelectSingleNode("szamlak/csatoltfileok/file [@ID='" & strsz & "']")
                                If Not csatoltxml Is Nothing Then
                                    Dim xmlimp As XmlNode = outdoc2.ImportNode(csatoltxml, True)
                                    xmlcsatolm2.AppendChild(xmlimp)
                                Else
                                    Throw New Exception("Nincs " & strsz & " azonosítójú csatolmány a file-ban!")
                                End If
                            Next
                        End If
                    End If
                End If
                sorozat += 1
            Next
            ' NO is set to the number of szamla elements in each half, and the two counts must add
            ' up to the original count.
            outdoc.SelectSingleNode("szamlak").Attributes("NO").Value = outdoc.SelectNodes("szamlak/szamla").Count.ToString
            outdoc2.SelectSingleNode("szamlak").Attributes("NO").Value = outdoc2.SelectNodes("szamlak/szamla").Count.ToString
            Dim numdb As Integer = outdoc.SelectNodes("szamlak/szamla").Count + outdoc2.SelectNodes("szamlak/szamla").Count
            If Not numdb = szamladb Then Throw New Exception("Az új állományokba másolt számlák darabszáma (" & numdb.ToString & "), és az eredeti állományba lévő (" & szamladb.ToString & ")nem egyezik")

            ' A csatoltfileok element is added to a half only when it received at least one file.
            If xmlcsatolm.SelectNodes("file").Count > 0 Then outdoc.SelectSingleNode("szamlak").AppendChild(xmlcsatolm)
            If xmlcsatolm2.SelectNodes("file").Count > 0 Then outdoc2.SelectSingleNode("szamlak").AppendChild(xmlcsatolm2)
            ' darabok sorban kigyártása
            Dim tempdir As String = System.IO.Path.GetDirectoryName(System.AppDomain.CurrentDomain.BaseDirectory) & "\SZAMLATEMP"
            Dim output As String = "", size As Long = 0

            ' Leftover temp and szamla files for the two part numbers about to be used are removed
            ' first. The folder is the same SZAMLATEMP main_Load uses, because GetDirectoryName
            ' drops the base directory's trailing separator before \SZAMLATEMP is added.
            If System.IO.File.Exists(tempdir & "\temp" & darab.ToString & ".zip") Then System.IO.File.Delete(tempdir & "\temp" & darab.ToString & ".zip")
            If System.IO.File.Exists(tempdir & "\szamla" & darab.ToString & ".xml") Then System.IO.File.Delete(tempdir & "\szamla" & darab.ToString & ".xml")
            If System.IO.File.Exists(tempdir & "\temp" & Convert.ToString(darab + 1) & ".zip") Then System.IO.File.Delete(tempdir & "\temp" & Convert.ToString(darab + 1) & ".zip")
            If System.IO.File.Exists(tempdir & "\szamla" & Convert.ToString(darab + 1) & ".xml") Then System.IO.File.Delete(tempdir & "\szamla" & Convert.ToString(darab + 1) & ".xml")
            ' The half is zipped only to measure its size. A half that fits is saved as plain XML,
            ' and the measuring zip is deleted.
            output = BeZip(outdoc.OuterXml, tempdir, "temp" & darab.ToString, encname, 0)
            If Not output = "OK" Then Throw New Exception(output)
            size = FileLen(tempdir & "\temp" & darab.ToString & ".zip")
            If size <= maxfilesizein Then

                outdoc.Save(tempdir & "\szamla" & darab.ToString & ".xml") : fpaths.Add(tempdir & "\szamla" & darab.ToString & ".xml")
                Try
                    System.IO.File.Delete(tempdir & "\temp" & Convert.ToString(darab) & ".zip")
                Catch ex As Exception

                End Try


                darab += 1
            Else
                ' A first half that is too big is split again with the same darab, so its parts
                ' take the next numbers before the second half is numbered. For example, with 5
                ' invoices and darab 1, if half one fits it becomes szamla1.xml and half two is
                ' then measured as temp2.zip.
                If Not XMLSplitter(outdoc, size, fpaths, encname, darab) Then Throw New Exception("") ' Beleírja a fájlokat, szükség esetén bontatja
            End If
            output = BeZip(outdoc2.OuterXml, tempdir, "temp" & Convert.ToString(darab), encname, 0)
            If Not output = "OK" Then Throw New Exception(output)
            size = FileLen(tempdir & "\temp" & Convert.ToString(darab) & ".zip")
            If size <= maxfilesizein Then
                outdoc2.Save(tempdir & "\szamla" & Convert.ToString(darab) & ".xml") : fpaths.Add(tempdir & "\szamla" & Convert.ToString(darab) & ".xml")
                Try
                    System.IO.File.Delete(tempdir & "\temp" & Convert.ToString(darab) & ".zip")
                Catch ex As Exception

                End Try

                darab += 1
            Else

                If Not XMLSplitter(outdoc2, size, fpaths, encname, darab) Then Throw New Exception("") ' Beleírja a fájlokat, szükség esetén bontatja
            End If
            Return True
        Catch ex As Exception
            ' A failing inner call has already recorded its own message and the outer level throws
            ' an empty one, so only non-empty messages are added here.
            If Not ex.Message = "" Then hiba.Add(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deep-imports the node into newxml and appends it under the root element. An exception is
    ''' recorded in hiba and reported as False.
    ''' </summary>
    Private Function szamlaosszerak(ByRef newxml As XmlDocument, ByVal szamla As XmlNode) As Boolean
        Try
            Dim xmlsz As XmlElement
            Dim ostemp As XmlNode
            xmlsz = newxml.DocumentElement
            ostemp = newxml.ImportNode(szamla, True)
            xmlsz.AppendChild(ostemp)
            Return True
        Catch ex As Exception
            hiba.Add(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cuts a kiegyenlites document into the files kiegy1.xml, kiegy2.xml… in outdir, each with at
    ''' most maxdarab tetel, and adds their paths to fpaths. Returns "OK" or the exception message.
    ''' </summary>
    Function kiegysplitter(ByRef inxml As XmlDocument, ByVal maxdarab As Integer, ByVal encname As String, ByVal adoszam As String, ByVal outdir As String, ByRef fpaths As List(Of String)) As String
        Try
            Dim sorozat As Integer = 1, scount As Integer = 0, ki As String = outdir & "\kiegy", fajlsorsz As Integer = 1, darab As Integer = 0
            Dim xmlnodes As XmlNodeList = inxml.SelectNodes("kiegyenlites/tetel")
            ' darabok sorban kigyártása
            Dim outdoc As New XmlDocument


            For Each tetel As XmlNode In xmlnodes
                ' A new part starts at every multiple of maxdarab, after the finished part has
                ' been saved. For example, 2500 items with maxdarab 1000 give parts of 1000, 1000
                ' and 500, the last one saved after the loop.
                If scount Mod maxdarab = 0 Then
                    If scount > 0 Then
                        outdoc.SelectSingleNode("kiegyenlites").Attributes("NO").Value = darab.ToString
                        outdoc.Save(ki & fajlsorsz.ToString & ".xml")
                        fpaths.Add(ki & fajlsorsz.ToString & ".xml")
                        fajlsorsz += 1
                    End If
                    darab = 0
                    ' Each part gets the given encoding in its declaration, an adoszam child, and
                    ' a NO attribute that is set when the part is closed.
                    outdoc.LoadXml("<?xml version=""1.0"" encoding=""" & encname & """?><kiegyenlites NO=""""><adoszam>" & adoszam & "</adoszam></kiegyenlites>")
                End If

                darab += 1
                ' Items are rebuilt rather than imported. Each new tetel gets an ID numbered from
                ' 1 within its part plus the original's inner XML, so the original's own
                ' attributes are not carried over.
                Dim xmlsz As XmlElement = outdoc.CreateElement("tetel")
                Dim xmlatrib As XmlAttribute = outdoc.CreateAttribute("ID")
                xmlatrib.Value = darab.ToString
                xmlsz.Attributes.Append(xmlatrib)
                xmlsz.InnerXml = tetel.InnerXml
                outdoc.SelectSingleNode("kiegyenlites").AppendChild(xmlsz)

                scount += 1

            Next
            ' With no tetel elements, nothing was ever loaded into outdoc, so this lookup fails
            ' and the exception message is returned instead of "OK".
            outdoc.SelectSingleNode("kiegyenlites").Attributes("NO").Value = darab.ToString
            outdoc.Save(ki & fajlsorsz.ToString & ".xml")
            fpaths.Add(ki & fajlsorsz.ToString & ".xml")


        Catch ex As Exception
            Return ex.Message
        End Try

        Return "OK"
    End Function

#End Region

#Region "Service call"

    ''' <summary>
    ''' Calls XMLRequest on the xmlservice proxy at XMLServUrl, with the timeout and proxy settings,
    ''' and returns the reply. An exception is recorded in hiba and its message is returned as the
    ''' reply, so callers receive text that does not start with OK|.
    ''' </summary>
    Private Function xmlservicecall(ByVal xmldata As String, ByVal xmltype As String, ByVal adoszam As String, ByVal email As String, ByVal azonosito As String) As String

        Dim retstr As String = ""

        Try

            Dim wm As New xmlservice.Service1
            wm.Timeout = srvtimeout
            ' The certificate check callback is set process-wide for this call and removed in
            ' Finally once the request is over.
            ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate)

            If kellproxy Then
                Dim ProxyObject As WebProxy = New WebProxy(proxyip, proxyport)
                System.Net.ServicePointManager.Expect100Continue = False
                Dim ProxyCred As New System.Net.NetworkCredential
                ProxyCred.Domain = proxydomain
                If Not proxyuser = "" And Not proxypassw = "" Then
                    ProxyCred.UserName = proxyuser
                    ProxyCred.Password = proxypassw
                    ProxyObject.Credentials = ProxyCred
                Else
                    ProxyObject.Credentials = System.Net.CredentialCache.DefaultCredentials
                End If
                wm.Proxy = ProxyObject
            End If

            wm.Url = XMLServUrl

            If Not wm.Url.IndexOf("https") = -1 Then
                log.Add(Now.ToString("HH:mm:ss") & " - SERVICE : HTTPS hívás.....")
            Else
                log.Add(Now.ToString("HH:mm:ss") & " - SERVICE : HTTP hívás.....")
            End If

            retstr = wm.XMLRequest(xmldata, xmltype, adoszam, email, azonosito)

        Catch ex As Exception
            hiba.Add(ex.Message)
            retstr = ex.Message
        Finally
            ServicePointManager.ServerCertificateValidationCallback = Nothing
        End Try

        Return retstr
    End Function

    ''' <summary>
    ''' Accepts a server certificate only when the SSL policy reports no errors.
    ''' </summary>
    Private Shared Function ValidateServerCertificate(ByVal se As Object, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslerror As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslerror = System.Net.Security.SslPolicyErrors.None
    End Function


#End Region

    ''' <summary>
    ''' Requests the partner list with a PART-OUT call that carries no data and checks that the
    ''' reply parses as XML. It keeps any previous PARTNEREK/partner.xml under a timestamped name
    ''' and then saves the new list. Failures are recorded in partnerhiba and give False.
    ''' </summary>
    Private Function partner_sync(ByVal adoszam As String, ByVal azonosito As String) As Boolean
        Try
            Dim myresult As String = ""
            myresult = xmlservicecall("", "PART-OUT", adoszam, adminemail, azonosito)
            ' A reply containing ERROR| anywhere counts as a service failure. An exception inside
            ' xmlservicecall is recorded in hiba rather than here, and its returned message then
            ' meets the checks below.
            If myresult.Contains("ERROR|") Then
                partnerhiba.Add(Now.ToString("HH:mm:ss") & " - " & myresult)
                Return False
            End If

            log.Add(Now.ToString("HH:mm:ss") & " - partner.xml mentése")
            Dim partnerxml As New XmlDocument
            Try
                partnerxml.LoadXml(myresult)
            Catch ex As Exception
                partnerhiba.Add(Now.ToString("HH:mm:ss") & " - hiba a partner xml ellenőrzésekor!")
                partnerhiba.Add(Now.ToString("HH:mm:ss") & " - " & ex.Message)
                Return False
            End Try
            If Not FileIO.FileSystem.DirectoryExists(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK/") Then
                FileIO.FileSystem.CreateDirectory(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK/")
            End If
            Dim newname As String = ""

            If FileIO.FileSystem.FileExists(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK/partner.xml") Then
                log.Add(Now.ToString("HH:mm:ss") & " - korábbi partner.xml átnevezése")
                ' RenameFile takes only the new file name, so the old list stays in PARTNEREK as
                ' partner<yyMMdd-HHmmss-FF>.xml.
                newname = "partner" & Now.ToString("yyMMdd-HHmmss-FF") & ".xml"
                Try
                    FileIO.FileSystem.RenameFile(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK/partner.xml", newname)
                Catch ex As Exception
                    partnerhiba.Add(Now.ToString("HH:mm:ss") & " - hiba a korábbi partner xml átnevezésekor!")
                    partnerhiba.Add(Now.ToString("HH:mm:ss") & " - " & ex.Message)
                    Return False
                End Try
            End If
            Try
                ' Saving happens only after a successful rename, so an existing partner.xml is
                ' never overwritten without a copy being kept.
                partnerxml.Save(System.AppDomain.CurrentDomain.BaseDirectory & "PARTNEREK/partner.xml")
            Catch ex As Exception
                partnerhiba.Add(Now.ToString("HH:mm:ss") & " - hiba a partner.xml mentésekor!")
                partnerhiba.Add(Now.ToString("HH:mm:ss") & " - " & ex.Message)
                Return False
            End Try
            Return True

        Catch ex As Exception
            partnerhiba.Add("Hiba a regisztrált partnerek lekérdezése közben!")
            partnerhiba.Add(ex.Message)
            Return False
        End Try
    End Function

End Class
