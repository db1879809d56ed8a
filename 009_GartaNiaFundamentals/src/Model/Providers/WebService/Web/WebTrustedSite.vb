' Ties trusted-site handling for the web model to the web-service provider, but no operation
' reaches the service. Each override raises NotImplementedException naming the operation, so
' callers going through this provider get that exception instead of a result.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebTrustedSite
        Inherits Providers.Web.WebTrustedSite

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
            ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as the web-service type; none of the methods below call
        ''' it.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function Save(WebTrustedSite As Fundamentals.Model.Web.WebTrustedSite) As Integer
            ' Raises NotImplementedException with the text "Save" on every call; no request is
            ' sent.
            Throw New NotImplementedException("Save")
        End Function

        Public Overrides Sub Delete(WebTrustedSiteId As Integer)
            Throw New NotImplementedException("Delete")
        End Sub

        Public Overrides Function LoadById(WebTrustedSiteId As Integer) As Model.Web.WebTrustedSite
            Throw New NotImplementedException("LoadById")
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebTrustedSite)
            Throw New NotImplementedException("LoadAll")
        End Function

        ''' <summary>
        ''' Like the other members, raises NotImplementedException, here with the text "CheckUrl",
        ''' before anything is sent.
        ''' </summary>
        Public Overrides Function CheckUrl(Id As Integer, url As String) As Boolean
            Throw New NotImplementedException("CheckUrl")
        End Function
    End Class

End Namespace
