' Models one e-mail address attached to a parent record, which is identified by TableId and
' RecordId. Its type is lazy-loaded from EmailAddressTypeId through the provider. Plain properties
' are serialized as attributes by ToXml and FromXml, with the type nested when it is present,
' while the version 1.0 "user friendly" form puts the address text in a child element and omits
' the type. Persistence and queries go through Provider.EmailAddress. Save writes the returned id
' back into the object, and LoadByParent runs its query on a per-call clone of a web-service
' provider, which is disposed afterwards.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Enums

Namespace Model.Users
Public Class EmailAddress
    Inherits GartaNiaObject

    ''' <summary>
    ''' Checks the provider here, because the Friend constructor passes it through unchecked.
    ''' </summary>
    Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As EmailAddress
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        Return New EmailAddress(provider)
    End Function

#Region "Properties"

    Private _TableId As TableId
    Public Property TableId As TableId
        Get
            Return _TableId
        End Get
        Set(value As TableId)
            _TableId = value
        End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(value As Integer)
            _RecordId = value
        End Set
    End Property

    Private _EmailAddressId As Integer
    Public Property EmailAddressId As Integer
        Get
            Return _EmailAddressId
        End Get
        Set(value As Integer)
            _EmailAddressId = value
        End Set
    End Property

    ''' <summary>
    ''' Limit published for callers; the Address setter stores strings of any length.
    ''' </summary>
    Public Const AddressMaxLength As Integer = 255
    Private _Address As String
    ''' <summary>
    ''' Unlike Address.Street, this getter does not replace Nothing, so callers must allow for a
    ''' null address.
    ''' </summary>
    Public Property Address As String
        Get
            Return _Address
        End Get
        Set
            _Address = Value
        End Set
    End Property

    Private _EmailAddressTypeId As Integer
    Public Property EmailAddressTypeId As Integer
        Get
            Return _EmailAddressTypeId
        End Get
        Set
            _EmailAddressTypeId = Value
        End Set
    End Property

    Private _Primary As Boolean
    Public Property [Primary] As Boolean
        Get
            Return _Primary
        End Get
        Set
            _Primary = Value
        End Set
    End Property

    Private _EmailAddressType As AddressBook.EmailAddressType
    Public Property EmailAddressType As AddressBook.EmailAddressType
        Get
            ' Loads the type on the first read and caches it; a Nothing result is retried on the
            ' next read, and changing EmailAddressTypeId later does not clear the cache.
            If _EmailAddressType Is Nothing Then
                _EmailAddressType = Me.Provider.EmailAddressType.LoadById(_EmailAddressTypeId)
            End If
            Return _EmailAddressType
        End Get
        Set
            _EmailAddressType = Value
        End Set
    End Property

    Public ReadOnly Property TypeName As String
        Get
            ' Reading the property triggers the lazy load, and only then is the backing field's
            ' Name resolved through Label.GetLabel; an unresolved type gives an empty string.
            If EmailAddressType IsNot Nothing Then
                Return Label.GetLabel(Me._EmailAddressType.Name, Me.Provider)
            Else
                Return ""
            End If
        End Get
    End Property

    Private _Synced As Boolean
    Public Property Synced As Boolean
        Get
            Return _Synced
        End Get
        Set(value As Boolean)
            _Synced = value
        End Set
    End Property

    ''' <summary>
    ''' Not part of either XML shape, so it does not survive serialization.
    ''' </summary>
    Private _ApplicationName As String = String.Empty
    Public Property ApplicationName() As String
        Get
            Return _ApplicationName
        End Get
        Set(value As String)
            _ApplicationName = value
        End Set
    End Property

#End Region

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

        Dim ThisElement As XmlElement = MyBase.ToXml(parentElement)

        ' TableId is written as an integer so FromXml can cast it back to the enum.
        SetAttribute(ThisElement, "address", Me.Address)
        SetAttribute(ThisElement, "emailAddressId", EmailAddressId)
        SetAttribute(ThisElement, "emailAddressTypeId", EmailAddressTypeId)
        SetAttribute(ThisElement, "primary", [Primary])
        SetAttribute(ThisElement, "recordId", RecordId)
        SetAttribute(ThisElement, "tableId", CInt(TableId))
        SetAttribute(ThisElement, "synced", Synced)

        ' Uses the backing field so serializing never calls the provider; the type is nested only
        ' when it was already loaded or assigned.
        If Me._EmailAddressType IsNot Nothing Then
            Me._EmailAddressType.ToXml(ThisElement, "emailAddressType")
        End If

        Return ThisElement

    End Function

    ''' <summary>
    ''' Keeps ids and flags as attributes and writes only the address text as a child element; the
    ''' type is omitted, so objects read from this form load it lazily.
    ''' </summary>
    Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement

        Dim ThisElement As XmlElement = MyBase.ToUserFriendlyXmlVersion1_0(parentElement)

        SetAttribute(ThisElement, "emailAddressId", EmailAddressId)
        SetAttribute(ThisElement, "emailAddressTypeId", EmailAddressTypeId)
        SetAttribute(ThisElement, "primary", [Primary])
        SetAttribute(ThisElement, "recordId", RecordId)
        SetAttribute(ThisElement, "tableId", CInt(TableId))
        SetAttribute(ThisElement, "synced", Synced)

        AddSimpleElement(ThisElement, "address", Me.Address)

        Return ThisElement

    End Function

    ''' <summary>
    ''' Accepts the element without checking its tag name. It reads the attributes written by ToXml
    ''' and always assigns whatever EmailAddressType.FromXml returns for a child named
    ''' emailAddressType. If that is Nothing, the getter falls back to loading by id.
    ''' </summary>
    Public Shared Function FromXml(provider As GartaNia.Fundamentals.Model.Provider, currentElement As XmlElement) As EmailAddress

        Dim obj As New EmailAddress(provider)

        obj.Address = SerializableObject.GetString(currentElement, "address")
        obj.EmailAddressId = SerializableObject.GetInteger(currentElement, "emailAddressId")
        obj.EmailAddressTypeId = SerializableObject.GetInteger(currentElement, "emailAddressTypeId")
        obj.[Primary] = SerializableObject.GetBoolean(currentElement, "primary")
        obj.RecordId = SerializableObject.GetInteger(currentElement, "recordId")
        obj.TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), Enums.TableId)
        obj._EmailAddressType = AddressBook.EmailAddressType.FromXml(provider, currentElement, "emailAddressType")

        ' XML without a synced attribute is read as not synced instead of being passed to
        ' GetBoolean.
        If currentElement.HasAttribute("synced") Then
            obj.Synced = SerializableObject.GetBoolean(currentElement, "synced")
        Else
            obj.Synced = False
        End If

        Return obj

    End Function

    ''' <summary>
    ''' Finds the first child of parentElement named name and reads its first child as the e-mail
    ''' element. It returns at the first match that has a child, and returns Nothing when there is
    ''' no such match.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentElement As XmlElement, ByVal name As String) As EmailAddress
        If parentElement.HasChildNodes Then
            For Each Node As XmlNode In parentElement.ChildNodes
                If Node.Name = name Then
                    Dim currentElement = TryCast(Node, XmlElement)
                    If currentElement IsNot Nothing Then
                        If currentElement.FirstChild IsNot Nothing Then

                            Dim emailAddressElement As XmlElement = TryCast(currentElement.FirstChild, XmlElement)

                            Dim obj As New EmailAddress(provider)

                            obj.Address = SerializableObject.GetString(emailAddressElement, "address")
                            obj.EmailAddressId = SerializableObject.GetInteger(emailAddressElement, "emailAddressId")
                            obj.EmailAddressTypeId = SerializableObject.GetInteger(emailAddressElement, "emailAddressTypeId")
                            obj.[Primary] = SerializableObject.GetBoolean(emailAddressElement, "primary")

                            If emailAddressElement.HasAttribute("synced") Then
                                obj.Synced = SerializableObject.GetBoolean(emailAddressElement, "synced")
                            Else
                                obj.Synced = False
                            End If

                            obj.RecordId = SerializableObject.GetInteger(emailAddressElement, "recordId")
                            obj.TableId = CType(SerializableObject.GetInteger(emailAddressElement, "tableId"), Enums.TableId)
                            obj._EmailAddressType = AddressBook.EmailAddressType.FromXml(provider, emailAddressElement, "emailAddressType")

                            Return obj
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Shared Function FromUserFriendlyXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As XmlElement, ByVal version As String) As EmailAddress

        Dim ret As EmailAddress

        ' Only version "1.0" can be parsed; every other value raises NotImplementedException.
        Select Case version
            Case "1.0"
                ret = FromUserFriendlyXmlVersion1_0(provider, currentElement)
            Case Else
                Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(EmailAddress).Name & """ in  version " & version)
        End Select

        Return ret

    End Function

    Protected Shared Function FromUserFriendlyXmlVersion1_0(provider As GartaNia.Fundamentals.Model.Provider, currentElement As XmlElement) As EmailAddress

        Dim ret As New EmailAddress(provider)

        ' The address comes from a child element, while the ids and flags come from attributes,
        ' matching ToUserFriendlyXmlVersion1_0; synced is read without checking that it exists.
        ret.Address = SerializableObject.GetString(currentElement("address"))
        ret.EmailAddressId = SerializableObject.GetInteger(currentElement, "emailAddressId")
        ret.EmailAddressTypeId = SerializableObject.GetInteger(currentElement, "emailAddressTypeId")
        ret.Primary = SerializableObject.GetBoolean(currentElement, "primary")
        ret.Synced = SerializableObject.GetBoolean(currentElement, "synced")
        ret.RecordId = SerializableObject.GetInteger(currentElement, "recordId")
        ret.TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), Enums.TableId)

        Return ret
    End Function

    ''' <summary>
    ''' Typed wrapper over the base Clone; CType raises InvalidCastException if the base returns an
    ''' object of another type.
    ''' </summary>
    Public Overloads Function Clone() As EmailAddress
        Return CType(MyBase.Clone(), EmailAddress)
    End Function

    Public Function Save() As Integer
        ' Stores the id returned by the provider, so a newly saved object can be deleted or saved
        ' again under its persisted key; that same id is returned to the caller.
        Me.EmailAddressId = Me.Provider.EmailAddress.Save(Me, 0, 0)
        Return Me.EmailAddressId
    End Function

    Public Overrides Sub Reload()
        ' Methods does nothing for this class/object.
    End Sub

    ''' <summary>
    ''' A non-positive record id returns Nothing instead of an empty list. loadAddressType is passed
    ''' through unchanged, and the query runs either on the clone or on the caller's provider.
    ''' </summary>
    Public Shared Function LoadByParent(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal tableId As TableId, ByVal recordId As Integer, Optional ByVal loadAddressType As Boolean = False) As GartaNiaObjectList(Of EmailAddress)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        If recordId <= 0 Then Return Nothing

        ' Kopi af providers's - men da provider (i ovenstående distruktion) ikke bliver distrueret, sluttes
        ' forbindelsen til databasen/webservicen. Derfor klones provideren og smides væk inden kaldet frigives.

        Dim clonedProvider As GartaNia.Fundamentals.Model.Provider = Nothing
        ' Only web-service providers are cloned; any other provider is used directly and left
        ' open.
        If TypeOf provider Is Providers.WebService.Provider Then
            clonedProvider = CType(provider, Providers.WebService.Provider).Clone
        End If

        Dim ret As GartaNiaObjectList(Of EmailAddress)

        ' The Finally block disposes the clone even when the load throws, so each call releases at
        ' most one clone; an exception propagates, so ret is never returned unassigned.
        Try
            If clonedProvider IsNot Nothing Then
                ret = clonedProvider.EmailAddress.LoadByParent(tableId, recordId, loadAddressType)
            Else
                ret = provider.EmailAddress.LoadByParent(tableId, recordId, loadAddressType)
            End If
        Finally
            ' Smid den evt. clonede provider (1 stk. per kald).
            If clonedProvider IsNot Nothing Then clonedProvider.Dispose()
            clonedProvider = Nothing
        End Try

        Return ret
    End Function

    Public Sub Delete()
        Me.Provider.EmailAddress.Delete(Me._EmailAddressId, 0, 0)
    End Sub

    ''' <summary>
    ''' Checks if any Email Address exist with this type.
    ''' </summary>
    Public Shared Function ExistByType(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal emailAddressTypeId As Integer) As Boolean
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

        Return provider.EmailAddress.ExistByType(emailAddressTypeId)
    End Function

    ''' <summary>
    ''' Loads e-mail addresses for all users that has selected functionality as an "module" permission.
    ''' </summary>
    ''' <param name="provider">Provider object used to create DAL connection.</param>
    ''' <param name="functionId">Only one Email Enum is allowed.</param>
    Public Shared Function LoadForUsersWithModulePermission(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal functionId As Enums.[Function]) As GartaNiaObjectList(Of String)
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' Values that are not a named member of the enum return Nothing without calling the
        ' provider; a combination of flag values that is not itself a named member also counts as
        ' undefined.
        If System.Enum.IsDefined(GetType(Enums.[Function]), functionId) = False Then Return Nothing

        Return provider.EmailAddress.LoadForUsersWithModulePermission(functionId)
    End Function

    ''' <summary>
    ''' Returns the primary EmailAddress for the selected RecordId (ContactId, CompanyId, ProjectId).
    ''' </summary>
    ''' <param name="provider">Provider object used to create DAL connection.</param>
    ''' <param name="recordId">Id of the record.</param>
    ''' <param name="tableId">One of the enumerations used to seperate company data from project detail data.</param>
    ''' <returns>EmailAddress or nothing if not found.</returns>
    Public Shared Function LoadPrimaryByContactId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal recordId As Integer, ByVal tableId As TableId) As EmailAddress
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' A non-positive record id means "not found" and skips the provider call.
        If recordId <= 0 Then Return Nothing

        Return provider.EmailAddress.LoadPrimaryByContactId(recordId, tableId)
    End Function

    ''' <summary>
    ''' Friend visibility leaves Create, the FromXml overloads and provider loads as the ways for
    ''' outside code to obtain instances.
    ''' </summary>
    Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
