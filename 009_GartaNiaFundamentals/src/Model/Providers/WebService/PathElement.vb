' Fetches path element lists from the remote service for a record, either as a plain path or as a
' path within a tree of a given type. Both methods send named parameters, execute their Job, and
' parse the XML reply into a list. Each list is built with Me.Provider.PathElement as its
' provider.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class PathElement
    Inherits Model.Providers.PathElement

#Region "Constructor"

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' The record is identified by NodeType plus id, and Nothing is returned on a null reply.
    ''' </summary>
    Public Overrides Function GetPath(nodeType As NodeType, RecordId As Integer) As GartaNiaObjectList(Of Model.PathElement)
      Dim request As New Provider.Request
      request.Parameters.Add("nodeType", nodeType)
      request.Parameters.Add("recordId", RecordId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.GetPathPathElement, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim pathElement As New GartaNiaObjectList(Of Model.PathElement)
      Return GartaNiaObjectList(Of Model.PathElement).FromXmlString(Me.Provider.PathElement, response.ToString)
    End Function

    Public Overrides Function GetTreePath(id As Integer, nodeType As NodeType, treeType As TreeType) As GartaNiaObjectList(Of Model.PathElement)
      Dim request As New Provider.Request
      request.Parameters.Add("nodeType", nodeType)
      request.Parameters.Add("id", id)
      ' treeType is sent as its Integer value through CInt, while nodeType is passed as the enum
      ' itself.
      request.Parameters.Add("treeType", CInt(treeType))
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.GetTreePathPathElement, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim pathElement As New GartaNiaObjectList(Of Model.PathElement)
      Return GartaNiaObjectList(Of Model.PathElement).FromXmlString(Me.Provider.PathElement, response.ToString)
    End Function

  End Class
End Namespace
