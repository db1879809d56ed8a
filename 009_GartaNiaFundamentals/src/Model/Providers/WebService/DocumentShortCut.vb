' Implements the short cut operations of the base provider by forwarding each one to the remote
' service. Every method builds a Provider.Request, adds its arguments as named parameters, and
' passes the request with a Job value to WebServiceProvider.Execute, which returns a
' Provider.Response. Save, Copy and LoadShortCutId convert the response text to an Integer with
' CInt. LoadById rebuilds one object from the response's XML element, and the list loads rebuild a
' whole list from its XML string. Most parameter keys come from NameOf, so renaming a method
' parameter also renames the key the service receives.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
  Public Class DocumentShortCut
    Inherits Model.Providers.DocumentShortCut

    ''' <summary>
    ''' Accepts only a WebService.Provider and hands it to the base class. WebServiceProvider relies
    ''' on this when it casts MyBase.Provider back.
    ''' </summary>
    Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

    '  **************************************************************************************
    '  Property WebServiceProvider
    '  **************************************************************************************
    '''<summary>
    '''Returns a strongly typed "Provider" object to the caller.
    '''</summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        ' CType throws InvalidCastException if the stored provider is not a WebService.Provider.
        ' The cast gives typed access to Execute and to the Request and Response types.
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

    '  **************************************************************************************
    '  Function Save
    '  **************************************************************************************
    '''<summary>
    '''This function saves a DocumentShortCut object to the database and returns 
    '''the DocumentShortCut object's record ID.
    '''</summary>
    Public Overrides Function Save(ByVal documentShortCut As Model.DocumentShortCut) As Integer
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      ' ToXmlString serializes the whole short cut, and it is sent under the key
      ' "documentShortCut".
      webServiceRequest.Parameters.Add(NameOf(documentShortCut), documentShortCut.ToXmlString)

      webServiceResponse = Me.WebServiceProvider.Execute(Job.SaveDocumentShortCut, webServiceRequest)

      ' The response text is read as the saved record's id. CInt throws InvalidCastException if
      ' that text is not a number.
      Return CInt(webServiceResponse.ToString)

    End Function

    Public Overrides Sub Delete(ByVal documentShortCutId As Integer)
      Dim webServiceRequest As New Provider.Request()

      webServiceRequest.Parameters.Add(NameOf(documentShortCutId), documentShortCutId)

      ' No response is read, so the caller gets no result from a delete.
      Me.WebServiceProvider.Execute(Job.DeleteDocumentShortCut, webServiceRequest)

    End Sub

    '  **************************************************************************************
    '  Function LoadById
    '  **************************************************************************************
    ''' <summary>
    ''' Loads an 'DocumentShortCut' object by the id of the shortcut object.
    ''' </summary>
    Public Overrides Function LoadById(ByVal id As Integer) As Model.DocumentShortCut
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(id), id)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadDocumentShortCutById, webServiceRequest)

      ' When the response reports ServerReturnedNull, the method returns Nothing without parsing,
      ' so callers must test for Nothing.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      ' FromXml parses the response's XML element together with this provider.
      Return Model.DocumentShortCut.FromXml(Me.Provider, webServiceResponse.ToXmlElement)

    End Function

    Public Overrides Sub Move(ByVal documentShortCutId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As NodeType)
      Dim webServiceRequest As New Provider.Request()

      webServiceRequest.Parameters.Add(NameOf(documentShortCutId), documentShortCutId)
      webServiceRequest.Parameters.Add(NameOf(moveToId), moveToId)
      ' The enum is sent as its Integer value. The key is a literal that matches the parameter
      ' name, so it does not follow a rename the way the NameOf keys do.
      webServiceRequest.Parameters.Add("moveToNodeType", CInt(moveToNodeType))

      Me.WebServiceProvider.Execute(Job.MoveDocumentShortCut, webServiceRequest)

    End Sub

    ''' <summary>
    ''' Sends the source id, the target id and the target node type as an Integer. It returns the
    ''' response text, converted with CInt, as the id of the copy.
    ''' </summary>
    Public Overrides Function Copy(ByVal shortCutId As Integer, ByVal copyToId As Integer, ByVal copyToNodeType As NodeType) As Integer
      Dim webServiceRequest As New Provider.Request()
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(shortCutId), shortCutId)
      webServiceRequest.Parameters.Add(NameOf(copyToId), copyToId)
      webServiceRequest.Parameters.Add(NameOf(copyToNodeType), CInt(copyToNodeType))

      webServiceResponse = Me.WebServiceProvider.Execute(Job.CopyDocumentShortCut, webServiceRequest)

      Return CInt(webServiceResponse.ToString)

    End Function

    '  **************************************************************************************
    '  Function LoadShortCutId
    '  **************************************************************************************
    ''' <summary>
    ''' Loads an 'DocumentShortCut''s id by nodeId and nodeType.
    ''' </summary>
    Public Overrides Function LoadShortCutId(ByVal nodeId As Integer, ByVal nodeType As NodeType, ByVal recordId As Integer) As Integer
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(nodeId), nodeId)
      ' The node type is sent as its Integer value under a literal key, not a NameOf key.
      webServiceRequest.Parameters.Add("nodeType", CInt(nodeType))
      webServiceRequest.Parameters.Add(NameOf(recordId), recordId)
      ' The response text becomes the result through CInt; for example, a reply of "42" returns
      ' 42.
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadShortCutId, webServiceRequest)

      Return CInt(webServiceResponse.ToString)

    End Function

    '  **************************************************************************************
    '  Function LoadListFromIdList
    '  **************************************************************************************
    ''' <summary>
    ''' Returns a GartaNiaObjectList containing the short cuts specified by the given
    ''' parent node and comma separated id list.
    ''' </summary>
    Public Overrides Function LoadListFromIdList(ByVal parentNodeId As Integer, ByVal parentNodeType As NodeType,
                                                ByVal idList As String) As GartaNiaObjectList(Of Model.DocumentShortCut)

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response
      Dim shortCutList As GartaNiaObjectList(Of Model.DocumentShortCut)

      webServiceRequest.Parameters.Add(NameOf(parentNodeId), parentNodeId)
      webServiceRequest.Parameters.Add(NameOf(parentNodeType), CInt(parentNodeType))
      ' idList is passed through as one unchanged string, a comma separated list such as "3,8,15";
      ' this method neither splits nor checks it.
      webServiceRequest.Parameters.Add(NameOf(idList), idList)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadShortCutListByIdList, webServiceRequest)

      ' A null reply yields Nothing, not an empty list, so callers have to test for Nothing.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      shortCutList = New GartaNiaObjectList(Of Model.DocumentShortCut)
      ' FromXmlString rebuilds the list from the response string and receives
      ' Me.Provider.DocumentShortCut as the provider.
      shortCutList = GartaNiaObjectList(Of Model.DocumentShortCut).FromXmlString(Me.Provider.DocumentShortCut, webServiceResponse.ToString)

      Return shortCutList

    End Function

    '  **************************************************************************************
    '  Function LoadByParent
    '  **************************************************************************************
    ''' <summary>
    ''' Returns a GartaNiaObjectList containing the DocumentShortCuts within the
    ''' given parentNode.
    ''' </summary>
    Public Overrides Function LoadByParent(ByVal parentNodeId As Integer, ByVal parentNodeType As NodeType) As GartaNiaObjectList(Of Model.DocumentShortCut)
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response
      Dim shortCutList As GartaNiaObjectList(Of Model.DocumentShortCut)

      webServiceRequest.Parameters.Add(NameOf(parentNodeId), parentNodeId)
      webServiceRequest.Parameters.Add(NameOf(parentNodeType), CInt(parentNodeType))
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadDocumentShortCutByParent, webServiceRequest)

      ' As in LoadListFromIdList, a null reply returns Nothing rather than an empty list.
      If webServiceResponse.ServerReturnedNull Then Return Nothing

      shortCutList = New GartaNiaObjectList(Of Model.DocumentShortCut)
      shortCutList = GartaNiaObjectList(Of Model.DocumentShortCut).FromXmlString(Me.Provider.DocumentShortCut, webServiceResponse.ToString)

      Return shortCutList

    End Function

  End Class

End Namespace
