' Loads and changes address types through the web service, with a shared offline copy used for
' reads. When CacheExists is true, every load method hands off to
' SharedOfflineProvider.AddressType and the web service is not called. Saves, deletes and the
' name, type and in-use checks always go to the web service. Without the cache, LoadById filters
' LoadAll(False), and LoadAddressTypeByOutlookAlias filters LoadByTableId, which in turn filters
' LoadAll(True). As a result, each uncached lookup costs one full load from the server.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
Public Class AddressType : Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.AddressType


#Region " Constructors "

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Casts the base Provider to the web service Provider type; another provider type makes CType
    ''' throw.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property
#End Region

#Region " LoadAll "
    ''' <summary>
    ''' The request always asks for untranslated names. When translateLabels is True, each Name is
    ''' then replaced locally with Label.GetLabel of that name, so the server never translates. On
    ''' the cached path the flag is passed through unchanged.
    ''' </summary>
    Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType)
        If Me.CacheExists Then
            Return SharedOfflineProvider.AddressType.LoadAll(translateLabels)
        Else
            Dim request As New Provider.Request
            request.Parameters.Add("translateLabels", False)

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressTypeLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType)
                returnValue = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType).FromXmlString(Me.Provider.AddressType, response.ToString())
                ' Translation is skipped when parsing produced Nothing, and that Nothing is
                ' returned as it is.
                If Not returnValue Is Nothing Then
                    If translateLabels Then
                        For Each addressTypeItem As GartaNia.Fundamentals.Model.AddressBook.AddressType In returnValue
                            addressTypeItem.Name = GartaNia.Fundamentals.Label.GetLabel(addressTypeItem.Name, Me.Provider)
                        Next
                    End If
                End If
                Return returnValue
            End If
        End If
    End Function
#End Region

#Region " LoadById "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Loads an GlobalAddressType for a specified ID
    ''' </summary>
    ''' <param name="addressTypeId">ID of the GlobalAddressType to load</param>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function LoadById(ByVal addressTypeId As Integer) As Fundamentals.Model.AddressBook.AddressType
        ' Without the cache, the lookup filters the untranslated full list, so names keep their
        ' stored form. Matches are counted first, then First takes the earliest in list order. For
        ' example, with ids 3, 5, 5 and a request for 5, the first of the two entries with id 5 is
        ' returned. No match, or a Nothing list, returns Nothing.
        If Me.CacheExists Then
            Return SharedOfflineProvider.AddressType.LoadById(addressTypeId)
        Else

            Dim addressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType) = LoadAll(False)
            If Not addressTypeList Is Nothing Then
                Dim l As Integer = (From t As GartaNia.Fundamentals.Model.AddressBook.AddressType In addressTypeList Where t.AddressTypeId = addressTypeId).Count
                If l <> 0 Then
                    Return (From t As GartaNia.Fundamentals.Model.AddressBook.AddressType In addressTypeList Where t.AddressTypeId = addressTypeId).First
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If
    End Function
#End Region

#Region " Save "
    ''' <summary>
    ''' Sends the type as XML and returns the reply text converted with CInt as the saved id, or 0
    ''' when the server returned null.
    ''' </summary>
    Public Overrides Function Save(ByVal addressType As Fundamentals.Model.AddressBook.AddressType) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("addressType", addressType.ToXmlString())
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressTypeSave, request)
        If response.ServerReturnedNull Then
            Return 0
        Else
            Return CInt(response.ToString)
        End If
    End Function

#End Region

#Region " SaveList "
    ''' <summary>
    ''' Serializes the whole list into a single request, so all items travel in one call. The reply
    ''' is not read.
    ''' </summary>
    Public Overrides Sub SaveList(ByVal addressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType))
        Dim request As New Provider.Request
        request.Parameters.Add("addressTypeList", addressTypeList.ToXmlString())
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressTypeSaveList, request)
    End Sub

#End Region

