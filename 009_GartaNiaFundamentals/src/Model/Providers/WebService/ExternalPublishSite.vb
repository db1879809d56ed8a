' Forwards each external-publish-site operation to the web-service provider rather than doing the
' work locally. Every method packs its arguments into a new Provider.Request under fixed parameter
' names, calls Execute with the matching Job value, and turns the response back into a site, a
' list of sites, an Integer or a Boolean. A single site is rebuilt from the response's XML element
' with ExternalPublishSite.FromXml, while lists are parsed from the response text with
' GartaNiaObjectList.FromXmlString. Integer and Boolean results come from Visual Basic's implicit
' conversion of the response text. Visual Basic namespace names ignore case, so Webservice here is
' the same namespace as WebService.
Namespace Model.Providers.Webservice
  Public Class ExternalPublishSite
    Inherits GartaNia.Fundamentals.Model.Providers.ExternalPublish.ExternalPublishSite

    Public Sub New(ByVal provider As Fundamentals.Model.Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Exposes the inherited Provider typed as the web-service provider so that Execute can be
    ''' called on it. The return relies on an implicit narrowing conversion, which throws
    ''' InvalidCastException at run time if Provider holds any other type.
    ''' </summary>
    Public Overloads ReadOnly Property WebServiceProvider() As Fundamentals.Model.Providers.WebService.Provider
      Get
        Return Provider
      End Get
    End Property

    Public Overrides Sub Delete(id As Integer)
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("id", id)
      WebServiceProvider.Execute(Job.ExternalPublish_Site_Delete, request)
    End Sub

    Public Overrides Function LoadAll(loadExtendedInfo As Boolean, ignorePermissions As Boolean, loadFtpSites As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.ExternalPublish.ExternalPublishSite)
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("ignorePermissions", ignorePermissions)
      request.Parameters.Add("loadExtendedInfo", loadExtendedInfo)
      request.Parameters.Add("loadFtpSites", loadFtpSites)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_Sites_LoadAll, request)
      ' A null reply from the server gives Nothing rather than an empty list, so callers must test
      ' for Nothing before iterating.
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.ExternalPublish.ExternalPublishSite)
      ' Provider.ExternalPublishSite is handed to FromXmlString together with the response text,
      ' and the list items are built from that text.
      Return objectList.FromXmlString(Provider.ExternalPublishSite, response.ToString)
    End Function

    Public Overrides Function LoadById(id As Integer) As Fundamentals.Model.ExternalPublish.ExternalPublishSite
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("id", id)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_Site_LoadById, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Fundamentals.Model.ExternalPublish.ExternalPublishSite.FromXml(Provider, response.ToXmlElement)
    End Function

    Public Overrides Function LoadByElement(recordId As Integer, tableId As Fundamentals.Enums.TableId, isPublished As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.ExternalPublish.ExternalPublishSite)
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("recordId", recordId)
      ' tableId is added as the enum value itself, whereas TestConnection converts its type enum
      ' with CInt before adding it.
      request.Parameters.Add("tableId", tableId)
      request.Parameters.Add("isPublished", isPublished)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_Site_LoadByElement, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.ExternalPublish.ExternalPublishSite)
      Return objectList.FromXmlString(Provider.ExternalPublishSite, response.ToString)
    End Function

    Public Overrides Function Save(externalPublishSite As Fundamentals.Model.ExternalPublish.ExternalPublishSite) As Integer
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      ' The site is sent as its own XML string, so only what ToXmlString writes ever reaches the
      ' server.
      request.Parameters.Add("externalPublishSite", externalPublishSite.ToXmlString)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_Site_Save, request)
      ' Because the function returns Integer, Nothing here becomes 0. Otherwise the response text
      ' is implicitly converted to Integer and must be numeric text; for example, the text 42
      ' returns 42.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Function CheckName(externalPublishSiteId As Integer, name As String) As Boolean
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("externalPublishSiteId", externalPublishSiteId)
      request.Parameters.Add("name", name)
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_Site_CheckName, request)
      ' For a Boolean return, Nothing converts to False, so a null server reply reads the same as
      ' a False answer.
      If response.ServerReturnedNull Then Return Nothing
      Return response.ToString
    End Function

    Public Overrides Sub MoveUp(id As Integer)
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("id", id)
      ' Only the id is sent and the response is ignored, so any reordering happens entirely on the
      ' server side of Execute. MoveDown below follows the same pattern.
      WebServiceProvider.Execute(Job.ExternalPublish_Site_MoveUp, request)
    End Sub

    Public Overrides Sub MoveDown(id As Integer)
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("id", id)
      WebServiceProvider.Execute(Job.ExternalPublish_Site_MoveDown, request)
    End Sub

    Public Overrides Function TestConnection(url As String, userName As String, password As String, type As Fundamentals.Model.ExternalPublish.ExternalPublishSiteType) As Boolean
      Dim request As New Fundamentals.Model.Providers.WebService.Provider.Request
      request.Parameters.Add("url", url)
      request.Parameters.Add("userName", userName)
      request.Parameters.Add("password", password)
      request.Parameters.Add("type", CInt(type))
      ' Unlike the other functions, this one has no ServerReturnedNull check, and the response
      ' text is converted straight to Boolean; for example, the text True gives True.
      Dim response = WebServiceProvider.Execute(Job.ExternalPublish_Site_TestConnection, request)
      Return response.ToString
    End Function

  End Class
End Namespace
