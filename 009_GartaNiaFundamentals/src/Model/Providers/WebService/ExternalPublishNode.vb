' Browses and creates folders on an external publishing site by forwarding each request to the
' server through the web-service Provider. Each call sends the site serialized with ToXmlString,
' plus a parent node or a name where needed. The response XML element is parsed into one node or a
' node list. No method here checks ServerReturnedNull, so each response that is read goes straight
' to FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports ExplorerFramework
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports GartaNia.Fundamentals.Model.Providers.ExternalPublish

Namespace Model.Providers.Webservice
    ''' <summary>
    ''' Keeps no fields of its own; WebServiceProvider is public here, so code outside the class can
    ''' reach Execute through it.
    ''' </summary>
    Public Class ExternalPublishNode
        Inherits Model.Providers.ExternalPublish.ExternalPublishNode

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' CType throws InvalidCastException if the base class holds a provider that is not
                ' the web-service Provider.
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Both the site and the parent node are serialized to XML. The children come back as a
        ''' list built from the response element, with the provider's ExternalPublishNode member
        ''' passed to the factory.
        ''' </summary>
        Public Overrides Function GetChildFolderList(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, parentNode As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            Dim request As New Provider.Request
            request.Parameters.Add("externalPublishSite", externalPublishSite.ToXmlString)
            request.Parameters.Add("parentNode", parentNode.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishNode_GetChildFolderList, request)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode).FromXml(Provider.ExternalPublishNode, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Returns a single node rebuilt from the response element, with the provider attached.
        ''' </summary>
        Public Overrides Function GetRootFolder(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite) As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode
            Dim request As New Provider.Request
            request.Parameters.Add("externalPublishSite", externalPublishSite.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishNode_GetRootFolder, request)
            Return GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode.FromXml(Provider, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Sends only the site, without any parent node, and parses the response element into a
        ''' node list.
        ''' </summary>
        Public Overrides Function GetSharedRootFolderList(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            Dim request As New Provider.Request
            request.Parameters.Add("externalPublishSite", externalPublishSite.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishNode_GetSharedRootFolderList, request)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode).FromXml(Provider.ExternalPublishNode, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' The folder name is sent as given, and the matching is left to the server.
        ''' </summary>
        Public Overrides Function GetFolderListByName(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, folderName As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            Dim request As New Provider.Request
            request.Parameters.Add("externalPublishSite", externalPublishSite.ToXmlString)
            request.Parameters.Add("folderName", folderName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishNode_GetFolderListByName, request)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode).FromXml(Provider.ExternalPublishNode, response.ToXmlElement)
        End Function

        ''' <summary>
        ''' Sends the site, the parent node and the new name; no result of the creation is passed
        ''' back to the caller.
        ''' </summary>
        Public Overrides Sub CreateFolder(externalPublishSite As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, parentNode As GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode, nodeName As String)
            Dim request As New Provider.Request
            request.Parameters.Add("externalPublishSite", externalPublishSite.ToXmlString)
            request.Parameters.Add("parentNode", parentNode.ToXmlString)
            request.Parameters.Add("nodeName", nodeName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExternalPublishNode_CreateFolder, request)
        End Sub
    End Class
End Namespace
