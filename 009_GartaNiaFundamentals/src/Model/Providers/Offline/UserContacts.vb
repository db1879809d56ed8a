Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline

    ''' <summary>
    ''' The addresses, e-mail addresses and phones of the offline provider. They are read with the
    ''' users kept in users.xml (User.FromXml reads them through these parts), so a user's own list is
    ''' answered from there; every other call goes to SharedOnlineProvider, and throws
    ''' NotImplementedException when there is none, as the other offline parts do.
    ''' </summary>
    Friend Module OfflineUserContacts
        ''' <summary>The user kept offline with the id, for a list of the Users table; else Nothing.</summary>
        Friend Function KeptUser(provider As Model.Provider, tableId As TableId, recordId As Integer) As Model.Users.User
            If tableId <> TableId.Users Then Return Nothing
            Return provider.User.LoadById(recordId)
        End Function

        Friend Function NoOnlineProvider(method As String) As NotImplementedException
            Return New NotImplementedException("Offline provider shouldn't call " & method & " method for this object type")
        End Function
    End Module

    Public Class Address
        Inherits Providers.Users.Address

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function LoadByParent(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Users.Address)
            Dim user = KeptUser(Provider, tableId, recordId)
            If user IsNot Nothing Then Return user.Addresses
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadByParent")
            Return SharedOnlineProvider.Address.LoadByParent(tableId, recordId)
        End Function

        Public Overrides Sub Save(address As Model.Users.Address, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("Save")
            SharedOnlineProvider.Address.Save(address, logEntryId, logEntryDataId)
        End Sub

        Public Overrides Sub Delete(recordId As Integer, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("Delete")
            SharedOnlineProvider.Address.Delete(recordId, logEntryId, logEntryDataId)
        End Sub

        Public Overrides Function ExistByType(addressTypeId As Integer) As Boolean
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("ExistByType")
            Return SharedOnlineProvider.Address.ExistByType(addressTypeId)
        End Function

        Public Overrides Function LoadPrimaryByContactId(recordId As Integer, tableId As TableId) As Model.Users.Address
            Dim user = KeptUser(Provider, tableId, recordId)
            If user IsNot Nothing Then Return user.PrimaryAddress
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadPrimaryByContactId")
            Return SharedOnlineProvider.Address.LoadPrimaryByContactId(recordId, tableId)
        End Function

        Public Overrides Function LoadByIdList(userIdList As String, tableId As TableId) As GartaNiaObjectList(Of Model.Users.Address)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadByIdList")
            Return SharedOnlineProvider.Address.LoadByIdList(userIdList, tableId)
        End Function
    End Class

    Public Class EmailAddress
        Inherits Providers.Users.EmailAddress

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function LoadByParent(tableId As TableId, recordId As Integer, Optional loadAddressType As Boolean = False) As GartaNiaObjectList(Of Model.Users.EmailAddress)
            Dim user = KeptUser(Provider, tableId, recordId)
            If user IsNot Nothing Then Return user.EmailAddresses
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadByParent")
            Return SharedOnlineProvider.EmailAddress.LoadByParent(tableId, recordId, loadAddressType)
        End Function

        Public Overrides Function LoadForUsersWithModulePermission(functionId As Enums.[Function]) As GartaNiaObjectList(Of String)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadForUsersWithModulePermission")
            Return SharedOnlineProvider.EmailAddress.LoadForUsersWithModulePermission(functionId)
        End Function

        Public Overrides Function Save(emailAddress As Model.Users.EmailAddress, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("Save")
            Return SharedOnlineProvider.EmailAddress.Save(emailAddress, logEntryId, logEntryDataId)
        End Function

        Public Overrides Sub Delete(recordId As Integer, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("Delete")
            SharedOnlineProvider.EmailAddress.Delete(recordId, logEntryId, logEntryDataId)
        End Sub

        Public Overrides Function ExistByType(emailAddressTypeId As Integer) As Boolean
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("ExistByType")
            Return SharedOnlineProvider.EmailAddress.ExistByType(emailAddressTypeId)
        End Function

        Public Overrides Sub SaveList(parentType As TableId, parentId As Integer, list As GartaNiaObjectList(Of Model.Users.EmailAddress), Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("SaveList")
            SharedOnlineProvider.EmailAddress.SaveList(parentType, parentId, list, logEntryId, logEntryDataId)
        End Sub

        Public Overrides Function LoadPrimaryByContactId(recordId As Integer, tableId As TableId) As Model.Users.EmailAddress
            Dim user = KeptUser(Provider, tableId, recordId)
            If user IsNot Nothing Then Return user.PrimaryEmailAddress
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadPrimaryByContactId")
            Return SharedOnlineProvider.EmailAddress.LoadPrimaryByContactId(recordId, tableId)
        End Function

        Public Overrides Function LoadByIdList(userIdList As String, tableId As TableId) As GartaNiaObjectList(Of Model.Users.EmailAddress)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadByIdList")
            Return SharedOnlineProvider.EmailAddress.LoadByIdList(userIdList, tableId)
        End Function
    End Class

    Public Class Phone
        Inherits Providers.Users.Phone

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function LoadByParent(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.Users.Phone)
            Dim user = KeptUser(Provider, tableId, recordId)
            If user IsNot Nothing Then Return user.Phones
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadByParent")
            Return SharedOnlineProvider.Phone.LoadByParent(tableId, recordId)
        End Function

        Public Overrides Function Save(phone As Model.Users.Phone, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("Save")
            Return SharedOnlineProvider.Phone.Save(phone, logEntryId, logEntryDataId)
        End Function

        Public Overrides Sub Delete(recordId As Integer, Optional logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("Delete")
            SharedOnlineProvider.Phone.Delete(recordId, logEntryId, logEntryDataId)
        End Sub

        Public Overrides Function LoadPrimaryByContactId(recordId As Integer, tableId As TableId) As Model.Users.Phone
            Dim user = KeptUser(Provider, tableId, recordId)
            If user IsNot Nothing Then Return user.PrimaryPhoneNumber
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadPrimaryByContactId")
            Return SharedOnlineProvider.Phone.LoadPrimaryByContactId(recordId, tableId)
        End Function

        Public Overrides Function LoadByIdList(userIdList As String, tableId As TableId) As GartaNiaObjectList(Of Model.Users.Phone)
            If SharedOnlineProvider Is Nothing Then Throw NoOnlineProvider("LoadByIdList")
            Return SharedOnlineProvider.Phone.LoadByIdList(userIdList, tableId)
        End Function
    End Class

End Namespace
