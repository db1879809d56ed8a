' Holds a named link attached to a notification and wraps the provider's GeneralNotificationLink
' store. Shared helpers validate their arguments and delegate lookups, usage checks and name
' checks to that store. Save and Delete act on the instance through the provider given at
' construction. ToXml and FromXml round-trip the four properties as attributes with matching
' names.
Namespace Model.Notification

  Public Class GeneralNotificationLink
    Inherits GartaNiaObject

#Region "Constructors"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Fields"

    Public Const NameMaxLength As Integer = 50

#End Region

#Region "Properties"

    Private _GeneralNotificationLinkId As Integer
    Public Property GeneralNotificationLinkId() As Integer
      Get
        Return _GeneralNotificationLinkId
      End Get
      Set(ByVal value As Integer)
        _GeneralNotificationLinkId = value
      End Set
    End Property

    Private _Link As String
    Public Property Link() As String
      Get
        Return _Link
      End Get
      Set(ByVal value As String)
        _Link = value
      End Set
    End Property

    Private _Name As String
    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Private _NotificationId As Integer
    Public Property NotificationId() As Integer
      Get
        Return _NotificationId
      End Get
      Set(ByVal value As Integer)
        _NotificationId = value
      End Set
    End Property

#End Region

#Region "Methods"

    Public Shared Function Create(ByVal provider As Provider) As GeneralNotificationLink
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New GeneralNotificationLink(provider)
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal GeneralNotificationLinkId As Integer) As GeneralNotificationLink
      ' Comparing an Integer to Nothing tests for 0, so an id of 0 returns Nothing before the
      ' provider is checked, even when the provider is Nothing. The later range check therefore
      ' only catches negatives; for example, -2 throws ArgumentOutOfRangeException.
      If GeneralNotificationLinkId = Nothing Then
        Return Nothing
      Else
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If
        If GeneralNotificationLinkId <= 0 Then
          Throw New ArgumentOutOfRangeException("generalNotificationLinkId", GeneralNotificationLinkId, "The parameter has the value of 0 or below")
        End If
        Return provider.GeneralNotificationLink.LoadById(GeneralNotificationLinkId)
      End If
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim returnElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' The attribute names here must match those FromXml reads, or a round trip loses the value.
      SetAttribute(returnElement, "generalNotificationLinkId", Me.GeneralNotificationLinkId)
      SetAttribute(returnElement, "name", Me.Name)
      SetAttribute(returnElement, "notificationId", Me.NotificationId)
      SetAttribute(returnElement, "link", Me.Link)

      Return returnElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As GeneralNotificationLink
      ' Only an element tagged with the class name is accepted; otherwise an ArgumentException
      ' names both the expected and the actual tag.
      If currentElement.Name <> GetType(GeneralNotificationLink).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(GeneralNotificationLink).Name, currentElement.Name))
      End If

      Return New GeneralNotificationLink(provider) With
        {
          .GeneralNotificationLinkId = SerializableObject.GetInteger(currentElement, "generalNotificationLinkId"),
          .Name = SerializableObject.GetString(currentElement, "name"),
          .NotificationId = SerializableObject.GetInteger(currentElement, "notificationId"),
          .Link = SerializableObject.GetString(currentElement, "link")
        }
    End Function

    Public Shared Function InUse(ByVal provider As Provider, ByVal GeneralNotificationLinkId As Integer) As Boolean
      ' An id of 0 counts as not in use and skips the provider entirely; any other id, negatives
      ' included, goes to the store.
      If GeneralNotificationLinkId = Nothing Then
        Return False
      Else
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If
        Return provider.GeneralNotificationLink.InUse(GeneralNotificationLinkId)
      End If
    End Function

    ''' <summary>
    ''' Unlike LoadById and InUse there is no zero shortcut, so the provider is always required. The
    ''' link id, name and owning notification id are passed through unchanged for the store to
    ''' judge.
    ''' </summary>
    Public Shared Function CheckName(ByVal provider As Provider, ByVal GeneralNotificationLinkId As Integer, ByVal name As String, ByVal notificationId As Integer) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.GeneralNotificationLink.CheckName(GeneralNotificationLinkId, name, notificationId)
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Sub Delete()
      ' Deletes by the current GeneralNotificationLinkId through the provider captured at
      ' construction.
      Me.Provider.GeneralNotificationLink.Delete(Me.GeneralNotificationLinkId)
    End Sub

    Public Function Save() As Integer
      ' Hands the whole object to the store and returns the integer it reports.
      Return Me.Provider.GeneralNotificationLink.Save(Me)
    End Function

#End Region

  End Class

End Namespace
