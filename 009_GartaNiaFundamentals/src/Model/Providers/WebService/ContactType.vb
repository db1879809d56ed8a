' Sends contact-type operations to a web service and filters some results on the client. LoadAll,
' LoadAllAllowed, LoadById and LoadByIdString each answer from SharedOfflineProvider when
' CacheExists is true. Otherwise the last three build on LoadAll, so a single LoadAllContactType
' job feeds them and the filtering by id or permission happens locally. LoadAllInUse and
' LoadAllReferenced have their own server jobs and skip the cache. Null server replies become
' Nothing for lists, 0 for Save, True for CheckName and False for InUse.
Namespace Model.Providers.WebService
  Public Class ContactType
    Inherits Model.Providers.AddressBook.ContactType

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      If CacheExists Then
        Return SharedOfflineProvider.ContactType.LoadAll
      End If

      Dim request As New Provider.Request
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadAllContactType, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.ContactType)
        Return GartaNiaObjectList(Of Model.AddressBook.ContactType).FromXmlString(
                      Me.Provider.ContactType, r.ToString())
      End If
    End Function

    Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      If CacheExists Then
        Return SharedOfflineProvider.ContactType.LoadAllAllowed()
      End If

      Dim cts As GartaNiaObjectList(Of Model.AddressBook.ContactType) = LoadAll()
      If cts IsNot Nothing Then
        ' Permission filtering applies only when Contact.ArePermissionsAllowed is true; otherwise
        ' every loaded type is returned unchanged.
        If Model.AddressBook.Contact.ArePermissionsAllowed = True Then
          ' Walking from the end stops RemoveAt from shifting items not yet visited: with 3 items,
          ' removing index 2 and then 1 leaves index 0 in place and checked.
          For i As Integer = cts.Count - 1 To 0 Step -1
            If cts(i).HasPermission = False Then cts.RemoveAt(i)
          Next
        End If
      End If
      Return cts
    End Function

    Public Overrides Function LoadAllInUse() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim request As New Provider.Request
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadAllInUseContactType, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.ContactType)
        Return GartaNiaObjectList(Of Model.AddressBook.ContactType).FromXmlString(
                      Me.Provider.ContactType, r.ToString())
      End If
    End Function

    Public Overrides Function LoadById(contactTypeId As Integer) As Model.AddressBook.ContactType
      If CacheExists Then
        Return SharedOfflineProvider.ContactType.LoadById(contactTypeId)
      End If

      Dim cts As GartaNiaObjectList(Of Model.AddressBook.ContactType) = LoadAll()
      ' Both the Count test and First filter the list on ContactTypeId. If several items share the
      ' id, the first in list order is returned, and no match gives Nothing.
      If cts IsNot Nothing AndAlso
         cts.Where(Function(t) t.ContactTypeId = contactTypeId).Count <> 0 Then
        Return cts.Where(Function(t) t.ContactTypeId = contactTypeId).First
      End If
      Return Nothing
    End Function

    Public Overrides Function Save(contactType As Model.AddressBook.ContactType) As Integer
      Dim request As New Provider.Request
      request.Parameters.Add("contactType", contactType.ToXmlString)
      Dim r = WebServiceProvider.Execute(Enums.Job.SaveContactType, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Return CType(r.ToString(), Integer)
      End If
    End Function

    Public Overrides Function CheckName(contactTypeId As Integer, description As String) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("contactTypeId", contactTypeId)
      request.Parameters.Add("description", description)
      Dim r = WebServiceProvider.Execute(Enums.Job.CheckContactTypeName, request)
      ' A null reply counts as True for this name check, whereas InUse below treats a null reply
      ' as False.
      If r.ServerReturnedNull Then
        Return True
      Else
        Return CType(r.ToString(), Boolean)
      End If
    End Function

    Public Overrides Function InUse(contactTypeId As Integer) As Boolean
      Dim request As New Provider.Request
      request.Parameters.Add("contactTypeId", contactTypeId)
      Dim r = WebServiceProvider.Execute(Enums.Job.CheckContactType, request)
      If r.ServerReturnedNull Then
        Return False
      Else
        Return CType(r.ToString(), Boolean)
      End If
    End Function

    Public Overrides Sub Delete(contactTypeId As Integer)
      Dim request As New Provider.Request
      request.Parameters.Add("contactTypeId", contactTypeId)
      WebServiceProvider.Execute(Enums.Job.DeleteContactType, request)
    End Sub

    Public Overrides Function LoadAllReferenced(contactId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim request As New Provider.Request
      request.Parameters.Add("contactId", contactId)
      ' The checkPermissions flag is only forwarded to the server, and no filtering is done here
      ' on the returned list.
      request.Parameters.Add("checkPermissions", checkPermissions)
      Dim r = WebServiceProvider.Execute(Enums.Job.LoadAllReferencedContactType, request)
      If r.ServerReturnedNull Then
        Return Nothing
      Else
        Dim c As New GartaNiaObjectList(Of Model.AddressBook.ContactType)
        Return GartaNiaObjectList(Of Model.AddressBook.ContactType).FromXmlString(
                      Me.Provider.ContactType, r.ToString())
      End If
    End Function

    Public Overrides Function LoadByIdString(contactTypeString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
      If CacheExists Then
        Return SharedOfflineProvider.ContactType.LoadByIdString(contactTypeString)
      End If

      Dim cts As GartaNiaObjectList(Of Model.AddressBook.ContactType) = LoadAll()
      ' Without permissions in force, or when no list was loaded, the full LoadAll result is
      ' returned and contactTypeString is ignored.
      If cts IsNot Nothing AndAlso Model.AddressBook.Contact.ArePermissionsAllowed = True Then
        Dim allowedCts As New List(Of Integer)
        Dim ctId As Integer
        ' The string is a space-separated list of ids. Tokens that are not integers, including
        ' empty tokens from repeated spaces, are skipped, so "3 7 x" allows ids 3 and 7.
        For Each ct As String In contactTypeString.Split(" ")
          If Integer.TryParse(ct, ctId) = True Then
            allowedCts.Add(ctId)
          End If
        Next
        ' Types whose Id is not in the allowed set are removed, working back to front for the same
        ' index reason as in LoadAllAllowed.
        For i As Integer = cts.Count - 1 To 0 Step -1
          If allowedCts.Contains(cts(i).Id) = False Then cts.RemoveAt(i)
        Next
      End If
      Return cts
    End Function

  End Class
End Namespace
