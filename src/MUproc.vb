Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Xml
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography
Module MUproc
    ''' <summary>
    ''' Returns "OK" on success, otherwise an error message. base64string is assigned only on
    ''' success, so callers must check the return value before using it.
    ''' </summary>
    Public Function FileToBase64(ByVal fpath As String, ByRef base64string As String) As String
        Dim fs As FileStream
        Dim byteArray() As Byte
        Dim length As Long

        Try
            ' A missing file returns a message and leaves base64string unchanged.
            If FileIO.FileSystem.FileExists(fpath) Then
                Try
                    fs = New FileStream(fpath, FileMode.Open, FileAccess.Read)
                    ' The bound is the last index, so the array holds exactly fs.Length bytes. An
                    ' empty file gives a zero-length array and an empty Base64 string.
                    ReDim byteArray(fs.Length - 1)
                    length = fs.Read(byteArray, 0, fs.Length) 'Ebben az esetben nyugodtan lehet 32 bites intből az array hossza
                    fs.Close()
                Catch ex As Exception
                    If Not fs Is Nothing Then fs.Close()
                    Return "Hiba a" & fpath & " file megnyitásakor: " & ex.Message
                End Try
                Try
                    base64string = Convert.ToBase64String(byteArray, 0, byteArray.Length)
                Catch exa As ArgumentNullException
                    Return "Az base64-re kódolandó adat üres!"
                End Try
            Else
                Return fpath & " nem elérhető!"
            End If
        Catch ex As Exception
            Return "Hiba " & fpath & " file BASE64-re kódolása közben! " & ex.Message
        End Try
        Return "OK"
    End Function

    ''' <summary>
    ''' Returns "OK" or Chilkat's LastErrorText. The archive always holds a single entry named
    ''' szamla.xml, whatever zipnev is.
    ''' </summary>
    Public Function BeZip(ByVal adat As String, ByVal outdir As String, ByVal zipnev As String, ByVal encname As String, Optional ByVal maxsize As Long = 0) As String
        Dim zip As New Chilkat.Zip
        Const zipFileName As String = "szamla.xml"

        Dim ret As Boolean
        Try
            ' Any string argument automatically begins the 30-day trial.
            zip.UnlockComponent("CHILKAT_ZIP_UNLOCK_CODE")
            ' Any extension on zipnev is dropped so the name ends in ".zip" only once: "inv01.xml"
            ' with outdir "C:\out" gives "C:\out\inv01.zip".
            ret = System.IO.Path.GetExtension(zipnev) <> ""
            If ret Then
                zipnev = System.IO.Path.GetFileNameWithoutExtension(zipnev)
            End If

            ' adat is stored as bytes in the encoding named by encname, not as the string's
            ' UTF-16.
            Dim zent As Chilkat.ZipEntry = zip.AppendString2(zipFileName, adat, encname)
            If (zent Is Nothing) Then
                Return zip.LastErrorText
            End If
            zip.FileName = outdir & "\" & zipnev & ".zip"

            ' write it to disk.
            ret = zip.WriteZipAndClose()
            If (ret = False) Then
                Return zip.LastErrorText
            End If
        Catch ex As Exception
            Return zip.LastErrorText
        Finally
            zip.Dispose()
        End Try

        Return "OK"
    End Function
    'replaces XML specific characters in string with pre-defined text.
    'If mode = "SZAMLA-REP", replaces û, Û, õ and Õ characters with ű, Ű, ő and Ő.
    Public Function XMLCharReplace(ByVal Mode As String, ByVal XMLData As String) As String
        'the array containing character pairs. Whanting to add more, edit this array!
        Dim replList() As String = {"&=&amp;", "<=&lt;", ">=&gt;", Chr(34) & "=&quot;", "'=&apos;"}
        Dim errorInDocument As Boolean = False
        Dim prevErrLine As Long
        Dim prevErrChar As Long
        Dim ReadXml As New XmlDocument, xs As System.Xml.XmlException

        prevErrLine = 0
        prevErrChar = 0

        ' Each pass parses the text and, on failure, escapes one character at the reported error
        ' position, then parses again. The loop ends when parsing succeeds, when the error
        ' position repeats, or on any other exception. In the last two cases the text comes back
        ' still malformed, with no signal to the caller.
        Do
            If Mode = "SZAMLA-REP" Then
                XMLData = Replace(XMLData, "û", "ű")
                XMLData = Replace(XMLData, "Û", "Ű")
                XMLData = Replace(XMLData, "õ", "ő")
                XMLData = Replace(XMLData, "Õ", "Ő")
            End If
            ' This replacement runs in every mode, not only SZAMLA-REP.
            XMLData = Replace(XMLData, "&#x5;", "ő") 'CBE-ből piki

            Dim sR As New System.IO.StringReader(XMLData)  ' A string átalakítása TextReaderré
            Dim sW As New StringWriter

            Try
                Try

                    ReadXml.LoadXml(XMLData)
                    errorInDocument = False
                Catch xmlEx As XmlException
                    errorInDocument = True

                    'Set XmlException properties So you can use them in your code.
                    xs = xmlEx

                    'Check if calculated error line is the same as before. If yes, set return to false and exit loop.
                    If prevErrLine = xs.LineNumber And prevErrChar = xs.LinePosition Then
                        ' A repeated position means the last pass repaired nothing, so stop rather
                        ' than loop forever.
                        errorInDocument = False
                        Exit Do
                    Else
                        'If not, assign new line and character position number to previous line variables.
                        prevErrLine = xs.LineNumber
                        prevErrChar = xs.LinePosition


                        Dim line As String = ""
                        ' LineNumber is 1-based, so the lines before the faulty one are copied
                        ' unchanged.
                        Dim rline As Long = 0
                        'Loop through string reader row by row and write into string writer until reach error line
                        While rline < prevErrLine - 1
                            line = sR.ReadLine
                            sW.WriteLine(line)
                            rline = rline + 1
                        End While

                        line = sR.ReadLine

                        'Loop through the defined character pairs to see if any of them is the faulty text.
                        For Each rRepl In replList


                            Dim RplCharFrom As String = rRepl.Split("=").First
                            Dim RplCharTo As String = rRepl.Split("=").Last

                            'Calculate last char position
                            Dim RplCharLen As Integer = RplCharTo.Length
                            Dim ferror As Boolean = False
                            ' ferror stays False only when the entity text already sits at that
                            ' position, so an "&" that starts "&amp;" is not escaped again.
                            If line.Length - prevErrChar - 2 < RplCharLen Then
                                RplCharLen = line.Length - prevErrChar - 2
                                ferror = True
                            Else
                                If line.Substring(prevErrChar - 2, RplCharLen) <> RplCharTo Then ferror = True
                            End If
                            ' The faulty character is taken to be the one just before the 1-based
                            ' LinePosition, that is index prevErrChar - 2.
                            If line.Chars(prevErrChar - 2) = RplCharFrom And ferror Then
                                'if yes, get left and right part in two different string
                                Dim leftpart As String = line.Substring(0, (prevErrChar - 2))
                                ' Example: line "a&b" with prevErrChar 3 gives leftpart "a", skips
                                ' index 1, rightpart "b", and the line becomes "a&amp;b".
                                Dim rightpart As String = line.Substring(prevErrChar - 1, line.Count - prevErrChar + 1)

                                'Put the three parts back together by replacing the faulty character pair with pre-defined pair
                                line = leftpart & RplCharTo & rightpart
                            End If
                        Next


                        'Finally write the whole row into the string writer
                        sW.WriteLine(line)

                        'Read out the rest of the file from the string reader and add it to the string writer
                        line = sR.ReadToEnd
                        ' WriteLine rewrites line breaks with the writer's newline and adds one at
                        ' the end on every repair pass.
                        sW.WriteLine(line)

                        'Handle the return string and do final close operations.
                        XMLData = sW.ToString
                        sR.Close()
                        sW.Close()
                    End If
                End Try
            Catch ex As Exception
                ' Other failures, such as an error at position 1 making the index negative, end
                ' the loop and return the text as repaired so far.
                errorInDocument = False
            End Try
        Loop Until errorInDocument = False

        Return XMLData
    End Function


    Public Function StringToUtf8(ByVal data As String, ByVal encname As String) As String
        Dim b As Byte()
        Dim c As Byte()
        ' The comparison is case-sensitive, so "UTF-8" still goes through the conversion. An
        ' unknown encoding name falls back to UTF-8.
        If encname <> "utf-8" Then
            Dim endecOrig As System.Text.Encoding = Nothing
            Try
                endecOrig = System.Text.Encoding.GetEncoding(encname)
            Catch ex As Exception
                endecOrig = System.Text.Encoding.UTF8
            End Try
            If endecOrig Is Nothing Then
                endecOrig = System.Text.Encoding.UTF8
            End If
            ' The result is still a .NET string. The round trip only replaces or approximates
            ' characters that encname cannot represent, using that encoding's fallback.
            b = endecOrig.GetBytes(data)
            c = System.Text.Encoding.Convert(endecOrig, System.Text.Encoding.UTF8, b)
            data = System.Text.Encoding.UTF8.GetString(c)
        End If
        Return data
    End Function

End Module
