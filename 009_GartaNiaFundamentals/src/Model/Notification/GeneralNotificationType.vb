' Holds a named general notification type and wraps the provider's GeneralNotificationType store.
' Shared helpers check their arguments before delegating creation, loading, usage checks and name
' checks, while Save and Delete use the instance's own provider. ToXml and FromXml round-trip the
' id and name as attributes.
Namespace Model.Notification

  Public Class GeneralNotificationType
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

    Private _GeneralNotificationTypeId As Integer
    Public Property GeneralNotificationTypeId() As Integer
      Get
        Return _GeneralNotificationTypeId
      End Get
      Set(ByVal value As Integer)
        _GeneralNotificationTypeId = value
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

#End Region

#Region "Methods"

    Public Shared Function Create(ByVal provider As Provider) As GeneralNotificationType
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return New GeneralNotificationType(provider)
    End Function

    ''' <summary>
    ''' There is no id to check here, so only a missing provider is rejected.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of GeneralNotificationType)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.GeneralNotificationType.LoadAll()
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal generalNotificationTypeId As Integer) As GeneralNotificationType
      ' An id of 0 equals Nothing for an Integer and returns Nothing without touching the
      ' provider; negative ids throw ArgumentOutOfRangeException once the provider has been
      ' checked.
      If generalNotificationTypeId = Nothing Then
        Return Nothing
      Else
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If
        If generalNotificationTypeId <= 0 Then
          Throw New ArgumentOutOfRangeException("generalNotificationTypeId", generalNotificationTypeId, "The parameter has the value of 0 or below")
        End If
        Return provider.GeneralNotificationType.LoadById(generalNotificationTypeId)
      End If
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim returnElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' These attribute names are the ones FromXml reads back.
      SetAttribute(returnElement, "generalNotificationTypeId", Me.GeneralNotificationTypeId)
      SetAttribute(returnElement, "name", Me.Name)

      Return returnElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As GeneralNotificationType
      ' Rejects elements whose tag isn't the class name, reporting the expected and actual tags.
      If currentElement.Name <> GetType(GeneralNotificationType).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(GeneralNotificationType).Name, currentElement.Name))
      End If

      Return New GeneralNotificationType(provider) With
        {
          .GeneralNotificationTypeId = SerializableObject.GetInteger(currentElement, "generalNotificationTypeId"),
          .Name = SerializableObject.GetString(currentElement, "name")
        }
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function InUse(ByVal provider As Provider, ByVal generalNotificationTypeId As Integer) As Boolean
      ' Follows the same zero rule as LoadById: 0 returns False, and any other id, including a
      ' negative one, is passed to the store.
      If generalNotificationTypeId = Nothing Then
        Return False
      Else
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If
        Return provider.GeneralNotificationType.InUse(generalNotificationTypeId)
      End If
    End Function

    ''' <summary>
    ''' Takes no notification id, unlike GeneralNotificationLink.CheckName. The type id and name go
    ''' to the store as given, and the provider is required even for id 0.
    ''' </summary>
    Public Shared Function CheckName(ByVal provider As Provider, ByVal generalNotificationTypeId As Integer, ByVal name As String) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.GeneralNotificationType.CheckName(generalNotificationTypeId, name)
    End Function

    Public Sub Delete()
      ' Deletes by the current GeneralNotificationTypeId, so an unsaved object passes its default
      ' id of 0 to the store.
      Me.Provider.GeneralNotificationType.Delete(Me.GeneralNotificationTypeId)
    End Sub

    Public Function Save() As Integer
      ' Passes the whole object to the store and returns the integer result it gives back.
      Return Me.Provider.GeneralNotificationType.Save(Me)
    End Function

#End Region

  End Class

End Namespace
