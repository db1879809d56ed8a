' Represents a web stream record with its id, file folder id, last activity date and reply count.
' Storage work is handed to provider.WebStream: the shared methods check the provider for null and
' then forward, while the instance Save and Delete use the object's own Provider and keep
' WebStreamId in step with the result. ToXml and FromXml carry the four values as element
' attributes, and the attribute names in both must match for a round trip to work.
Imports System.Xml

Namespace Model.Web
  Public Class WebStream
    Inherits GartaNiaObject

#Region "Fields"

    Private _WebStreamId As Integer
    Private _FileFolderId As Integer
    Private _LastActivityDate As Date
    Private _RepliesCount As Integer
#End Region

    ''' <summary>
    ''' Friend, so code outside this assembly gets instances through Create, FromXml or the
    ''' provider's load methods.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)

    End Sub

#Region "Properties"
    Public Property WebStreamId() As Integer
      Get
        Return _WebStreamId
      End Get
      Set(value As Integer)
        _WebStreamId = value
      End Set
    End Property

    Public Property FileFolderId As Integer
      Get
        Return Me._FileFolderId
      End Get
      Set
        Me._FileFolderId = Value
      End Set
    End Property

    Public Property LastActivityDate As Date
      Get
        Return Me._LastActivityDate
      End Get
      Set
        Me._LastActivityDate = Value
      End Set
    End Property

    Public Property RepliesCount As Integer
      Get
        Return Me._RepliesCount
      End Get
      Set
        Me._RepliesCount = Value
      End Set
    End Property

#End Region

    Public Shared Function Create(provider As Provider) As WebStream
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Dim result As WebStream = New WebStream(provider)

      Return result
    End Function

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' The base call supplies the element; the four attributes written here are the same names
    ''' FromXml reads back.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "webStreamId", WebStreamId)
      SetAttribute(currentElement, "fileFolderId", FileFolderId)
      SetAttribute(currentElement, "lastActivityDate", LastActivityDate)
      SetAttribute(currentElement, "repliesCount", RepliesCount)

      Return currentElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As WebStream
      ' Rejects any element whose name differs from the class name "WebStream" before any
      ' attribute is read.
      If (currentElement.Name <> GetType(WebStream).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebStream).Name, currentElement.Name))
      End If

      ' The provider is passed in without a null check, unlike Create.
      Dim result As WebStream = New WebStream(provider)
      result.WebStreamId = GetInteger(currentElement, "webStreamId")
      result.FileFolderId = GetInteger(currentElement, "fileFolderId")
      result.LastActivityDate = GetDate(currentElement, "lastActivityDate")
      result.RepliesCount = GetInteger(currentElement, "repliesCount")

      Return result
    End Function

#Region "Static functions"

    ''' <summary>
    ''' Each shared helper from here on throws ArgumentNullException for a missing provider and
    ''' otherwise forwards to provider.WebStream unchanged.
    ''' </summary>
    Public Shared Function LoadById(provider As Provider, webStreamId As Integer) As WebStream
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.WebStream.LoadById(webStreamId)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WebStream)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.WebStream.LoadAll()
    End Function

    Public Shared Sub Delete(provider As Provider, webStreamId As Integer)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      provider.WebStream.Delete(webStreamId)
    End Sub

    Public Shared Sub UpdateByFileFolderId(provider As Provider, fileFolderId As Integer)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      provider.WebStream.UpdateByFileFolderId(fileFolderId)
    End Sub

#End Region

    Public Sub Delete()
      ' Uses the current WebStreamId, so Save must have set it first if the object was built
      ' through Create.
      Provider.WebStream.Delete(WebStreamId)
      ' Clears the id so the object no longer carries the value of the removed record.
      WebStreamId = 0
    End Sub

    Public Shared Function Save(provider As Provider, webStream As WebStream) As Integer
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      ' The returned id is not written back into webStream here, unlike the instance Save.
      Return provider.WebStream.[Save](webStream)
    End Function

    Public Sub Save()
      ' Whatever integer the provider returns becomes this object's id, and a later Delete or Save
      ' uses it.
      WebStreamId = Provider.WebStream.[Save](Me)
    End Sub
  End Class

End Namespace
