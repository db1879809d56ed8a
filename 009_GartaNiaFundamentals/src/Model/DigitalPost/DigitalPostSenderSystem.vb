' Holds the settings of one sending system: sender identity, API key, contact point details, a
' message title pattern and permission text, plus route constants. The constructor is Friend, so
' instances come from Create, FromXml or the provider's loaders. ToXml writes all nine attributes
' without conditions, and FromXml reads the same nine back without presence checks. Save sends the
' object to the Provider and takes a nonzero return value as the new Id. The shared load, delete
' and CheckName methods test the provider before forwarding.
Namespace Model.DigitalPost

  Public Class DigitalPostSenderSystem
    Inherits GartaNiaObject

    ''' <summary>
    ''' This backing field exists so that the Permissions setter can turn Nothing into an empty
    ''' string.
    ''' </summary>
    Private _Permissions As String

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub


    Public Property Id As Integer
    Public Property SenderId As String
    Public Property SenderName As String
    Public Property APIKey As String
    Public Property ContactPointId As String 'is CVR
    Public Property ContactPointName As String
    Public Property ContactPointGroup As String


    Public Property Permissions As String
      Get
        Return _Permissions
      End Get
      Set
        ' After any assignment the value is never Nothing. Before the first assignment the getter
        ' returns Nothing, because the field has no initializer.
        If String.IsNullOrEmpty(Value) Then Value = String.Empty
        _Permissions = Value
      End Set
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement
      element = MyBase.ToXml(parentElement)

      ' Every property is written, including an Id of 0 and possibly empty strings.
      SetAttribute(element, "id", Id)
      SetAttribute(element, "senderId", SenderId)
      SetAttribute(element, "senderName", SenderName)
      SetAttribute(element, "aPIKey", APIKey)
      SetAttribute(element, "contactPointId", ContactPointId)
      SetAttribute(element, "contactPointName", ContactPointName)
      SetAttribute(element, "contactPointGroup", ContactPointGroup)
      ' MessageTitlePattern is declared at the bottom of the class. It is still part of both ToXml
      ' and FromXml, so a change to it must be made in both.
      SetAttribute(element, "messageTitlePattern", MessageTitlePattern)
      SetAttribute(element, "permissions", Permissions)

      Return element
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DigitalPostSenderSystem
      Dim obj As DigitalPostSenderSystem

      If currentElement.Name <> GetType(DigitalPostSenderSystem).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DigitalPostSenderSystem).Name, currentElement.Name))

      obj = New DigitalPostSenderSystem(provider)

      ' Values are read without HasAttribute guards, so the element must carry each key written by
      ' ToXml.
      obj.Id = SerializableObject.GetInteger(currentElement, "id")
      obj.SenderId = SerializableObject.GetString(currentElement, "senderId")
      obj.SenderName = SerializableObject.GetString(currentElement, "senderName")
      obj.APIKey = SerializableObject.GetString(currentElement, "aPIKey")
      obj.ContactPointId = SerializableObject.GetString(currentElement, "contactPointId")
      obj.ContactPointName = SerializableObject.GetString(currentElement, "contactPointName")
      obj.ContactPointGroup = SerializableObject.GetString(currentElement, "contactPointGroup")
      obj.MessageTitlePattern = SerializableObject.GetString(currentElement, "messageTitlePattern")
      ' This assignment goes through the setter, so Nothing becomes an empty string.
      obj.Permissions = SerializableObject.GetString(currentElement, "permissions")
      Return obj
    End Function

    ''' <summary>
    ''' The override is empty, so calling Reload leaves the object as it is.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    Public Shared Function Create(provider As Provider) As DigitalPostSenderSystem
      Dim _DigitalPostSenderSystem As New DigitalPostSenderSystem(provider)
      Return _DigitalPostSenderSystem
    End Function

    Public Function Save() As Integer
      Dim ret As Integer
      ' If the provider returns 0, Id is left untouched. Any other value, such as 7, becomes the
      ' Id and is also returned.
      ret = Me.Provider.DigitalPostSenderSystem.Save(Me)
      If ret <> 0 Then
        Me.Id = ret
      End If
      Return ret
    End Function

    Public Shared Function LoadAll(provider As Provider, checkPermissions As Boolean) As GartaNiaObjectList(Of DigitalPostSenderSystem)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.DigitalPostSenderSystem.LoadAll(checkPermissions)
    End Function

    Public Shared Function LoadById(provider As Provider, id As Integer) As DigitalPostSenderSystem
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Ids of 0 or below throw before the provider is called.
      If id <= 0 Then Throw New ArgumentOutOfRangeException("id", id, "The parameter has the value of 0 or below")

      Return provider.DigitalPostSenderSystem.LoadById(id)
    End Function

    ''' <summary>
    ''' The id is not range-checked here, unlike in LoadById.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, id As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      provider.DigitalPostSenderSystem.Delete(id)
    End Sub

    Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
      ' The ArgumentNullException message names "CheckName" through the helper.
      CheckProvider(provider, "CheckName")
      Return provider.DigitalPostSenderSystem.CheckName(id, name)
    End Function

    ''' <summary>
    ''' Clones the object (NO children are cloned)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Clone() As DigitalPostSenderSystem
      Return MyBase.Clone()
    End Function




#Region " PrivateMethodes "

    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End Sub

    ''' <summary>
    ''' None of these routes has a placeholder, and each one ends with a slash.
    ''' </summary>
    Public Const CONTACTS_ROUTE As String = "sender-system/contacts/"
    Public Const SEND_MEMOS_ROUTE As String = "sender-system/sendmemo/"
    Public Const GET_CONTACT_DATA_ROUTE As String = "sender-system/get-contact-data/"

#End Region


    Public Overrides Function ToString() As String
      ' Returns Nothing if SenderName was never set.
      Return Me.SenderName
    End Function

    Public Property MessageTitlePattern As String
  End Class

End Namespace
