Namespace Model.Providers
''' <summary>
''' Declares the storage contract for ads messages. A concrete provider subclass supplies each
''' operation, and construction goes through ProviderBase typed to the license-manager AdsMessage
''' entity.
''' </summary>
Public MustInherit Class AdsMessage
    Inherits ProviderBase(Of Model.LicenseManager.AdsMessage)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.AdsMessage)
    Public MustOverride Function LoadById(ByVal adsMessageId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage
    ''' <summary>
    ''' Save returns an Integer whose meaning is left to the implementing provider.
    ''' </summary>
    Public MustOverride Function Save(ByVal adsMessage As GartaNia.Fundamentals.Model.LicenseManager.AdsMessage) As Integer
    Public MustOverride Sub Delete(ByVal adsMessageId As Integer)
    ''' <summary>
    ''' Finds the message by customer name plus a byte-array hash, not by id.
    ''' </summary>
    Public MustOverride Function LoadByCustomer(ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte()) As Model.LicenseManager.AdsMessage

    ''' <summary>
    ''' Derived providers must call this with their Provider, which is passed straight to
    ''' ProviderBase.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
