''' <summary>
''' Runs XmlPost on fresh Telepit folders with two and then three arguments, and expects the
''' missing-parameter message both times, with the first run's log echoing the full call line.
''' </summary>
Public Class InditasTests

    <Fact>
    Sub HianyzoParameterLogbaEsHibatxtbe()
        Dim dir As String = Telepit()
        XmlPost(dir, "a", "b")
        Assert.Contains("Hiányzó paraméter!", Hibatxt(dir))
        Assert.Contains("hívás: " & Path.Combine(dir, "xmlPost.exe") & " a b", Naplo(dir))

        dir = Telepit()
        XmlPost(dir, "PART-OUT", "http://127.0.0.1:1/", "12345678")
        Assert.Contains("Hiányzó paraméter!", Hibatxt(dir))
    End Sub

End Class
