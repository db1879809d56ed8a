' Declares the abstract provider for exception items reported by installations: three Save
' overloads and a period query by installation.
Namespace Model.Providers
Public MustInherit Class LogExceptionItem
    Inherits ProviderBase(Of Model.LicenseManager.LogExceptionItem)

    ''' <summary>
    ''' VB picks among these overloads by argument types: an item alone, customer name plus database
    ''' name hash, or installation id. Only the installation-id form returns an Integer.
    ''' </summary>
    Public MustOverride Sub Save(ByVal exceptionItem As Model.LicenseManager.LogExceptionItem)
    Public MustOverride Sub Save(ByVal customerName As String, ByVal databaseNameHash As Byte(), ByVal exceptionItem As Model.LicenseManager.LogExceptionItem)
    Public MustOverride Function Save(ByVal installationId As Integer, ByVal exceptionItem As Model.LicenseManager.LogExceptionItem) As Integer
    ''' <summary>
    ''' Takes a start date and an end date; whether each bound is inclusive is decided by the
    ''' implementation.
    ''' </summary>
    Public MustOverride Function LoadByInstallIdAndPeriod(ByVal installId As Integer,
                                         ByVal startDate As Date,
                                         ByVal endDate As Date) As GartaNiaObjectList(Of Model.LicenseManager.LogExceptionItem)
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
