' Sends document content to server-side jobs and turns each reply back into a document content
' object. Both overrides serialize the argument with ToXmlString into a request parameter. They
' run a Job through the web service Provider, obtained by casting the inherited provider. They
' then return Nothing when the response reports ServerReturnedNull, or rebuild the result from the
' response XML.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentContent
        Inherits Fundamentals.Model.Providers.DocumentContent

#Region " Constructor "

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Casts the inherited Provider property to the web service Provider type; CType
                ' raises InvalidCastException if this object was built with any other provider
                ' kind.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function GetPackageContent(ByVal documentContent As Fundamentals.Model.DocumentContent) As Fundamentals.Model.DocumentContent
            Dim request As New Provider.Request
            request.Parameters.Add("documentContent", documentContent.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentContentPackageContent, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXml receives the inherited Provider along with the response XML element, so
                ' the returned object is a new instance, not the argument that was sent.
                Return Fundamentals.Model.DocumentContent.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function UploadPackageContent(documentContent As Fundamentals.Model.DocumentContent) As Fundamentals.Model.DocumentContent
            Dim request As New Provider.Request
            request.Parameters.Add("documentContent", documentContent.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.UploadDocumentContentPackageContent, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Fundamentals.Model.DocumentContent.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

    End Class

End Namespace
