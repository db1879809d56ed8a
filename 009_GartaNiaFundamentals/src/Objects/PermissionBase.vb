' Holds the fields shared by GroupPermission and UserPermission: the target table and record, the
' role, whether access is allowed, and who created it and when, plus display names and inheritance
' details. ToXml and FromXml map each property to a lowercase attribute. Each subclass calls the
' base ToXml and FromXml first and then handles its own single id attribute.
Namespace Objects
  Public MustInherit Class PermissionBase
    Inherits ObjectBase

    Public Property Id As Integer
    Public Property TableId As Enums.TableId
    Public Property RecordId As Integer
    Public Property RoleId As Integer
    Public Property Allow As Boolean
    Public Property TransactionUserId As Integer
    Public Property Created As DateTime
    ''' <summary>
    ''' Reports Created in local time without shifting a value already marked Local. For a UTC or
    ''' Unspecified value on a machine at UTC+2, 10:00 becomes 12:00.
    ''' </summary>
    Public ReadOnly Property Created_LocalTime As DateTime
      Get
        Dim Result As DateTime
        If Me.Created.Kind = DateTimeKind.Local Then
          Result = Me.Created
        Else
          Result = Me.Created.ToLocalTime
        End If
        Return Result
      End Get
    End Property
    Public Property CreatedBy As Integer
    Public Property [Explicit] As Boolean
    ''' <summary>
    ''' These text properties start as empty strings rather than Nothing, and FromXml replaces them
    ''' with whatever GetAttributeValue returns.
    ''' </summary>
    Public Property InheritedName As String = ""
    Public Property InheritedType As Enums.TableId
    Public Property IsInherited As Boolean
    Public Property RoleName As String = ""
    Public Property Name As String = ""
    Public Property CreatedByName As String = ""
    Public Property CreatedBy_DisplayName As String

    Public Overloads Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ToXml = MyBase.ToXml(parentElement)

      SetAttributeValue(ToXml, "id", Me.Id)
      SetAttributeValue(ToXml, "tableid", Me.TableId)
      SetAttributeValue(ToXml, "recordid", Me.RecordId)
      SetAttributeValue(ToXml, "roleid", Me.RoleId)
      ' CInt(True) is -1 in Visual Basic, so Math.Abs turns the flag into 1 for True and 0 for
      ' False. The explicit and isinherited flags below use the same form, and FromXml reads them
      ' with GetAttributeValueBoolean.
      SetAttributeValue(ToXml, "allow", Math.Abs(CInt(Me.Allow)))
      SetAttributeValue(ToXml, "transactionuserid", Me.TransactionUserId)
      ' The "u" format does not convert the value to UTC. It writes the clock reading as it is,
      ' with a trailing Z, so a Local value is converted to UTC first. Unspecified is taken as UTC,
      ' as in Created_LocalTime.
      SetAttributeValue(ToXml, "created", If(Me.Created.Kind = DateTimeKind.Local, Me.Created.ToUniversalTime(), Me.Created).ToString("u"))
      SetAttributeValue(ToXml, "createdby", Me.CreatedBy)
      SetAttributeValue(ToXml, "createdByDisplayName", Me.CreatedBy_DisplayName)
      SetAttributeValue(ToXml, "explicit", Math.Abs(CInt(Me.Explicit)))
      SetAttributeValue(ToXml, "inheritedname", Me.InheritedName)
      SetAttributeValue(ToXml, "inheritedtype", Me.InheritedType)
      SetAttributeValue(ToXml, "isinherited", Math.Abs(CInt(Me.IsInherited)))
      SetAttributeValue(ToXml, "name", Me.Name)
      SetAttributeValue(ToXml, "rolename", Me.RoleName)
      SetAttributeValue(ToXml, "createdbyname", Me.CreatedByName)
      SetAttributeValue(ToXml, "createdByDisplayName", Me.CreatedBy_DisplayName)
    End Function

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)

      Id = GetAttributeValueInteger(currentElement, "id")
      ' The integer is converted implicitly to the TableId enum, and inheritedtype below is
      ' handled the same way.
      TableId = GetAttributeValueInteger(currentElement, "tableid")
      RecordId = GetAttributeValueInteger(currentElement, "recordid")
      RoleId = GetAttributeValueInteger(currentElement, "roleid")
      Allow = GetAttributeValueBoolean(currentElement, "allow")
      TransactionUserId = GetAttributeValueInteger(currentElement, "transactionuserid")
      ' The Kind of the date that GetAttributeValueDate returns decides how Created_LocalTime and
      ' ToXml treat this value.
      Created = GetAttributeValueDate(currentElement, "created")
      CreatedBy = GetAttributeValueInteger(currentElement, "createdby")
      CreatedBy_DisplayName = GetAttributeValue(currentElement, "createdByDisplayName")
      [Explicit] = GetAttributeValueBoolean(currentElement, "explicit")
      InheritedName = GetAttributeValue(currentElement, "inheritedname")
      InheritedType = GetAttributeValueInteger(currentElement, "inheritedtype")
      IsInherited = GetAttributeValueBoolean(currentElement, "isinherited")
      Name = GetAttributeValue(currentElement, "name")
      RoleName = GetAttributeValue(currentElement, "rolename")
      CreatedByName = GetAttributeValue(currentElement, "createdbyname")
    End Sub

    ''' <summary>
    ''' The XML constructor calls FromXml after this. Because FromXml is overridable, the subclass
    ''' override runs and also reads its extra attribute.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(xmlElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub
  End Class
End Namespace
