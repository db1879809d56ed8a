Namespace Global.GartaNia.Helper

    ''' <summary>
    ''' URL helpers the service clients call when they build their base address.
    ''' </summary>
    Public Class Url

        ''' <summary>
        ''' The scheme, host and port of a URL, without path or query; for example
        ''' "http://localhost:49634/search/api" gives "http://localhost:49634" (a default port is not
        ''' written).
        ''' </summary>
        Public Shared Function GetHostAndPort(ByVal url As String) As String
            If String.IsNullOrEmpty(url) Then Throw New ArgumentNullException("url")
            Return New Uri(url).GetLeftPart(UriPartial.Authority)
        End Function

    End Class

End Namespace
