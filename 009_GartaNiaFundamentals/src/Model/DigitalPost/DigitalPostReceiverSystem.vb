' Holds the settings of one receiving system: identifiers, name, API key, CVR, mail list and
' permission text, plus route templates. The constructor is Friend, so outside code gets instances
' through Create, FromXml or the provider's loaders. ToXml writes every property without
' conditions, and FromXml reads each one back without checking whether it is present. Save hands
' the object to the Provider and copies a nonzero result into Id. The shared load, delete and
' name-check methods test the provider and then forward the call.
Namespace Model.DigitalPost

  Public Class DigitalPostReceiverSystem
    Inherits GartaNiaObject

    ''' <summary>
    ''' This backing field exists so that the setter can turn Nothing into an empty string.
    ''' </summary>
    Private _Permissions As String

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub


    Public Property Id As Integer
    Public Property ReceiverId As String
    Public Property Name As String
    Public Property APIKey As String
    Public Property CVR As String
    Public Property MailListId As Integer
    Public Property Permissions As String
      Get
        Return _Permissions
      End Get
      Set
        ' After any assignment the getter returns a non-null string. Before the first assignment
        ' it returns Nothing, because the field has no initializer.
        If String.IsNullOrEmpty(Value) Then Value = String.Empty
        _Permissions = Value
      End Set
    End Property

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement
      element = MyBase.ToXml(parentElement)

      ' All properties are written, including an Id of 0, unlike the conditional writes in
      ' DigitalPostReceivedMessage.
      SetAttribute(element, "id", Id)
      SetAttribute(element, "receiverId", ReceiverId)
      SetAttribute(element, "name", Name)
      SetAttribute(element, "aPIKey", APIKey)
      SetAttribute(element, "cvr", CVR)
      SetAttribute(element, "mailListId", MailListId)
      SetAttribute(element, "permissions", Permissions)

      Return element
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DigitalPostReceiverSystem
      Dim obj As DigitalPostReceiverSystem

      If currentElement.Name <> GetType(DigitalPostReceiverSystem).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DigitalPostReceiverSystem).Name, currentElement.Name))

      obj = New DigitalPostReceiverSystem(provider)

      ' There are no HasAttribute guards here, so the element is expected to carry every key that
      ' ToXml writes.
      obj.Id = SerializableObject.GetInteger(currentElement, "id")
      obj.ReceiverId = SerializableObject.GetString(currentElement, "receiverId")
      obj.Name = SerializableObject.GetString(currentElement, "name")
      obj.APIKey = SerializableObject.GetString(currentElement, "aPIKey")
      obj.CVR = SerializableObject.GetString(currentElement, "cvr")
      obj.MailListId = SerializableObject.GetInteger(currentElement, "mailListId")
      ' Assigning through the property applies the setter's rule of turning Nothing into an empty
      ' string.
      obj.Permissions = SerializableObject.GetString(currentElement, "permissions")

      Return obj
    End Function

    ''' <summary>
    ''' The override is empty, so calling Reload does not refresh the object from storage.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    Public Shared Function Create(provider As Provider) As DigitalPostReceiverSystem
      Dim _DigitalPostReceiverSystem As New DigitalPostReceiverSystem(provider)
      Return _DigitalPostReceiverSystem
    End Function

    ''' <summary>
    ''' If the provider returns 42, Id becomes 42 and 42 is returned. A result of 0 leaves Id
    ''' unchanged.
    ''' </summary>
    Public Function Save() As Integer
      Dim ret As Integer
      ret = Me.Provider.DigitalPostReceiverSystem.Save(Me)
      If ret <> 0 Then
        Me.Id = ret
      End If
      Return ret
    End Function

    Public Shared Function LoadAll(provider As Provider, checkPermissions As Boolean) As GartaNiaObjectList(Of DigitalPostReceiverSystem)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.DigitalPostReceiverSystem.LoadAll(checkPermissions)
    End Function

    Public Shared Function LoadById(provider As Provider, id As Integer) As DigitalPostReceiverSystem
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Ids of 0 or below are rejected before the provider is reached.
      If id <= 0 Then Throw New ArgumentOutOfRangeException("id", id, "The parameter has the value of 0 or below")

      Return provider.DigitalPostReceiverSystem.LoadById(id)
    End Function

    ''' <summary>
    ''' Unlike LoadById, the id is not range-checked here and is passed on as given.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, id As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      provider.DigitalPostReceiverSystem.Delete(id)
    End Sub

    Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
      ' The helper's exception message includes the method name "CheckName".
      CheckProvider(provider, "CheckName")
      Return provider.DigitalPostReceiverSystem.CheckName(id, name)
    End Function

    ''' <summary>
    ''' Clones the object (NO children are cloned)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function Clone() As DigitalPostReceiverSystem
      Return MyBase.Clone()
    End Function




#Region " Private Methodes "

    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End Sub

    ''' <summary>
    ''' These are public despite the region name. The {0} placeholders take one value through
    ''' String.Format-style formatting, while the memo-list route takes none.
    ''' </summary>
    Public Const GETMEMOIDLIST_ROUTE As String = "recipient-system/getmemolist/"
    Public Const GETMEMO_ROUTE As String = "recipient-system/getmemo/{0}"
    Public Const POSTBUSINESSRECEIPT_ROUTE As String = "recipient-system/postbusinessreceipt/{0}"

#End Region

    Public Overrides Function ToString() As String

      ' Returns Nothing if Name was never set.
      Return Me.Name
    End Function

  End Class

End Namespace
