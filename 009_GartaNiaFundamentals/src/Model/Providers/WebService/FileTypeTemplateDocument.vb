' Sends file type template document saves, deletes, lookups and existence checks to the remote
' service through the web service provider. Each call packs its arguments into a named-parameter
' request, executes the matching Job, and converts the reply text. Documents go out as XML strings
' and come back through FromXml or list parsing. A null server reply becomes Nothing, which is 0
' or False for the value-typed results.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class FileTypeTemplateDocument
    Inherits Model.Providers.FileTypeTemplateDocument

#Region "Constructor"

    Public Sub New(provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless the stored provider is a WebService.Provider,
    ''' which the constructor requires.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' The copy flag and source file type id are forwarded unchanged, and the returned Integer is
    ''' parsed from the reply text. A null reply gives 0.
    ''' </summary>
    Public Overrides Function Save(FileTypeTemplateDocument As Model.FileTypeTemplateDocument, isCopyFromFileType As Boolean, fileTypeIdAsSourceOfCopy As Integer) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeTemplateDocument", FileTypeTemplateDocument.ToXmlString)
      request.Parameters.Add("isCopyFromFileType", isCopyFromFileType)
      request.Parameters.Add("fileTypeIdAsSourceOfCopy", fileTypeIdAsSourceOfCopy)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.SaveFileTypeTemplateDocument, request)
      If response.ServerReturnedNull Then Return Nothing
      Return CInt(response.ToString)
    End Function

    Public Overrides Sub Delete(FileTypeTemplateDocumentId As Integer, fileTypeId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeTemplateDocumentId", FileTypeTemplateDocumentId)
      request.Parameters.Add("fileTypeId", fileTypeId)
      Me.WebServiceProvider.Execute(Job.DeleteFileTypeTemplateDocument, request)
    End Sub

    ''' <summary>
    ''' The parent is identified by both id and NodeType, so the same id under a different
    ''' parentType names a different parent.
    ''' </summary>
    Public Overrides Function LoadByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.FileTypeTemplateDocument)
      Dim request As New Provider.Request
      request.Parameters.Add("parentId", parentId)
      request.Parameters.Add("parentType", parentType)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByParentFileTypeTemplateDocument, request)
      If response.ServerReturnedNull Then Return Nothing
      Dim fileTypeTemplateDocument As New GartaNiaObjectList(Of Model.FileTypeTemplateDocument)
      ' List elements are built with Me.Provider.FileTypeTemplateDocument as their provider.
      Return GartaNiaObjectList(Of Model.FileTypeTemplateDocument).FromXmlString(Me.Provider.FileTypeTemplateDocument, response.ToString)
    End Function

    Public Overrides Function FileTypeTemplateDocumentExists(parentId As Integer, parentType As NodeType, documentId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("parentId", parentId)
      request.Parameters.Add("parentType", parentType)
      request.Parameters.Add("documentId", documentId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.FileTypeTemplateDocumentExists, request)
      ' A null reply returns Nothing, which is False here, so it reads as "does not exist".
      If response.ServerReturnedNull Then Return Nothing
      Return CBool(response.ToString)
    End Function

    Public Overrides Function LoadById(fileTypeTemplateDocumentId As Integer) As Model.FileTypeTemplateDocument
      Dim request As New Provider.Request
      request.Parameters.Add("fileTypeTemplateDocumentId", fileTypeTemplateDocumentId)
      Dim response As Provider.Response = Me.WebServiceProvider.Execute(Job.LoadByIdFileTypeTemplateDocument, request)
      If response.ServerReturnedNull Then Return Nothing
      ' Returns Nothing when the server sends null, otherwise one document rebuilt from the reply
      ' XML.
      Return Model.FileTypeTemplateDocument.FromXml(Me.Provider, response.ToXmlElement)
    End Function

  End Class
End Namespace
