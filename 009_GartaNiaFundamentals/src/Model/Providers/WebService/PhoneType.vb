' Supplies phone types from the web service, or from SharedOfflineProvider whenever CacheExists is
' true. In server mode, LoadById searches the untranslated LoadAll result. LoadByTableId trims the
' translated LoadAll result by each type's show flag, and LoadPhoneTypeByOutlookAlias picks from
' that trimmed list. Saves, deletes, in-use and name or Outlook type checks always go to the
' server, with parameters named per job and reply text converted to the return type.
Namespace Model.Providers.WebService
  Public Class PhoneType
    Inherits AddressBook.PhoneType

    ''' <summary>
    ''' Gives the inherited Provider under the web-service type so Execute can be called on it.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return Provider
      End Get
    End Property

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType)
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.PhoneType.LoadAll(translateLabels)
      Else ' Server mode
        Dim Request As New Provider.Request
        ' The request always asks for untranslated names. Each name is passed through
        ' Label.GetLabel locally only when translateLabels is True.
        Request.Parameters.Add("translateLabels", False)
        Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.PhoneType_LoadAll, Request)
        If Response.ServerReturnedNull Then
          Return Nothing
        Else
          Dim phoneTypes As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType)
          phoneTypes = GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType).FromXmlString(Me.Provider.PhoneType, Response.ToString)
          If Not phoneTypes Is Nothing Then
            If translateLabels Then
              For Each phoneType As Fundamentals.Model.AddressBook.PhoneType In phoneTypes
                phoneType.Name = GartaNia.Fundamentals.Label.GetLabel(phoneType.Name, Me.Provider)
              Next
            End If
          End If
          Return phoneTypes
        End If
      End If

    End Function

    Public Overrides Function LoadById(ByVal PhoneTypeId As Integer) As Fundamentals.Model.AddressBook.PhoneType
      If CacheExists Then ' Offline mode
        ' Offline, the offline provider's LoadById answers directly and no web service job runs.
        Return SharedOfflineProvider.PhoneType.LoadById(PhoneTypeId)
      Else ' Server mode
        ' Although there is a loadById method it is much faster to first get all items from the cache and serach through them. (only one webservice call)
        Dim phoneTypes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType) = LoadAll(False)
        ' Returns the first phone type with the matching id, so among duplicates the one earliest
        ' in the list wins. A null list or no match returns Nothing.
        If phoneTypes IsNot Nothing AndAlso phoneTypes.Where(Function(t) t.PhoneTypeId = PhoneTypeId).Count > 0 Then
          Return phoneTypes.Where(Function(t) t.PhoneTypeId = PhoneTypeId).First
        Else
          Return Nothing
        End If
      End If
    End Function

    Public Overrides Function Save(ByVal phoneType As Fundamentals.Model.AddressBook.PhoneType) As Integer
      Dim Request As New Provider.Request
      Request.Parameters.Add("phoneType", phoneType.ToXmlString)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.PhoneType_Save, Request)
      ' On a null reply Nothing is returned, which becomes 0 for an Integer result. Otherwise the
      ' reply text is converted to Integer.
      If Response.ServerReturnedNull Then
        Return Nothing
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Sub SaveList(ByVal phoneTypeList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType))
      Dim Request As New Provider.Request
      ' One request carries the whole list as an XML string, so the server saves it in a single
      ' job.
      Request.Parameters.Add("phoneTypeList", phoneTypeList.ToXmlString)
      WebServiceProvider.Execute(Enums.Job.PhoneType_SaveList, Request)
    End Sub

    Public Overrides Sub Delete(ByVal phoneTypeId As Integer)
      Dim Request As New Provider.Request
      Request.Parameters.Add("phoneTypeId", phoneTypeId.ToString)
      WebServiceProvider.Execute(Enums.Job.PhoneType_DeleteById, Request)
    End Sub

    Public Overrides Function InUse(ByVal phoneTypeId As Integer) As Boolean
      Dim Request As New Provider.Request
      ' The id goes out as text here and in Delete and CheckName, but as an integer in
      ' CheckOutlookType.
      Request.Parameters.Add("phoneTypeId", phoneTypeId.ToString)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.PhoneType_InUse, Request)
      If Response.ServerReturnedNull Then
        Return False
      Else
        Return Response.ToString
      End If
    End Function

    ''' <summary>
    ''' Runs the name-check job for this id and name. A null reply is taken as False, and otherwise
    ''' the reply text is converted to Boolean.
    ''' </summary>
    Public Overrides Function CheckName(ByVal phoneTypeId As Integer, ByVal Name As String) As Boolean
      Dim Request As New Provider.Request
      Request.Parameters.Add("phoneTypeId", phoneTypeId.ToString)
      Request.Parameters.Add("name", Name)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.PhoneType_CheckName, Request)
      If Response.ServerReturnedNull Then
        Return False
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Fundamentals.Model.AddressBook.PhoneType.OutlookPhoneType, ByVal onShowBitMask As Integer) As Boolean
      Dim Request As New Provider.Request
      Request.Parameters.Add("id", id)
      ' The enum is converted to its Integer value before sending. A null reply is treated as
      ' False.
      Request.Parameters.Add("type", CInt(type))
      Request.Parameters.Add("onShowBitMask", onShowBitMask)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.PhoneType_OutlookType_Check, Request)
      If Response.ServerReturnedNull Then
        Return False
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Function LoadPhoneTypeByOutlookAlias(ByVal outlookPhoneType As Fundamentals.Model.AddressBook.PhoneType.OutlookPhoneType, ByVal tableId As Enums.TableId) As Fundamentals.Model.AddressBook.PhoneType
      If CacheExists Then
        Return SharedOfflineProvider.PhoneType.LoadPhoneTypeByOutlookAlias(outlookPhoneType, tableId)
      Else
        ' Searching LoadByTableId's result limits matches to types shown on that table, with
        ' translated names. The first type whose OutlookType matches is returned, and no match
        ' gives Nothing.
        Dim phoneTypes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType) = LoadByTableId(tableId)
        If phoneTypes IsNot Nothing AndAlso phoneTypes.Where(Function(t) t.OutlookType = outlookPhoneType).Count > 0 Then
          Return phoneTypes.Where(Function(t) t.OutlookType = outlookPhoneType).First
        Else
          Return Nothing
        End If
      End If
    End Function

    Public Overrides Function LoadByTableId(ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType)
      If CacheExists Then
        Return SharedOfflineProvider.PhoneType.LoadByTableId(tableId)
      Else
        ' Starts from LoadAll(True), so the kept items carry translated names. Nothing from
        ' LoadAll is returned unchanged.
        Dim phoneTypes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.PhoneType) = LoadAll(True)
        If Not phoneTypes Is Nothing Then
          ' Iterating from the end keeps RemoveAt safe: in a list of four, removing index 3 and
          ' then 1 never moves index 2 or 0 before they are checked.
          For i As Integer = phoneTypes.Count - 1 To 0 Step -1
            ' CompanyTable keeps items with ShowOnCompany, PersonalAddressbook those with
            ' ShowOnPerson, and UsersTable those with ShowOnUser. Any other table id leaves the
            ' list whole.
            Select Case tableId
              Case Enums.TableId.CompanyTable
                If Not phoneTypes(i).ShowOnCompany Then
                  phoneTypes.RemoveAt(i)
                End If
              Case Enums.TableId.PersonalAddressbook
                If Not phoneTypes(i).ShowOnPerson Then
                  phoneTypes.RemoveAt(i)
                End If
              Case Enums.TableId.UsersTable
                If Not phoneTypes(i).ShowOnUser Then
                  phoneTypes.RemoveAt(i)
                End If
            End Select
          Next
        End If
        Return phoneTypes
      End If
    End Function

  End Class
End Namespace
