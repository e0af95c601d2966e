''' <summary>
''' Stores a Service1 web service client set to the URL given to the constructor, along with the
''' program id and version string; the constructor discards any exception raised while setting these
''' up.
''' </summary>
Public Class CVerControll
    Dim _vcsz As Service1
    Dim _progver As String
    Dim _progid As Integer

    Sub New(wsurl As String, progid As Integer, progver As String)
        Try
            _vcsz = New Service1
            _vcsz.Url = wsurl
            _progid = progid
            _progver = progver
        Catch ex As Exception

        End Try
    End Sub

    Private Function szcall() As String
        Try

        Catch ex As Exception

        End Try
        Return Nothing
    End Function
End Class
