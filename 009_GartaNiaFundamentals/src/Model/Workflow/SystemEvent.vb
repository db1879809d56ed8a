Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Workflow

  ''' <summary>
  ''' One event the system can raise, tied to a table by TableId. The constructor is private, so
  ''' instances come only from Create or FromXml.
  ''' </summary>
  Public Class SystemEvent
    Inherits GartaNiaObject

#Region " Supported System Events"
    ''' <summary>
    ''' Members have explicit, non-contiguous numbers. Give new members unused numbers and leave
    ''' existing ones unchanged. Any integer stored or compared elsewhere means whichever member
    ''' holds that number.
    ''' </summary>
    Public Enum SupportedSystemEvent
      None = 0

#Region "Documents"
      ''' <summary>
      ''' When a document is created using a template.
      ''' </summary>
      OnDocumentCreatedByTemplate = 1
      ''' <summary>
      ''' When a document is uploaded.
      ''' </summary>
      OnDocumentCreatedByUpload = 2
      ''' <summary>
      ''' When a document is created using the Outlook add-in from an email or calendar event.
      ''' </summary>
      OnDocumentCreatedByOutlook = 4
      ''' <summary>
      ''' When a document is trashed.
      ''' </summary>
      OnDocumentTrashed = 5
      ''' <summary>
      ''' When a document is updated
      ''' </summary>
      OnDocumentUpdated = 7
      ''' <summary>
      ''' When a document is checked in(An approval action).
      ''' </summary>
      OnDocumentCheckIn = 8
      ''' <summary>
      ''' When a document draft is checked in.
      ''' </summary>
      OnDocumentDraftCheckedIn = 9
      ''' <summary>
      ''' When a document is checked in for publish.
      ''' </summary>
      OnDocumentPublishCheckedIn = 10
#End Region

#Region "Projects"
      ''' <summary>
      ''' When a project is created
      ''' </summary>
      OnProjectCreated = 12
      ''' <summary>
      ''' When a project is updated
      ''' </summary>
      OnProjectUpdated = 13
#End Region

#Region "Companies"
      ''' <summary>
      ''' When a company is created
      ''' </summary>
      OnCompanyCreated = 16
      ''' <summary>
      ''' When a company is updated
      ''' </summary>
      OnCompanyUpdated = 17
      ''' <summary>
      ''' When a company contact/company link is created or deleted
      ''' </summary>
      OnCompanyContactListChanged = 20
#End Region

#Region "Contacts"
      ''' <summary>
      ''' When a contact is created
      ''' </summary>
      OnContactCreated = 21
      ''' <summary>
      ''' When a contact is updated
      ''' </summary>
      OnContactUpdated = 22
#End Region

#Region "Forms"
      ''' <summary>
      ''' When a form is created.
      ''' </summary>
      OnFormCreated = 25
      ''' <summary>
      ''' When a form is updated.
      ''' </summary>
      OnFormPropertiesChanged = 26
#End Region

#Region "Tasks"
      ''' <summary>
      ''' When a task is created
      ''' </summary>
      OnTaskCreated = 29
      ''' <summary>
      ''' When a task is updated
      ''' </summary>
      OnTaskUpdated = 30
#End Region

#Region "4.7.3"
      ''' <summary>
      ''' When a document is signed
      ''' </summary>
      OnDocumentSigned = 33
      ''' <summary>
      ''' When a case is discarded
      ''' </summary>
      OnCaseDiscarded = 34
      ''' <summary>
      ''' When a document is discarded
      ''' </summary>
      OnDocumentDiscarded = 35


#End Region

#Region "4.8.0"
      ''' <summary>
      ''' When a form is signed
      ''' </summary>
      OnFormSigned = 36
#End Region
    End Enum
#End Region

    Private _SystemEventId As Integer
    Public Property SystemEventId() As Integer
      Get
        Return _SystemEventId
      End Get
      Set(Value As Integer)
        _SystemEventId = Value
      End Set
    End Property

    ''' <summary>
    ''' The setter accepts any length, so callers check against this limit themselves.
    ''' </summary>
    Public Const SystemNameMaxLength As Integer = 100
    Private _SystemName As String
    Public Property SystemName() As String
      Get
        Return _SystemName
      End Get
      Set(Value As String)
        _SystemName = Value
      End Set
    End Property

    Private _Description As String
    Public Property Description() As String
      Get
        Return _Description
      End Get
      Set(Value As String)
        _Description = Value
      End Set
    End Property

    Private _TableId As TableId
    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(Value As TableId)
        _TableId = Value
      End Set
    End Property


    Private Sub New(provider As Provider)
      MyBase.New(provider)
      'No initialization
    End Sub

    ''' <summary>
    ''' Nothing is reloaded, and the object keeps whatever values it was given.
    ''' </summary>
    Public Overloads Overrides Sub Reload()
      'No object to reload
    End Sub

    Public Shared Function Create(provider As Provider) As SystemEvent
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim obj As New SystemEvent(provider)
      Return obj
    End Function

    ''' <summary>
    ''' Throws ArgumentNullException for a null provider. The returned integer comes straight from
    ''' the provider.
    ''' </summary>
    Public Shared Function Save(provider As Provider, systemEvent As SystemEvent) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.SystemEvent.Save(systemEvent)
    End Function

    Public Shared Sub Delete(provider As Provider, id As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.SystemEvent.Delete(id)
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SystemEvent)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.SystemEvent.LoadAll()
    End Function

#Region "Serializable"
    ''' <summary>
    ''' TableId is written as its integer value, and FromXml casts that integer back. The attribute
    ''' names here and in FromXml must stay the same on both sides.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "systemEventId", SystemEventId)
      SetAttribute(element, "systemName", SystemName)
      SetAttribute(element, "description", Description)
      SetAttribute(element, "tableId", CInt(TableId))

      Return element
    End Function

    Public Shared Function FromXml(provider As Provider, ByVal currentElement As XmlElement) As SystemEvent
      ' The element name must equal the class name exactly. Any other element is rejected before
      ' its attributes are read.
      If currentElement.Name <> GetType(SystemEvent).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SystemEvent).Name, currentElement.Name))
      End If

      Dim systemEvent As New SystemEvent(provider)
      systemEvent.SystemEventId = GetInteger(currentElement, "systemEventId")
      systemEvent.SystemName = GetString(currentElement, "systemName")
      systemEvent.Description = GetString(currentElement, "description")
      ' CType does not check that the integer is a defined TableId, so an unknown number comes
      ' through as is.
      systemEvent.TableId = CType(GetInteger(currentElement, "tableId"), GartaNia.Fundamentals.Enums.TableId)
      Return systemEvent
    End Function

#End Region
  End Class
End Namespace
