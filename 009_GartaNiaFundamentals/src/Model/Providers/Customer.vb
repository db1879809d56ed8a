' Declares the abstract provider for customer records: single and bulk loading, filtering by
' customer type, saving, a name check and two reporting queries that concrete subclasses must
' supply.
Namespace Model.Providers
Public MustInherit Class Customer
    Inherits ProviderBase(Of Model.LicenseManager.Customer)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Customer)
    ''' <summary>
    ''' The filter is the model's nested CustomerType enum, passed through unchanged, so each
    ''' implementation decides how to handle any enum value it does not expect.
    ''' </summary>
    Public MustOverride Function LoadByType(ByVal customerType As Model.LicenseManager.Customer.CustomerType) As GartaNiaObjectList(Of Model.LicenseManager.Customer)
    Public MustOverride Function LoadById(ByVal customerId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Customer
    Public MustOverride Function Save(ByVal customer As GartaNia.Fundamentals.Model.LicenseManager.Customer) As Integer
    Public MustOverride Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
    ''' <summary>
    ''' Statistics come back as one String rather than a list, so callers depend on whatever format
    ''' the implementation produces.
    ''' </summary>
    Public MustOverride Function GetCustomersStatistics() As String
    ''' <summary>
    ''' Returns report rows as the model's nested CloudMontlyReportItem type, not as Customer
    ''' objects.
    ''' </summary>
    Public MustOverride Function GetCustomersInfoForMonthlyReport() As GartaNiaObjectList(Of Model.LicenseManager.Customer.CloudMontlyReportItem)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
