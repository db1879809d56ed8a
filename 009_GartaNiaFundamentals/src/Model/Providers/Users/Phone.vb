' Abstract contract for phone numbers owned by a record in a table: load by owner, by id list or
' the primary one, save and delete, with optional log ids on writes. The base parses both the
' plain XML form and the versioned user-friendly form through the Phone model's own methods.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Users
  Public MustInherit Class Phone
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.Phone)

    Public MustOverride Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)
    ''' <summary>
    ''' logEntryId defaults to 0, and logEntryDataId is ByRef, so an implementation can hand a value
    ''' back through the caller's variable. Delete below takes the same pair.
    ''' </summary>
    Public MustOverride Function Save(ByVal phone As GartaNia.Fundamentals.Model.Users.Phone, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
    Public MustOverride Sub Delete(ByVal recordId As Integer, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
    Public MustOverride Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNia.Fundamentals.Model.Users.Phone
    Public MustOverride Function LoadByIdList(ByVal userIdList As String, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Users.Phone
      Return GartaNia.Fundamentals.Model.Users.Phone.FromXml(Provider, currentElement)
    End Function

    Public Overrides Function FromUserFriendlyXml(ByVal currentElement As XmlElement, ByVal version As String) As GartaNia.Fundamentals.Model.Users.Phone
      Return GartaNia.Fundamentals.Model.Users.Phone.FromUserFriendlyXml(Me.Provider, currentElement, version)
    End Function

  End Class

End Namespace
