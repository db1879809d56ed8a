' Loads, saves, deletes and validates document stores by forwarding each operation to the remote
' service through WebServiceProvider.Execute, with arguments added as named parameters to a
' Provider.Request. Model.DocumentStore.FromXml rebuilds single stores from an XML element, and
' GartaNiaObjectList.FromXmlString rebuilds the list from an XML string. The Boolean checks map a
' null reply to False and Save maps it to 0, before the text is converted with CBool or CInt.
' ValidateAll is the only method that parses the reply as XML itself, collecting error messages
' into a list it may create for the caller.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Namespace Model.Providers.WebService
  Public Class DocumentStore
    Inherits Model.Providers.DocumentStore

#Region "constructors"

    Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"

    '  **************************************************************************************
    '  Property WebServiceProvider
    '  **************************************************************************************
    '''<summary>
    '''Returns a strongly typed "Provider" object to the caller.
    '''</summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        ' CType throws InvalidCastException if the stored provider is not a WebService.Provider;
        ' the constructor accepts only that type.
        Return CType(MyBase.Provider, Provider)
      End Get
    End Property

#End Region

#Region "Functional methods"

    '  **************************************************************************************
    '  Function LoadByIdWithoutPassword
    '  **************************************************************************************
    ''' <summary>
    ''' Loads a 'GartaNia.Fundamentals.Model.DocumentStore' object by a store's id.
    ''' </summary>
    Public Overrides Function LoadByIdWithoutPassword(ByVal documentStoreId As Integer) As Model.DocumentStore

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      ' The request matches LoadById except for the Job value, so any difference in the returned
      ' store comes from how the service handles Job.LoadDocumentStoreByIdWithoutPassword.
      webServiceRequest.Parameters.Add(NameOf(documentStoreId), documentStoreId)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadDocumentStoreByIdWithoutPassword, webServiceRequest)

      ' A null reply returns Nothing instead of attempting to parse.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      Return Model.DocumentStore.FromXml(Me.Provider, webServiceResponse.ToXmlElement)

    End Function

    '  **************************************************************************************
    '  Function LoadById
    '  **************************************************************************************
    ''' <summary>
    ''' Loads an 'GartaNia.Fundamentals.Model.DocumentStore' object by the id of the store.
    ''' </summary>

    Public Overrides Function LoadById(ByVal documentStoreId As Integer) As Model.DocumentStore

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(documentStoreId), documentStoreId)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadDocumentStoreById, webServiceRequest)

      ' A null reply returns Nothing, so callers must test for it.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      Return Model.DocumentStore.FromXml(Me.Provider, webServiceResponse.ToXmlElement)

    End Function

    '  **************************************************************************************
    '  Function InUse
    '  **************************************************************************************
    ''' <summary>
    ''' Returns TRUE if an 'GartaNia.Fundamentals.Model.DocumentStore' object is in use,
    ''' otherwise it returns FALSE.
    ''' </summary>

    Public Overrides Function InUse(ByVal documentStoreId As Integer) As Boolean

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(documentStoreId), documentStoreId)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.DocumentStoreInUse, webServiceRequest)

      ' A null reply counts as not in use; otherwise CBool converts the text.
      If webServiceResponse.ServerReturnedNull Then Return False
      Return CBool(webServiceResponse.ToString)

    End Function

    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean

      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(id), id)
      ' The store id is sent along with the name to be checked.
      webServiceRequest.Parameters.Add(NameOf(name), name)

      webServiceResponse = Me.WebServiceProvider.Execute(Job.CheckDocumentStoreName, webServiceRequest)

      ' A null reply gives False.
      If webServiceResponse.ServerReturnedNull Then Return False
      Return CBool(webServiceResponse.ToString)

    End Function


    '  **************************************************************************************
    '  Function Delete
    '  **************************************************************************************
    ''' <summary>
    ''' Logically deletes an 'GartaNia.Fundamentals.Model.DocumentStore' object from the database.
    ''' </summary>

    Public Overrides Sub Delete(ByVal documentStoreId As Integer)
      Dim webServiceRequest As New Provider.Request

      ' The key is the literal "DocumentStoreId" with a capital first letter, unlike the NameOf
      ' keys elsewhere, so it does not follow a rename of the parameter.
      webServiceRequest.Parameters.Add("DocumentStoreId", documentStoreId)

      Me.WebServiceProvider.Execute(Job.DeleteDocumentStore, webServiceRequest)

    End Sub

    '  **************************************************************************************
    '  Function Save
    '  **************************************************************************************
    ''' <summary>
    ''' This function saves an 'GartaNia.Fundamentals.Model.DocumentStore' object to the 
    ''' database and returns the DocumentStore object's record ID.
    ''' </summary>

    Public Overrides Function Save(ByVal documentStore As Model.DocumentStore) As Integer
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      ' The store is sent as XML under the literal key "DocumentStore".
      webServiceRequest.Parameters.Add("DocumentStore", documentStore.ToXmlString)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.SaveDocumentStore, webServiceRequest)

      ' A null reply yields 0 instead of an id. Otherwise CInt converts the text and throws if it
      ' is not numeric.
      If webServiceResponse.ServerReturnedNull Then Return 0
      Return CInt(webServiceResponse.ToString)

    End Function

    '  **************************************************************************************
    '  Function LoadAll
    '  **************************************************************************************
    ''' <summary>
    ''' Returns a list of all 'GartaNia.Fundamentals.Model.DocumentStore' objects in the database.
    ''' </summary>

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStore)
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response
      Dim resultList As GartaNiaObjectList(Of Model.DocumentStore)

      webServiceResponse = Me.WebServiceProvider.Execute(Job.LoadAllDocumentStores, webServiceRequest)

      ' A null reply returns Nothing, not an empty list.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      resultList = New GartaNiaObjectList(Of Model.DocumentStore)
      resultList = GartaNiaObjectList(Of Model.DocumentStore).FromXmlString(Me.Provider.DocumentStore, webServiceResponse.ToString)

      Return resultList

    End Function

    '  **************************************************************************************
    '  Function Validate
    '  **************************************************************************************
    ''' <summary>
    ''' This function validates the physical directory listed in the home directory
    ''' property of the DocumentStore object and returns TRUE or FALSE.
    ''' </summary>

    Public Overrides Function Validate(ByVal documentStore As Model.DocumentStore) As Boolean
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      ' This sends the same XML as ValidateHomeDirectory. The two differ only in the Job value.
      webServiceRequest.Parameters.Add(NameOf(documentStore), documentStore.ToXmlString)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.ValidateDocumentStore, webServiceRequest)

      ' A null reply counts as a failed validation.
      If webServiceResponse.ServerReturnedNull Then Return False
      Return CBool(webServiceResponse.ToString)

    End Function

    '  **************************************************************************************
    '  Function ValidateHomeDirectory
    '  **************************************************************************************
    ''' <summary>
    ''' This function validates the physical home directory of the DocumentStore object
    ''' and returns TRUE or FALSE.
    ''' </summary>

    Public Overrides Function ValidateHomeDirectory(ByVal documentStore As Model.DocumentStore) As Boolean
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      webServiceRequest.Parameters.Add(NameOf(documentStore), documentStore.ToXmlString)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.ValidateDocumentStoreHomeDirectory, webServiceRequest)

      If webServiceResponse.ServerReturnedNull Then Return False
      Return CBool(webServiceResponse.ToString)

    End Function

    ''' <summary>
    ''' Reports every validation problem at once: the messages the service returns are appended to
    ''' errorList, and the result is True only when errorList ends up empty or Nothing. Because
    ''' errorList is ByRef, a list created here reaches the caller. Entries already in the caller's
    ''' list also make the result False.
    ''' </summary>
    Public Overrides Function ValidateAll(ByVal documentStore As Model.DocumentStore, ByRef errorList As GartaNiaObjectList(Of String)) As Boolean
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response
      Dim errorListInnerXml As String

      webServiceRequest.Parameters.Add(NameOf(documentStore), documentStore.ToXmlString)
      ' The current user's RealHomeDirectory is sent along. Without a current user an empty string
      ' is sent, so the parameter is always present.
      Dim realHomeDirectory As String = String.Empty
      If Me.Provider.CurrentUser IsNot Nothing Then
        realHomeDirectory = Me.Provider.CurrentUser.RealHomeDirectory
      End If
      webServiceRequest.Parameters.Add(NameOf(realHomeDirectory), realHomeDirectory)
      webServiceResponse = Me.WebServiceProvider.Execute(Job.ValidateDocumentStoreAll, webServiceRequest)

      ' A null reply returns False and leaves errorList untouched.
      If webServiceResponse.ServerReturnedNull Then Return False
      errorListInnerXml = webServiceResponse.ToString

      ' An empty reply skips parsing, so the result then depends only on what errorList already
      ' held.
      If Not String.IsNullOrEmpty(errorListInnerXml) Then

        ' Setting XmlResolver to Nothing stops the document from resolving external resources
        ' while InnerXml is parsed. The reply must be well-formed XML, or InnerXml throws an
        ' XmlException.
        Dim myXmlDoc As New XmlDocument() With {.XmlResolver = Nothing, .InnerXml = errorListInnerXml}
        ' GetElementsByTagName finds errorEntry elements at any depth, and each one adds its
        ' errorMsg attribute value. For a reply with two errorEntry elements, errorList gains two
        ' messages and the method returns False.
        Dim errorElements As XmlNodeList = myXmlDoc.GetElementsByTagName("errorEntry")
        If errorElements IsNot Nothing Then
          ' The list is created only when needed, so a caller who passes Nothing gets a new list
          ' back through ByRef.
          If errorList Is Nothing Then errorList = New GartaNiaObjectList(Of String)
          For Each element As XmlElement In errorElements
            errorList.Add(element.Attributes("errorMsg").Value)
          Next 'element
        End If

      End If

      If errorList IsNot Nothing AndAlso errorList.Count > 0 Then
        Return False
      Else
        Return True
      End If

    End Function

    Public Overrides Function GetDefault() As Model.DocumentStore
      Dim webServiceRequest As New Provider.Request
      Dim webServiceResponse As Provider.Response

      ' No parameters are sent, so the service alone picks the default store.
      webServiceResponse = Me.WebServiceProvider.Execute(Job.DocumentStoreGetDefault, webServiceRequest)

      ' A null reply gives Nothing; otherwise FromXml rebuilds the store from the response's XML
      ' element.
      If webServiceResponse.ServerReturnedNull Then Return Nothing
      Return Model.DocumentStore.FromXml(Me.Provider, webServiceResponse.ToXmlElement)
    End Function

#End Region

  End Class

End Namespace
