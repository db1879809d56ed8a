' Keeps one document record of a named batch, with its import and approval flags, its assignment
' to a user or group, the scanning station and an optional exception text. All persistence goes
' through Shared members, which check the provider and then call Provider.MailRoomBatchDocument;
' there are no instance save or load methods. ToXml writes all nineteen properties as attributes,
' and FromXml reads the same names back without presence checks, so the two attribute lists must
' stay in step.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model
  Public Class MailRoomBatchDocument
    Inherits GartaNiaObject
    ''' <summary>
    ''' No properties are set here, so Created stays at the Date default and IsExceptionRecord at
    ''' False until they are filled.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' With no access modifier, this and the other unmarked Shared members are Public. Create
    ''' rejects a null provider with ArgumentNullException, while the other Shared members use
    ''' ArgumentException.
    ''' </summary>
    Shared Function Create(provider As Provider) As MailRoomBatchDocument
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Dim ret As New MailRoomBatchDocument(provider)
      Return ret
    End Function

    ''' <summary>
    ''' Reload throws NotImplementedException, so this type must not be reloaded through the base
    ''' class.
    ''' </summary>
    Public Overrides Sub Reload()
      Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' The object is passed to the provider as given; it is not checked for Nothing here.
    ''' </summary>
    Shared Sub Save(provider As Provider, mailroomBatchDocument As MailRoomBatchDocument)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is Nothing")
      End If
      provider.MailRoomBatchDocument.Save(mailroomBatchDocument)
    End Sub

    ''' <summary>
    ''' Provider is the third parameter but is not forwarded. The four strings reach the provider in
    ''' the order batchName, scanningStation, batchGuid, exceptionString, so swapping positional
    ''' arguments would store them under the wrong fields.
    ''' </summary>
    Public Shared Sub SaveException(ByVal batchName As String, ByVal scanningStation As String, ByVal provider As Provider, ByVal batchGuid As String, ByVal exceptionString As String)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is Nothing")
      End If
      provider.MailRoomBatchDocument.SaveException(batchName, scanningStation, batchGuid, exceptionString)
    End Sub
    ''' <summary>
    ''' Returns the list from the provider's LoadUnassigned call.
    ''' </summary>
    Shared Function LoadUnapproved(provider As Provider) As GartaNiaObjectList(Of MailRoomBatchDocument)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is Nothing")
      End If
      Return provider.MailRoomBatchDocument.LoadUnassigned()
    End Function
    Shared Function LoadDistributed(provider As Provider) As GartaNiaObjectList(Of MailRoomBatchDocument)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is Nothing")
      End If
      Return provider.MailRoomBatchDocument.LoadDistributed()
    End Function

    ''' <summary>
    ''' The id is forwarded with no zero or range check, unlike the id-based members of the other
    ''' model types.
    ''' </summary>
    Shared Sub Delete(provider As Provider, id As Integer)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is Nothing")
      End If
      provider.MailRoomBatchDocument.Delete(id)
    End Sub

    Public Property Id As Integer
    Public Property BatchName As String
    Public Property DocumentId As Integer
    Public Property Imported As Boolean
    Public Property Approved As Boolean
    Public Property AssignedTo As String
    Public Property ProgressString As String
    Public Property Created As Date
    Public Property MailRoomType As MailRoomBarcodeType
    Public Property AssignedToUserId As Integer
    Public Property AssignedToGroupId As Integer
    Public Property AssignedToString As String
    Public Property FolderName As String
    Public Property BatchGuid As String
    Public Property DocumentTitle As String
    Public Property ScanningStation As String
    Public Property OperatorId As Integer
    Public Property ExceptionString As String
    ''' <summary>
    ''' Defaults to False; FromXml overwrites it from the isExceptionRecord attribute.
    ''' </summary>
    Public Property IsExceptionRecord As Boolean = False

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "id", Id)
      SetAttribute(currentElement, "batchName", BatchName)
      SetAttribute(currentElement, "documentId", DocumentId)
      SetAttribute(currentElement, "imported", Imported)
      SetAttribute(currentElement, "approved", Approved)
      SetAttribute(currentElement, "assignedTo", AssignedTo)
      SetAttribute(currentElement, "progressString", ProgressString)
      SetAttribute(currentElement, "created", Created)
      ' The attribute is spelled mailroomType in both ToXml and FromXml, so changing the name in
      ' one place stops the other from matching it.
      SetAttribute(currentElement, "mailroomType", MailRoomType)
      SetAttribute(currentElement, "assignedToUserId", AssignedToUserId)
      SetAttribute(currentElement, "assignedToGroupId", AssignedToGroupId)
      SetAttribute(currentElement, "assignedToString", AssignedToString)
      SetAttribute(currentElement, "folderName", FolderName)
      SetAttribute(currentElement, "batchGuid", BatchGuid)
      SetAttribute(currentElement, "documentTitle", DocumentTitle)
      SetAttribute(currentElement, "scanningStation", ScanningStation)
      SetAttribute(currentElement, "operatorId", OperatorId)
      SetAttribute(currentElement, "exceptionString", ExceptionString)
      SetAttribute(currentElement, "isExceptionRecord", IsExceptionRecord)

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, currentElement As XmlElement) As MailRoomBatchDocument
      If (currentElement.Name <> GetType(MailRoomBatchDocument).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(MailRoomBatchDocument).Name, currentElement.Name))
      End If

      ' Every attribute is read unconditionally, unlike FileTypeFolder's optional ones.
      ' MailRoomType gets its integer by implicit enum conversion with no range check, and Created
      ' is read through GetDate.
      Dim ret As New MailRoomBatchDocument(provider) With {
        .Id = SerializableObject.GetInteger(currentElement, "id"),
        .BatchName = SerializableObject.GetString(currentElement, "batchName"),
        .DocumentId = SerializableObject.GetInteger(currentElement, "documentId"),
        .Imported = SerializableObject.GetBoolean(currentElement, "imported"),
        .Approved = SerializableObject.GetBoolean(currentElement, "approved"),
        .AssignedTo = SerializableObject.GetString(currentElement, "assignedTo"),
        .ProgressString = SerializableObject.GetString(currentElement, "progressString"),
        .Created = SerializableObject.GetDate(currentElement, "created"),
        .MailRoomType = SerializableObject.GetInteger(currentElement, "mailroomType"),
        .AssignedToUserId = SerializableObject.GetInteger(currentElement, "assignedToUserId"),
        .AssignedToGroupId = SerializableObject.GetInteger(currentElement, "assignedToGroupId"),
        .AssignedToString = SerializableObject.GetString(currentElement, "assignedToString"),
        .FolderName = SerializableObject.GetString(currentElement, "folderName"),
        .BatchGuid = SerializableObject.GetString(currentElement, "batchGuid"),
        .DocumentTitle = SerializableObject.GetString(currentElement, "documentTitle"),
        .ScanningStation = SerializableObject.GetString(currentElement, "scanningStation"),
        .OperatorId = SerializableObject.GetInteger(currentElement, "operatorId"),
        .ExceptionString = SerializableObject.GetString(currentElement, "exceptionString"),
        .IsExceptionRecord = SerializableObject.GetBoolean(currentElement, "isExceptionRecord")
        }
      Return ret
    End Function
  End Class
End Namespace
