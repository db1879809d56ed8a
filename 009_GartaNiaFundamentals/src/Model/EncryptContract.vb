' Describes an encryption contract record: id, name, checksum, active flag, creator and key, plus
' the AllowCache and AllowToXml flags. Loading goes through the provider's EncryptContract store
' after argument checks, while Create only builds an empty object for the given provider. ToXml
' and FromXml write and read the same ten attributes, and Created_LocalTime converts between the
' stored Created value and local time.
Imports System.Xml

Namespace Model
  Public Class EncryptContract
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Id of the empty contract; LoadById rejects ids of zero or below, so this id cannot be loaded
    ''' through it.
    ''' </summary>
    Public Const EMPTYCONTRACT_ID As Integer = 0
    Public Property EncryptContractId As Integer

    Public Const NameMaxLength As Integer = 30
    Public Property Name As String

    Public Property CheckSum As Integer

    Public Property Active As Boolean

    Public Property Created As Date

    Public Property CreatedBy As Integer

    Public Property CreatedBy_DisplayName As String

    ''' <summary>
    ''' Reads convert Created to local time, and writes convert back with ToUniversalTime, so
    ''' setting a local value stores its UTC equivalent; a value whose Kind is already Utc is stored
    ''' unchanged.
    ''' </summary>
    Public Property Created_LocalTime As Date
      Get
        Return Created.ToLocalTime
      End Get
      Set(value As Date)
        Created = value.ToUniversalTime
      End Set
    End Property

    Public Property [Key] As String

    Public Property AllowCache As Boolean
    Public Property AllowToXml As Boolean

    Public Shared Function Create(provider As Provider) As EncryptContract
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New EncryptContract(provider)
    End Function

    Public Shared Function LoadById(provider As Provider, encryptContractId As Integer) As EncryptContract
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If encryptContractId <= 0 Then Throw New ArgumentOutOfRangeException("encryptContractId", encryptContractId, "The parameter have a value above 0")
      Return provider.EncryptContract.LoadById(encryptContractId)
    End Function

    Public Overrides Sub Reload()

    End Sub

    ''' <summary>
    ''' Never returns Nothing: a null result from the store is replaced by an empty list, so callers
    ''' can iterate directly.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of EncryptContract)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Dim result = provider.EncryptContract.LoadAll
      If result Is Nothing Then result = New GartaNiaObjectList(Of EncryptContract)
      Return result
    End Function

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim element = MyBase.ToXml(parentElement)
      Me.SetAttribute(element, "encryptContractId", Me.EncryptContractId)
      Me.SetAttribute(element, "name", Me.Name)
      Me.SetAttribute(element, "checkSum", Me.CheckSum)
      Me.SetAttribute(element, "active", Me.Active)
      ' Created is written as stored; the local-time property is not serialized.
      Me.SetAttribute(element, "created", Me.Created)
      Me.SetAttribute(element, "createdBy", Me.CreatedBy)
      Me.SetAttribute(element, "createdBy_DisplayName", Me.CreatedBy_DisplayName)
      Me.SetAttribute(element, "key", Me.[Key])
      Me.SetAttribute(element, "allowCache", Me.AllowCache)
      Me.SetAttribute(element, "allowToXML", Me.AllowToXml)
      Return element
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As EncryptContract
      If currentElement.Name <> GetType(EncryptContract).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(EncryptContract).Name}. Was {currentElement.Name}.")
      End If

      Return New EncryptContract(provider) With {
        .EncryptContractId = GetInteger(currentElement, "encryptContractId"),
        .Name = GetString(currentElement, "name"),
        .CheckSum = GetInteger(currentElement, "checkSum"),
        .Active = GetBoolean(currentElement, "active"),
        .Created = GetDate(currentElement, "created"),
        .CreatedBy = GetInteger(currentElement, "createdBy"),
        .CreatedBy_DisplayName = GetString(currentElement, "createdBy_DisplayName"),
        .Key = GetString(currentElement, "key"),
        .AllowCache = GetBoolean(currentElement, "allowCache"),
        .AllowToXml = GetBoolean(currentElement, "allowToXML")
      }
    End Function

    ''' <summary>
    ''' Shadows the base Clone to return the copy typed as EncryptContract, so callers need no cast.
    ''' </summary>
    Public Shadows Function Clone() As EncryptContract
      Return DirectCast(MyBase.Clone, EncryptContract)
    End Function

  End Class
End Namespace
