' Supplies email address types from the web service, or from SharedOfflineProvider whenever
' CacheExists is true. In server mode the reads all go through LoadAll. LoadById searches its
' untranslated result, and LoadByTableId filters its translated result by the table's show flag.
' LoadEmailAddressTypeByOutlookAlias then searches LoadByTableId's output. Saves, deletes, name
' and Outlook type checks and the in-use test always call the server, send their arguments as
' named parameters and convert the reply text to the return type.
Namespace Model.Providers.WebService
  Public Class EmailAddressType
    Inherits AddressBook.EmailAddressType

    ''' <summary>
    ''' Exposes the inherited Provider as the web-service provider whose Execute runs each job.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
      Get
        Return Provider
      End Get
    End Property

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function LoadById(ByVal EmailAddressTypeId As Integer) As Fundamentals.Model.AddressBook.EmailAddressType
      ' In offline mode the lookup goes to the offline provider's own LoadById, with no server
      ' call.
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.EmailAddressType.LoadById(EmailAddressTypeId)
      Else ' Server mode
        ' Although there interrface has a loadById method it is much faster to first get all items from the cache and serach through them. (only one webservice call)
        Dim emailAddressTypes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType) = LoadAll(False)
        ' The first item whose id matches is returned, so with duplicate ids the earlier one in
        ' list order wins. A null list or no match gives Nothing.
        If emailAddressTypes IsNot Nothing AndAlso emailAddressTypes.Where(Function(t) t.EmailAddressTypeId = EmailAddressTypeId).Count > 0 Then
          Return emailAddressTypes.Where(Function(t) t.EmailAddressTypeId = EmailAddressTypeId).First
        Else
          Return Nothing
        End If
      End If
    End Function

    Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType)
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.EmailAddressType.LoadAll(translateLabels)
      Else ' Server mode
        Dim Request As New Provider.Request
        ' The server is always asked for untranslated names. When translateLabels is True they are
        ' translated afterwards, one Label.GetLabel call per item, using this provider.
        Request.Parameters.Add("translateLabels", False)
        Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.EmailAddressType_LoadAll, Request)
        If Response.ServerReturnedNull Then
          Return Nothing
        Else
          Dim emailAddressTypes As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType)
          emailAddressTypes = GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType).FromXmlString(Me.Provider.EmailAddressType, Response.ToString)
          If Not emailAddressTypes Is Nothing Then
            If translateLabels Then
              For Each emailAddressType As Fundamentals.Model.AddressBook.EmailAddressType In emailAddressTypes
                emailAddressType.Name = GartaNia.Fundamentals.Label.GetLabel(emailAddressType.Name, Me.Provider)
              Next
            End If
          End If
          Return emailAddressTypes
        End If
      End If
    End Function

    Public Overrides Function Save(ByVal emailAddressType As Fundamentals.Model.AddressBook.EmailAddressType) As Integer
      Dim Request As New Provider.Request
      Request.Parameters.Add("emailAddressType", emailAddressType.ToXmlString)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.EmailAddressType_Save, Request)
      ' A null reply returns Nothing, which an Integer function turns into 0. Otherwise the reply
      ' text is converted to the Integer returned.
      If Response.ServerReturnedNull Then
        Return Nothing
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Sub SaveList(ByVal emailAddressTypeList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType))
      Dim Request As New Provider.Request
      ' The whole list goes in one request as a single XML string, so one server job handles every
      ' item.
      Request.Parameters.Add("emailAddressTypeList", emailAddressTypeList.ToXmlString)
      WebServiceProvider.Execute(Enums.Job.EmailAddressType_SaveList, Request)
    End Sub

    Public Overrides Sub Delete(ByVal emailAddressTypeId As Integer)
      Dim Request As New Provider.Request
      ' The id is sent as text here, while the check and in-use jobs pass the integer as it is.
      Request.Parameters.Add("emailAddressTypeId", emailAddressTypeId.ToString)
      WebServiceProvider.Execute(Enums.Job.EmailAddressType_DeleteById, Request)
    End Sub

    ''' <summary>
    ''' Sends the id and name to the name-check job. A null reply counts as False, and any other
    ''' reply text is converted to Boolean.
    ''' </summary>
    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
      Dim Request As New Provider.Request
      Request.Parameters.Add("id", id)
      Request.Parameters.Add("name", name)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.EmailAddressType_Name_Check, Request)
      If Response.ServerReturnedNull Then
        Return False
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal onShowBitMask As Integer) As Boolean
      Dim Request As New Provider.Request
      Request.Parameters.Add("id", id)
      ' The enum is sent as its Integer value together with the bit mask. As with CheckName, a
      ' null reply means False.
      Request.Parameters.Add("type", CInt(type))
      Request.Parameters.Add("onShowBitMask", onShowBitMask)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.EmailAddressType_OutlookType_Check, Request)
      If Response.ServerReturnedNull Then
        Return False
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Function InUse(ByVal emailAddressTypeId As Integer) As Boolean
      Dim Request As New Provider.Request
      Request.Parameters.Add("emailAddressTypeId", emailAddressTypeId)
      Dim Response As Provider.Response = WebServiceProvider.Execute(Enums.Job.EmailAddressType_InUse, Request)
      ' A null reply reports the type as not in use.
      If Response.ServerReturnedNull Then
        Return False
      Else
        Return Response.ToString
      End If
    End Function

    Public Overrides Function LoadEmailAddressTypeByOutlookAlias(ByVal outlookEmailAddressType As Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal tableId As Enums.TableId) As Fundamentals.Model.AddressBook.EmailAddressType
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.EmailAddressType.LoadEmailAddressTypeByOutlookAlias(outlookEmailAddressType, tableId)
      Else ' Server Mode
        ' The search runs over LoadByTableId's output, so only types shown on that table can
        ' match, and their names are already translated. The first type with the matching
        ' OutlookType wins.
        Dim emailAddressTypes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType) = LoadByTableId(tableId)
        If emailAddressTypes IsNot Nothing AndAlso emailAddressTypes.Where(Function(t) t.OutlookType = outlookEmailAddressType).Count > 0 Then
          Return emailAddressTypes.Where(Function(t) t.OutlookType = outlookEmailAddressType).First
        Else
          Return Nothing
        End If
      End If
    End Function

    Public Overrides Function LoadByTableId(ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType)
      If CacheExists Then ' Offline mode
        Return SharedOfflineProvider.EmailAddressType.LoadByTableId(tableId)
      Else ' Server Mode
        ' The filtered list starts from LoadAll(True), so its names are translated; a null result
        ' is passed back as it is.
        Dim emailAddressTypes As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.EmailAddressType) = LoadAll(True)
        If Not emailAddressTypes Is Nothing Then
          ' Walks backwards so RemoveAt does not shift items not yet visited. With three items,
          ' removing index 2 and then 1 leaves index 0 where it was.
          For i As Integer = emailAddressTypes.Count - 1 To 0 Step -1
            ' An item stays only if the flag for the table is set: ShowOnCompany, ShowOnPerson or
            ' ShowOnUser. Any other table id removes nothing, so the full list comes back.
            Select Case tableId
              Case Enums.TableId.CompanyTable
                If Not emailAddressTypes(i).ShowOnCompany Then
                  emailAddressTypes.RemoveAt(i)
                End If
              Case Enums.TableId.PersonalAddressbook
                If Not emailAddressTypes(i).ShowOnPerson Then
                  emailAddressTypes.RemoveAt(i)
                End If
              Case Enums.TableId.UsersTable
                If Not emailAddressTypes(i).ShowOnUser Then
                  emailAddressTypes.RemoveAt(i)
                End If
            End Select
          Next
        End If
        Return emailAddressTypes
      End If
    End Function

  End Class
End Namespace
