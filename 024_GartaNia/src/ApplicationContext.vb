''' <summary>
''' Holds process-wide settings in shared fields that stay Nothing until a Create method fills them.
''' Each Create call builds a new immutable context from one string and replaces the current one.
''' Only the two sealed subclasses can be built, and only through these shared methods or other code
''' in the same assembly, because their constructors are Friend.
''' </summary>
Public MustInherit Class ApplicationContext

    Protected Sub New()
    End Sub

    Public Shared CurrentWebServer As WebServiceApplicationContext

    Public Shared CurrentCustomWebServer As WebServiceApplicationContext

    Public Shared CurrentDatabase As DatabaseApplicationContext

    Public Shared Sub CreateWebServerApplicationContext(url As String, customWebServiceUrl As String)
        CurrentWebServer = New WebServiceApplicationContext(url)
        ' This also overwrites a custom URL set earlier by
        ' CreateCustomWebServerApplicationContext, so the call made last decides which URL is
        ' used.
        CurrentCustomWebServer = New WebServiceApplicationContext(customWebServiceUrl)
    End Sub

    Public Shared Sub CreateDatabaseApplicationContext(connectionString As String)
        CurrentDatabase = New DatabaseApplicationContext(connectionString)
    End Sub

    ''' <summary>
    ''' Replaces only the custom web service slot and leaves CurrentWebServer unchanged.
    ''' </summary>
    Public Shared Sub CreateCustomWebServerApplicationContext(customWebServiceUrl As String)
        CurrentCustomWebServer = New WebServiceApplicationContext(customWebServiceUrl)
    End Sub

End Class

Public NotInheritable Class WebServiceApplicationContext
    Inherits ApplicationContext

    Private _Url As String

    Friend Sub New(url As String)
        _Url = url
    End Sub

    Public ReadOnly Property Url As String
        Get
            Return _Url
        End Get
    End Property

End Class

Public NotInheritable Class DatabaseApplicationContext
    Inherits ApplicationContext

    Private _ConnectionString As String

    Friend Sub New(connectionString As String)
        _ConnectionString = connectionString
    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
    End Property

End Class
