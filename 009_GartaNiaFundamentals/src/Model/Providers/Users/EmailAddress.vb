' Abstract contract for email addresses belonging to a record in a table. It covers loading by
' owner, by id list or the primary one; loading addresses of users with a module permission;
' saving one or a list; deleting; and testing by address type. Write members share the optional
' logEntryId and ByRef logEntryDataId pair, and the base parses both XML forms.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Users
  Public MustInherit Class EmailAddress
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.EmailAddress)

    ''' <summary>
    ''' loadAddressType defaults to False, so callers that omit it get the load without that flag
    ''' set.
    ''' </summary>
    Public MustOverride Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer, Optional ByVal loadAddressType As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.EmailAddress)
    ''' <summary>
    ''' Function is a Visual Basic keyword, hence Enums.[Function]. The result is a list of plain
    ''' Strings rather than EmailAddress objects.
    ''' </summary>
    Public MustOverride Function LoadForUsersWithModulePermission(ByVal functionId As Enums.[Function]) As GartaNiaObjectList(Of String)
    Public MustOverride Function Save(ByVal emailAddress As GartaNia.Fundamentals.Model.Users.EmailAddress, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
    Public MustOverride Sub Delete(ByVal recordId As Integer, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
    Public MustOverride Function ExistByType(ByVal emailAddressTypeId As Integer) As Boolean
    ''' <summary>
    ''' The list is saved under one owning TableId and parent id, with the same optional log pair as
    ''' Save and Delete.
    ''' </summary>
    Public MustOverride Sub SaveList(ByVal parentType As Enums.TableId, ByVal parentId As Integer, ByVal list As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.EmailAddress), Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
    Public MustOverride Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNia.Fundamentals.Model.Users.EmailAddress
    Public MustOverride Function LoadByIdList(ByVal userIdList As String, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.EmailAddress)

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Users.EmailAddress
      Return GartaNia.Fundamentals.Model.Users.EmailAddress.FromXml(Provider, currentElement)
    End Function

    Public Overrides Function FromUserFriendlyXml(ByVal currentElement As XmlElement, ByVal version As String) As GartaNia.Fundamentals.Model.Users.EmailAddress
      Return GartaNia.Fundamentals.Model.Users.EmailAddress.FromUserFriendlyXml(Me.Provider, currentElement, version)
    End Function

  End Class

End Namespace
