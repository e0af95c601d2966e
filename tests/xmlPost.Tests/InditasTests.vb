Public Class InditasTests

    <Fact>
    Sub HianyzoParameterLogbaEsHibatxtbe()
        Dim dir As String = Telepit()
        XmlPost(dir, "a", "b")
        Assert.Contains("Hiányzó paraméter!", Hibatxt(dir))
        Assert.Contains("hívás: " & Path.Combine(dir, "xmlPost.exe") & " a b", Naplo(dir))
    End Sub

End Class
