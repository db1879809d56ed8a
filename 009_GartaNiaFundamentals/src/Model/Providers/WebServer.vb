' Declares the abstract provider for web server records: loading by id or customer, saving,
' deleting, and a name check.
Namespace Model.Providers
Public MustInherit Class WebServer
    Inherits ProviderBase(Of Model.LicenseManager.WebServer)

    Public MustOverride Function LoadById(ByVal webServerId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.WebServer
    Public MustOverride Function LoadByCustomerId(ByVal customerId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.WebServer)
    Public MustOverride Function Save(ByVal webServer As GartaNia.Fundamentals.Model.LicenseManager.WebServer) As Integer
    Public MustOverride Sub Delete(ByVal webServerId As Integer)
    ''' <summary>
    ''' The server id is passed along with the name; the implementation decides what the Boolean
    ''' result means.
    ''' </summary>
    Public MustOverride Function CheckName(ByVal webServerId As Integer, ByVal webServerName As String) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
