' Declares the abstract provider for installation records: loading by id, by customer or as a bare
' id list, saving, refreshing a license key, a name check, recording a version, and lookup by
' customer name plus a hashed database name.
Namespace Model.Providers
Public MustInherit Class Installation
    Inherits ProviderBase(Of Model.LicenseManager.Installation)

    Public MustOverride Function LoadById(ByVal installationId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Installation
    Public MustOverride Function LoadByCustomerId(ByVal customerId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.Installation)
    ''' <summary>
    ''' Unlike the other loaders, this one returns a plain List(Of Integer) of ids rather than a
    ''' GartaNiaObjectList of loaded objects.
    ''' </summary>
    Public MustOverride Function LoadListOfAllIds() As List(Of Integer)
    Public MustOverride Function Save(ByVal installation As GartaNia.Fundamentals.Model.LicenseManager.Installation) As Integer
    Public MustOverride Sub RefreshLicenseKey(ByVal installationId As Integer)
    ''' <summary>
    ''' The check covers three values: the record id, the customer id and the database name.
    ''' </summary>
    Public MustOverride Function CheckName(ByVal id As Integer, ByVal customerId As Integer, ByVal dataBaseName As String) As Boolean
    ''' <summary>
    ''' There are two ways to record a version: this one is keyed only by an encrypted license key
    ''' hash, and StoreGartaNiaVersionNew by customer name plus an encrypted database name; both
    ''' return an Integer.
    ''' </summary>
    Public MustOverride Function StoreGartaNiaVersion(ByVal encryptedLicenseKeyHash As Byte(), ByVal version As String) As Integer
    Public MustOverride Function StoreGartaNiaVersionNew(ByVal customerName As String,
                                                         ByVal encryptedDatabaseName As Byte(),
                                                         ByVal version As String) As Integer

    ''' <summary>
    ''' Returns a single Installation for a customer name and database name hash pair, not a list.
    ''' </summary>
    Public MustOverride Function LoadByCustomer(ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte()) As Model.LicenseManager.Installation

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
