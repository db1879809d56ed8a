' Manages agenda folders through a remote web service, overriding the base provider's delete,
' save, load, rename, name-check and ordering operations. Each method builds a new request, adds
' its arguments as named parameters, and runs it via Execute with the agenda folder Job that names
' the server operation. Enum arguments travel as their integer values. Replies are plain text
' converted to an integer or Boolean, or XML rebuilt into a folder.
Namespace Model.Providers.Webservice.Agenda
  Public Class Folder
    Inherits GartaNia.Fundamentals.Model.Providers.Agenda.Folder

#Region " Constructors"

    Public Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Names"

    ''' <summary>
    ''' Casts the base class's provider back to the web-service type; the constructor only accepts
    ''' that type, so the cast holds.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As WebService.Provider
      Get
        Return DirectCast(Me.Provider, WebService.Provider)
      End Get
    End Property

#End Region

#Region " Methods "

#Region " Write "

    Public Overrides Sub Delete(ByVal id As Integer)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("id", id)
      WebServiceProvider.Execute(Enums.Job.AgendaFolderDelete, request)
    End Sub
#End Region

#Region " Save "

    Public Overrides Function Save(ByVal folder As Model.Agenda.Folder) As Integer
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("folder", folder.ToXmlString)
      Dim response = WebServiceProvider.Execute(Enums.Job.AgendaFolderSave, request)
      ' The reply text is converted by CType, so a reply of "42" returns 42.
      Return CType(response.ToString, Integer)
    End Function

#End Region

#Region " Read "

    Public Overrides Function LoadById(ByVal id As Integer) As Model.Agenda.Folder
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("id", id)
      Dim response = WebServiceProvider.Execute(Enums.Job.AgendaFolderLoadById, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Model.Agenda.Folder.FromXml(Me.Provider, response.ToXmlElement)
    End Function

    ''' <summary>
    ''' The name is sent with the folder id and with the parent given as a pair of type and id.
    ''' </summary>
    Public Overrides Function CheckName(ByVal name As String, ByVal id As Integer, ByVal parentType As Enums.NodeType, ByVal parentId As Integer) As Boolean
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("name", name)
      request.Parameters.Add("id", id)
      request.Parameters.Add("parentType", CInt(parentType))
      request.Parameters.Add("parentId", parentId)
      Dim response = WebServiceProvider.Execute(Enums.Job.AgendaFolderCheckNameAvailability, request)
      ' CType turns reply text such as "True" or "False" into the Boolean returned.
      Return CType(response.ToString, Boolean)
    End Function

#End Region

#Region " Update "

    Public Overrides Sub UpdateName(ByVal id As Integer, ByVal name As String)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("id", id)
      request.Parameters.Add("name", name)
      WebServiceProvider.Execute(Enums.Job.AgendaFolderUpdateName, request)
    End Sub

#End Region

#Region " Sort "
    ''' <summary>
    ''' The node to reorder is named by its type, sent as an integer, and its id; the three sort
    ''' methods differ only in the Job sent.
    ''' </summary>
    Public Overrides Sub SortAlphabetically(ByVal nodeType As Enums.NodeType, ByVal id As Integer)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("id", id)
      WebServiceProvider.Execute(Enums.Job.AgendaFolderSortAlphabetically, request)
    End Sub

    Public Overrides Sub SortMoveUp(ByVal nodeType As Enums.NodeType, ByVal id As Integer)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("id", id)
      WebServiceProvider.Execute(Enums.Job.AgendaFolderSortMoveUp, request)
    End Sub
    Public Overrides Sub SortMoveDown(ByVal nodeType As Enums.NodeType, ByVal id As Integer)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("id", id)
      WebServiceProvider.Execute(Enums.Job.AgendaFolderSortMoveDown, request)
    End Sub

#End Region

#End Region
  End Class
End Namespace
