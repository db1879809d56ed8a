' Links a notification to one record in another table. For documents, files, companies and
' persons, a subclass also carries the loaded record. ToXml writes the link attributes and, when
' the instance is the matching subclass with its payload set, nests that payload. FromXml reads
' tableId first to decide which subclass to build, then fills the common fields. Loading, saving
' and deleting all go through Provider.NotificationReference, with LoadById, LoadByParent and
' LoadByNotification as the read paths.
Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.Notification

  Public Class NotificationReference
    Inherits GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub


    Private _NotificationReferenceId As Integer
    Public Property NotificationReferenceId() As Integer
      Get
        Return _NotificationReferenceId
      End Get
      Set(ByVal value As Integer)
        _NotificationReferenceId = value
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

    Private _TableId As Enums.TableId
    Public Property TableId() As Enums.TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As Enums.TableId)
        _TableId = value
      End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Public Shared Function Create(ByVal provider As Provider) As NotificationReference
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New NotificationReference(provider)

    End Function

    ''' <summary>
    ''' Id 0 returns Nothing before the provider is checked, so LoadById(Nothing, 0) does not throw.
    ''' A negative id such as -5 throws ArgumentOutOfRangeException, so only positive ids reach the
    ''' provider.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal NotificationReferenceId As Integer) As NotificationReference
      If NotificationReferenceId = 0 Then
        Return Nothing
      End If

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      If NotificationReferenceId <= 0 Then
        Throw New ArgumentOutOfRangeException("NotificationReferenceId", NotificationReferenceId, "The parameter has the value of 0 or below")
      End If
      Return provider.NotificationReference.LoadById(NotificationReferenceId)
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(result, "notificationId", NotificationId)
      SetAttribute(result, "notificationReferenceId", NotificationReferenceId)
      SetAttribute(result, "recordId", RecordId)
      SetAttribute(result, "tableId", TableId)
      ' The table id and the runtime type must agree: for a plain NotificationReference with
      ' TableId Documents, TryCast gives Nothing and nothing is nested. A subclass whose payload
      ' is still Nothing writes only the four attributes.
      Select Case TableId
        Case Enums.TableId.Documents
          Dim documentReference = TryCast(Me, DocumentReference)
          If documentReference IsNot Nothing AndAlso documentReference.Document IsNot Nothing Then
            documentReference.Document.ToXml(result, "document")
          End If
        Case Enums.TableId.Files
          Dim fileReference = TryCast(Me, FileReference)
          If fileReference IsNot Nothing AndAlso fileReference.File IsNot Nothing Then
            fileReference.File.ToXml(result, "file")
          End If
        ' Company and Person payloads are written through their own ToXml without a child name,
        ' while documents and files pass "document" and "file".
        Case Enums.TableId.Company
          Dim companyReference = TryCast(Me, CompanyReference)
          If companyReference IsNot Nothing AndAlso companyReference.Company IsNot Nothing Then
            companyReference.Company.ToXml(result)
          End If
        Case Enums.TableId.Person
          Dim personReference = TryCast(Me, PersonReference)
          If personReference IsNot Nothing AndAlso personReference.Person IsNot Nothing Then
            personReference.Person.ToXml(result)
          End If
      End Select


      Return result
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NotificationReference
      ' Starts as a plain NotificationReference. The Select replaces it with a subclass only for
      ' the four handled table ids, so any other id keeps the base type.
      Dim result = New NotificationReference(provider)

      Dim referenceTableId As Enums.TableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)

      Select Case referenceTableId
        Case Enums.TableId.Documents
          result = New DocumentReference(provider)
          Dim documentReference = TryCast(result, DocumentReference)
          If documentReference IsNot Nothing Then
            documentReference.Document = Document.FromXml(provider, currentElement, "document")
          End If
        Case Enums.TableId.Files
          result = New FileReference(provider)
          Dim fileReference = TryCast(result, FileReference)
          If fileReference IsNot Nothing Then
            fileReference.File = File.FromXml(provider, currentElement, "file")
          End If
        Case Enums.TableId.Company
          result = New CompanyReference(provider)
          Dim companyReference = TryCast(result, CompanyReference)
          If companyReference IsNot Nothing Then
            ' CType throws InvalidCastException if the part read under "company" is some other
            ' Part type. The person branch behaves the same way with PersonPart.
            companyReference.Company = CType(Part.Part.FromXml(provider, currentElement, "company"), CompanyPart)
          End If
        Case Enums.TableId.Person
          result = New PersonReference(provider)
          Dim personReference = TryCast(result, PersonReference)
          If personReference IsNot Nothing Then
            personReference.Person = CType(Part.Part.FromXml(provider, currentElement, "person"), PersonPart)
          End If
      End Select

      ' The common fields are set after the subclass is chosen, so they land on the final object.
      ' TableId is read again and overwrites whatever the subclass constructor set.
      result.NotificationId = GetInteger(currentElement, "notificationId")
      result.NotificationReferenceId = GetInteger(currentElement, "notificationReferenceId")
      result.RecordId = GetInteger(currentElement, "recordId")
      result.TableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)

      Return result
    End Function


    ''' <summary>
    ''' Empty override: Reload does not refresh from the store.
    ''' </summary>
    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Passes only NotificationReferenceId to the provider, so the id must already be set, for
    ''' example by loading, for the intended entry to be deleted.
    ''' </summary>
    Public Sub Delete()
      Provider.NotificationReference.Delete(Me.NotificationReferenceId)
    End Sub

    ''' <summary>
    ''' Returns the integer that the provider's Save gives back.
    ''' </summary>
    Public Function Save() As Integer
      Return Provider.NotificationReference.Save(Me)
    End Function

    ''' <summary>
    ''' Provider lookup keyed by table and record id, the reverse direction of LoadByNotification.
    ''' </summary>
    Public Shared Function LoadByParent(ByVal provider As Provider, ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of NotificationReference)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.NotificationReference.LoadByParent(tableId, recordId)
    End Function

    ''' <summary>
    ''' Unlike LoadById, a notificationId of 0 is not short-circuited and goes to the provider.
    ''' </summary>
    Public Shared Function LoadByNotification(ByVal provider As Provider, ByVal notificationId As Integer) As GartaNiaObjectList(Of NotificationReference)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.NotificationReference.LoadByNotification(notificationId)
    End Function

  End Class

End Namespace
