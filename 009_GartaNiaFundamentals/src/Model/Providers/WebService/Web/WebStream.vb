' Carries web-stream operations to a remote service through the web-service provider. Each method
' wraps its arguments in a Provider.Request and runs the Job for that operation. Loads turn the
' XML reply into one stream or a list, or into Nothing on a server null. Save parses the reply as
' an Integer id, and delete and update ignore the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebStream
        Inherits Providers.Web.WebStream

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider) ' Can't use WebServiceProvider as this code will not compile
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as the web-service type so the methods can call Execute.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadById(webStreamId As Integer) As Model.Web.WebStream
            Dim request As New Provider.Request
            request.Parameters.Add("webStreamId", webStreamId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebStreamLoad, request)
            ' A null reply is handed back as Nothing.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The XML element is rebuilt into a stream bound to this provider.
                Dim WebStream As Model.Web.WebStream = Model.Web.WebStream.FromXml(Provider, response.ToXmlElement)
                Return WebStream
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebStream)
            Dim request As New Provider.Request
            ' The request carries no parameters; the Job alone selects the load-all operation.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebStreamLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' FromXmlString is given the provider's WebStream member and the raw reply text.
                Return GartaNiaObjectList(Of Model.Web.WebStream).FromXmlString(Provider.WebStream, response.ToString)
            End If
        End Function

        Public Overrides Sub Delete(webStreamId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("webStreamId", webStreamId)
            WebServiceProvider.Execute(Job.WebStreamDelete, request)
        End Sub

        ''' <summary>
        ''' Sends only the folder id and discards the reply; nothing is done locally beyond the
        ''' call.
        ''' </summary>
        Public Overrides Sub UpdateByFileFolderId(fileFolderId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("fileFolderId", fileFolderId)
            WebServiceProvider.Execute(Job.WebStreamUpdateByFileFolderId, request)
        End Sub
        Public Overrides Function Save(WebStream As Fundamentals.Model.Web.WebStream) As Integer

            Dim request As New Provider.Request
            ' The stream is sent as one XML string under the key "webStream".
            request.Parameters.Add("webStream", WebStream.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebStreamSave, request)
            ' The reply is parsed with CInt; "3" returns 3 and non-numeric text raises
            ' InvalidCastException.
            Return CInt(response.ToString)
        End Function
    End Class

End Namespace
