' Records one audit entry: a create, edit or delete action on a shipment or message record, with
' the creating user and a UTC timestamp. Create stamps the provider's user and Date.UtcNow, and
' the shared Save builds, fills and saves an entry in one call. Created is held in UTC, and
' Created_LocalTime converts in both directions. ToXml leaves out zero or unset fields but always
' writes the object type and action, which FromXml then reads without checking for them.
Namespace Model.DigitalPost

  Public Class Log
    Inherits GartaNiaObject

    Public Sub New(provider As Provider)
      MyBase.New(provider)
      Me.Id = 0
      ' Assigning Nothing to a Date gives Date.MinValue, which ToXml treats as unset.
      Me.Created = Nothing
      Me.CreatedBy = 0
      Me.RecordId = 0
    End Sub

    Public Shared Function Create(provider As Provider) As Log
      Dim logEntry As New Log(provider)

      ' provider.UserId is read without a null check, so a null provider throws here, before the
      ' check in Save is reached.
      logEntry.CreatedBy = provider.UserId
      logEntry.Created = Date.UtcNow

      Return logEntry
    End Function

    Public Property Id As Integer

    Public Property Created As Date

    Public Property Created_LocalTime As Date
      Get
        ' Values made by Date.UtcNow have Kind Utc and are converted. A value with Kind
        ' Unspecified is treated as UTC, and one with Kind Local is returned unchanged.
        Return Created.ToLocalTime
      End Get
      Set(value As Date)
        ' ToUniversalTime treats a value with Kind Unspecified as local time before converting it.
        Created = value.ToUniversalTime
      End Set
    End Property

    Public Property CreatedBy As Integer
    Public Overrides ReadOnly Property IsNewObject() As Boolean
      Get
        ' An Id of 0 means the entry has not been given an Id yet. This matches ToXml, which
        ' leaves out an Id of 0.
        Return Me.Id = 0
      End Get
    End Property
    Public Property ObjectType As ObjectTypeEnum
    Public Property RecordId As Integer
    Public Property LogAction As LogActionEnum
    Public Enum LogActionEnum
      ''' <summary>
      ''' Written to "lA" as the integers 1, 2 and 3.
      ''' </summary>
      Create = &H1
      Edit = &H2
      Delete = &H3
    End Enum
    Public Enum ObjectTypeEnum
      Shipment = 1
      Message = 2
    End Enum

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement
      element = MyBase.ToXml(parentElement)

      If Me.Id <> 0 Then
        SetAttribute(element, "id", Me.Id)
      End If
      If Created <> Nothing Then
        SetAttribute(element, "c", Me.Created)
      End If
      If Me.CreatedBy <> 0 Then
        SetAttribute(element, "cBy", Me.CreatedBy)
      End If

      ' Always written, even as 0 when ObjectType was never set.
      SetAttribute(element, "oT", CInt(Me.ObjectType))

      If Me.RecordId <> 0 Then
        SetAttribute(element, "rI", Me.RecordId)
      End If

      SetAttribute(element, "lA", CInt(Me.LogAction))

      Return element
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Log
      Dim logEntry As Log

      If currentElement.Name <> GetType(Log).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Log).Name, currentElement.Name))

      logEntry = New Log(provider)

      If currentElement.HasAttribute("id") Then
        logEntry.Id = SerializableObject.GetInteger(currentElement, "id")
      End If
      If currentElement.HasAttribute("c") Then
        logEntry.Created = SerializableObject.GetDate(currentElement, "c")
      End If
      If currentElement.HasAttribute("cBy") Then
        logEntry.CreatedBy = SerializableObject.GetInteger(currentElement, "cBy")
      End If
      ' oT and lA are read without HasAttribute checks because ToXml always writes both. Their
      ' integers are cast without a range check.
      logEntry.ObjectType = CType(SerializableObject.GetInteger(currentElement, "oT"), ObjectTypeEnum)
      If currentElement.HasAttribute("rI") Then
        logEntry.RecordId = SerializableObject.GetInteger(currentElement, "rI")
      End If
      logEntry.LogAction = CType(SerializableObject.GetInteger(currentElement, "lA"), LogActionEnum)

      Return logEntry
    End Function


    Public Function Save() As Integer
      ' Using the helper means a null provider raises an ArgumentNullException naming "Save"
      ' rather than a NullReferenceException.
      CheckProvider(Me.Provider, "Save")
      Return Me.Provider.DigitalPostLog.Save(Me)
    End Function

    ''' <summary>
    ''' For example, Save(provider, Message, 15, Edit) builds an entry with the current user, the
    ''' current UTC time, oT 2, rI 15 and lA 2, and returns the provider's result.
    ''' </summary>
    Public Shared Function Save(provider As Provider, objectType As ObjectTypeEnum, recordId As Integer, logAction As LogActionEnum) As Integer
      Dim logEntry As Log = Log.Create(provider)
      logEntry.ObjectType = objectType
      logEntry.RecordId = recordId
      logEntry.LogAction = logAction

      Return logEntry.Save()
    End Function

    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End Sub

  End Class

End Namespace
