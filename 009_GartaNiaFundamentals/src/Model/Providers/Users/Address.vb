' Abstract contract for addresses owned by a record in some table: load by owner, by id list or
' the primary one, save, delete, and test whether any exists for an address type. Save and Delete
' accept optional log ids, and the base parses both the plain XML form and the versioned
' user-friendly form.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Users
  Public MustInherit Class Address
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.Address)

    Public MustOverride Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address)
    ''' <summary>
    ''' logEntryId defaults to 0 when omitted. logEntryDataId is ByRef, so an implementation may
    ''' write a value back into the caller's variable, and a caller that omits it loses that value.
    ''' </summary>
    Public MustOverride Sub Save(ByVal address As GartaNia.Fundamentals.Model.Users.Address, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
    Public MustOverride Sub Delete(ByVal recordId As Integer, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
    Public MustOverride Function ExistByType(ByVal addressTypeId As Integer) As Boolean
    Public MustOverride Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNia.Fundamentals.Model.Users.Address
    Public MustOverride Function LoadByIdList(ByVal userIdList As String, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Address)

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Users.Address
      Return GartaNia.Fundamentals.Model.Users.Address.FromXml(Provider, currentElement)
    End Function

    Public Overrides Function FromUserFriendlyXml(ByVal currentElement As XmlElement, ByVal version As String) As GartaNia.Fundamentals.Model.Users.Address
      Return GartaNia.Fundamentals.Model.Users.Address.FromUserFriendlyXml(Me.Provider, currentElement, version)
    End Function

  End Class

End Namespace
