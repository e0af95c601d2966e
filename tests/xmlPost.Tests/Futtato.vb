' Runs the built xmlPost.exe as a user does: from a fresh copy of its output folder, with mono,
' MONO_IOMAP=all and the display the test command gives (xvfb-run), against stand-ins started here.
Imports System.Diagnostics

' One program at a time on the display: parallel runs under Xvfb were seen to miss it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Futtato

    ' The test's own output path with tests/xmlPost.Tests swapped for src is xmlPost's output folder.
    ReadOnly Kimenet As String = AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "xmlPost.Tests"), "src")
    ReadOnly Ma As String = Now.ToString("yy-MM-dd")

    Function UjMappa() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "xmlpost-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' Starts a program and gives it back running; its standard output is read by the caller.
    Function Indit(exe As String, args As String, Optional dir As String = Nothing) As Process
        Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = If(dir, AppDomain.CurrentDomain.BaseDirectory)}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    Function Futtat(exe As String, args As String, dir As String) As String
        Using p As Process = Indit(exe, args, dir)
            Dim ki As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
            Dim hiba As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill() : Assert.True(False, exe & " " & args & " did not end (a dialog?)")
            Assert.True(p.ExitCode = 0, exe & " " & args & " ended with " & p.ExitCode & ": " & hiba.Result)
            Return ki.Result
        End Using
    End Function

    ' A fresh copy of xmlPost's output folder.
    Function Telepit() As String
        Dim d As String = UjMappa()
        Futtat("cp", "-a """ & Path.Combine(Kimenet, ".") & """ """ & d & """", d)
        Return d
    End Function

    ' Runs xmlPost.exe with the typed arguments in the copy; gives back what the viewer stand-in printed.
    Function XmlPost(dir As String, ParamArray args As String()) As String
        Return Futtat("mono", "xmlPost.exe " & String.Join(" ", args.Select(Function(a) """" & a & """")), dir)
    End Function

    Function Naplo(dir As String) As String
        Return String.Concat(Directory.GetFiles(Path.Combine(dir, "XMLPOSTLOG", Ma), "*.txt").OrderBy(Function(f) f).Select(AddressOf File.ReadAllText))
    End Function

    Function Hibatxt(dir As String) As String
        Dim f As String = Path.Combine(dir, "SZAMLATEMP", "hiba.txt")
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function

    ' The sorted names of a folder's files; none when the folder does not exist.
    Function Nevek(d As String) As String()
        Return If(Directory.Exists(d), Directory.GetFiles(d).Select(AddressOf Path.GetFileName).OrderBy(Function(f) f).ToArray(), {})
    End Function

    Function Mappa(dir As String, alt As String) As String()
        Return Nevek(Path.Combine(dir, "XMLPOSTLOG", Ma, alt))
    End Function

    Function Xml(f As String) As XmlDocument
        Dim x As New XmlDocument
        x.Load(f)
        Return x
    End Function

    Function SzabadPort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Function Fajl(dir As String, nev As String, tartalom As String, Optional kodolas As Text.Encoding = Nothing) As String
        Dim f As String = Path.Combine(dir, nev)
        File.WriteAllText(f, tartalom, If(kodolas, New Text.UTF8Encoding(False)))
        Return f
    End Function

    ' A zip with one entry, as a user's invoice package.
    Function ZipFajl(dir As String, nev As String, xml As String, Optional kodolas As Text.Encoding = Nothing) As String
        Dim f As String = Path.Combine(dir, nev)
        Using a As New Compression.ZipArchive(File.Create(f), Compression.ZipArchiveMode.Create), w As New StreamWriter(a.CreateEntry("szamla.xml").Open(), If(kodolas, New Text.UTF8Encoding(False)))
            w.Write(xml)
        End Using
        Return f
    End Function

End Module

' The invoice service stand-in, on a free port with its own data folder.
Friend Class Szolgaltatas
    Implements IDisposable

    Public ReadOnly Adat As String = UjMappa()
    Public ReadOnly Port As Integer = SzabadPort()
    Public ReadOnly Url As String = "http://127.0.0.1:" & Port & "/"
    Private ReadOnly p As Process = Indit("mono", "XmlServiceStub.exe " & Port & " """ & Adat & """")

    Sub New()
        p.StandardOutput.ReadLine()
    End Sub

    ' The documents it stored for a tax number under a function (or package mode), in arrival order.
    Function Kapott(adoszam As String, funkcio As String) As String()
        Dim d As String = Path.Combine(Adat, adoszam, funkcio)
        If Not Directory.Exists(d) Then Return {}
        Return Directory.GetFiles(d).OrderBy(Function(f) f.Length).ThenBy(Function(f) f).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        p.Kill()
        p.Dispose()
    End Sub

End Class