#Region " Delete "
    ''' <summary>
    ''' Unlike the other methods, this one sends the id as a string. The reply is not read.
    ''' </summary>
    Public Overrides Sub Delete(ByVal addressTypeId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("addressTypeId", addressTypeId.ToString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressTypeDel, request)
    End Sub

#End Region

#Region " CheckName "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Check if a GlobalAddressType with a given name already exists
    ''' </summary>
    ''' <param name="Name">Name to check</param>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function CheckName(ByVal id As Integer, ByVal Name As String) As Boolean
        ' Sends the id and the name and returns the server's Boolean answer, or False when the
        ' server returned null.
        Dim request As New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("name", Name)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressTypeCheckNameLoad, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString())
        End If
    End Function

#End Region

#Region " CheckOutlookType "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Check if a GlobalAddressType with a given type already exists
    ''' </summary>
    ''' <param name="type">Type to check</param>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Fundamentals.Model.AddressBook.AddressType.OutlookAddressType, ByVal onShowBitMask As Integer) As Boolean
        ' The enum goes over the wire as its Integer value, and onShowBitMask is passed unchanged.
        ' A null reply gives False.
        Dim request As New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("type", CInt(type))
        request.Parameters.Add("onShowBitMask", onShowBitMask)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressType_CheckOutlookTypeLoad, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

#End Region

#Region " CheckAddressTypeInUseXml "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Check if a GlobalAddressType already is used
    ''' </summary>
    ''' <param name="addressTypeId">Id to check</param>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function InUse(ByVal addressTypeId As Integer) As Boolean
        ' Returns the server's Boolean answer; a null reply gives False, which looks the same as
        ' not in use.
        Dim request As New Provider.Request
        request.Parameters.Add("addressTypeId", addressTypeId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AddressTypeInUse, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

#End Region

#Region " LoadAddressTypeByOutlookAlias "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Loads the GlobalAddressType for a specified Outlook address type
    ''' </summary>
    ''' <param name="outlookAddressType">Outlook address type of the GlobalAddressType to load</param>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function LoadAddressTypeByOutlookAlias(ByVal outlookAddressType As GartaNia.Fundamentals.Model.AddressBook.AddressType.OutlookAddressType, ByVal tableId As Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.AddressType
        ' Without the cache, only types shown on the given table can match, and their names are
        ' already translated because LoadByTableId loads with labels. The first type whose
        ' OutlookType equals the requested value is returned, or Nothing when there is none.
        If Me.CacheExists Then
            Return SharedOfflineProvider.AddressType.LoadAddressTypeByOutlookAlias(outlookAddressType, tableId)
        Else
            Dim addressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType) = LoadByTableId(tableId)
            If Not addressTypeList Is Nothing Then
                Dim l As Integer = (From t As GartaNia.Fundamentals.Model.AddressBook.AddressType In addressTypeList Where t.OutlookType = outlookAddressType).Count
                If l <> 0 Then
                    Return (From t As GartaNia.Fundamentals.Model.AddressBook.AddressType In addressTypeList Where t.OutlookType = outlookAddressType).First
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If
    End Function
#End Region

#Region " LoadByTableId "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Loads the GlobalAddressTypes shown on a specified table
    ''' </summary>
    ''' <param name="tableId">The table for which to load the AddressTypes</param>
    ''' <returns>The AddressTypes for the specified table</returns>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function LoadByTableId(ByVal tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType)
        ' Loads every type with translated names, then removes the ones not flagged for the table.
        ' Table ids other than company, person and user keep the full list.
        If Me.CacheExists Then
            Return SharedOfflineProvider.AddressType.LoadByTableId(tableId)
        Else
            Dim addressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType) = LoadAll(True)
            If Not addressTypeList Is Nothing Then
                ' The loop walks backwards so that RemoveAt only shifts items already visited.
                ' With four items, removing index 2 leaves indexes 0 and 1, which are still to be
                ' checked, in place.
                For I = addressTypeList.Count - 1 To 0 Step -1
                    Select Case tableId
                        Case Fundamentals.Enums.TableId.tblCompany
                            If Not addressTypeList(I).ShowOnCompany Then
                                addressTypeList.RemoveAt(I)
                            End If
                        Case Fundamentals.Enums.TableId.tblPerson
                            If Not addressTypeList(I).ShowOnPerson Then
                                addressTypeList.RemoveAt(I)
                            End If
                        Case Fundamentals.Enums.TableId.tblUser
                            If Not addressTypeList(I).ShowOnUser Then
                                addressTypeList.RemoveAt(I)
                            End If
                    End Select
                Next
            End If
            Return addressTypeList
        End If
    End Function
#End Region

End Class
End Namespace
