' Forwards the automatic file creation operations of the integration provider to a web service,
' one named Job per operation. Each call-through builds a Request of named parameters, runs it
' through WebServiceProvider.Execute, and converts the Response. XML replies become model objects
' through FromXml or FromXmlString, and plain text replies become Integer or Boolean through CInt
' or CBool. Model objects go to the server as their ToXmlString text. When ServerReturnedNull is
' set, the method stops and returns Nothing, which VB turns into 0 for Integer results and False
' for Boolean ones.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Integration

    Public Class AutomaticFileCreation
        Inherits Model.Providers.Integration.AutomaticFileCreation

#Region "Contructors"
        Public Sub New(ByVal provider As WebService.Provider)
            ' The provider goes to the base constructor; WebServiceProvider reads it back through
            ' the inherited Provider property.
            MyBase.New(CType(provider, WebService.Provider))
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                ' The constructor only accepts a WebService.Provider, so this cast matches what
                ' was passed in.
                Return CType(Provider, WebService.Provider)
            End Get
        End Property
#End Region

        Public Overrides Function LoadById(automaticFileCreationId As Integer) As Model.Integration.AutomaticFileCreation
            ' A new Request is built per call; the parameter names and the Job passed to Execute
            ' together pick what the server does.
            Dim Request As New Provider.Request
            Request.Parameters.Add("automaticFileCreationId", automaticFileCreationId)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationLoadById, Request)
            ' A null reply stops here, before ToXmlElement, so the caller gets Nothing instead of
            ' a parsed object.
            If Response.ServerReturnedNull Then Return Nothing
            ' The reply XML becomes a model object that is given the same Provider this class
            ' uses.
            Return Model.Integration.AutomaticFileCreation.FromXml(Provider, Response.ToXmlElement)
        End Function

        Public Overrides Function LoadByName(ByVal name As String) As Model.Integration.AutomaticFileCreation
            Dim Request As New Provider.Request
            Request.Parameters.Add("name", name)
            ' Same flow as LoadById, keyed by name instead of id.
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationLoadByName, Request)
            If Response.ServerReturnedNull Then Return Nothing
            Return Model.Integration.AutomaticFileCreation.FromXml(Provider, Response.ToXmlElement)
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Integration.AutomaticFileCreation)
            Dim Request As New Provider.Request
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationLoadAll, Request)
            If Response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Integration.AutomaticFileCreation)
            ' Unlike the single-item loaders, the list is parsed from the raw reply text
            ' (ToString), with Provider.AutomaticFileCreation handed to FromXmlString.
            Return GartaNiaObjectList(Of Model.Integration.AutomaticFileCreation).FromXmlString(Provider.AutomaticFileCreation, Response.ToString)
        End Function

        Public Overrides Function Save(automaticFileCreation As Model.Integration.AutomaticFileCreation) As Integer
            Dim Request As New Provider.Request
            ' The whole object travels as one XML string parameter.
            Request.Parameters.Add("automaticFileCreation", automaticFileCreation.ToXmlString)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationSave, Request)
            ' Nothing in an Integer function yields 0, so a null reply reads as 0 to the caller.
            If Response.ServerReturnedNull Then Return Nothing
            ' The reply text is converted with CInt, for example "42" gives 42; text that is not a
            ' number makes CInt throw InvalidCastException.
            Return CInt(Response.ToString)
        End Function

        Public Overrides Sub Delete(automaticFileCreationId As Integer)
            Dim Request As New Provider.Request
            Request.Parameters.Add("automaticFileCreationId", automaticFileCreationId)
            ' The reply is not read, so nothing about the outcome comes back to the caller.
            WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationDelete, Request)
        End Sub

        Public Overrides Function CheckName(automaticFileCreationId As Integer, name As String) As Boolean
            Dim Request As New Provider.Request
            ' Both the id and the name are sent, so the server receives which record the name
            ' belongs to.
            Request.Parameters.Add("automaticFileCreationId", automaticFileCreationId)
            Request.Parameters.Add("name", name)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationCheckName, Request)
            ' Nothing in a Boolean function yields False, so a null reply reads as False.
            If Response.ServerReturnedNull Then Return Nothing
            ' CBool parses the reply text, for example "True" gives True.
            Return CBool(Response.ToString)
        End Function

        Public Overrides Function InUse(automaticFileCreationId As Integer) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("automaticFileCreationId", automaticFileCreationId)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationInUse, Request)
            If Response.ServerReturnedNull Then Return Nothing
            Return CBool(Response.ToString)
        End Function

        Public Overrides Function FindOrCreateArchiveStructureHierarchy(automaticFileCreation As Model.Integration.AutomaticFileCreation) As Integer
            Dim Request As New Provider.Request
            ' The object is sent whole as XML and the server answers with an integer in text form,
            ' converted the same way as in Save.
            Request.Parameters.Add("automaticFileCreation", automaticFileCreation.ToXmlString)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.IntegrationAutomaticFileCreationFindOrCreateArchiveStructureHierarchy, Request)
            If Response.ServerReturnedNull Then Return Nothing
            Return CInt(Response.ToString)

        End Function

        Public Overrides Function FindOrCreateArchiveStructureHierarchy(nodeType As Enums.NodeType, recordId As Integer, listNodeNames As List(Of String)) As Integer
            Throw New NotImplementedException("Please use instead this function Overloads function with other arguments")
        End Function
    End Class

End Namespace
