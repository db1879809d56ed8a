' Declares the abstract provider for reports: management (load, save, delete, name check), lookups
' by type or table, header and definition retrieval keyed either by customer name plus encrypted
' database name hash or by installation id, a special-module check, and generation. XML parsing is
' handed to the model.
Namespace Model.Providers
Public MustInherit Class Report
    Inherits ProviderBase(Of Model.LicenseManager.Reporting.Report)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)
    Public MustOverride Function LoadById(ByVal reportId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report
    Public MustOverride Function Save(ByVal report As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report) As Integer
    Public MustOverride Function CheckName(ByVal reportId As Integer, ByVal name As String) As Boolean
    Public MustOverride Sub Delete(ByVal reportId As Integer)
    ''' <summary>
    ''' checkPermissions is a flag passed to the implementation alongside a numeric type id and a
    ''' TableId.
    ''' </summary>
    Public MustOverride Function LoadByType(ByVal typeId As Integer, ByVal tableId As GartaNia.Fundamentals.Enums.TableId, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)
    ''' <summary>
    ''' The two overloads differ in how the caller is identified: customer name plus an encrypted
    ''' database name hash, or an installation id. Both also take a version String.
    ''' </summary>
    Public MustOverride Function LoadReportHeaders(ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte(), ByVal version As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report)
    Public MustOverride Function LoadReportHeaders(ByVal installationId As Integer, ByVal version As String) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)
    ''' <summary>
    ''' These overloads return the definition as a String; LoadReportDefinitionByCustomer and
    ''' LoadReportDefinitionByInstallationId return a Report object for the same kinds of keys.
    ''' </summary>
    Public MustOverride Function LoadReportDefinition(ByVal reportId As Integer, ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte(), ByVal version As String) As String
    Public MustOverride Function LoadReportDefinition(ByVal reportId As Integer, ByVal installationId As Integer, ByVal version As String) As String
    Public MustOverride Function LoadReportDefinitionByCustomer(ByVal reportId As Integer, ByVal customerName As String, ByVal encryptedDatabaseNameHash As Byte(), ByVal version As String) As Model.LicenseManager.Reporting.Report
    ''' <summary>
    ''' Checks a module id against an installation id and returns a Boolean.
    ''' </summary>
    Public MustOverride Function CheckIfSpecialModuleEnabledByInstallationId(ByVal installationId As Integer, ByVal moduleId As Integer) As Boolean
    Public MustOverride Function LoadReportDefinitionByInstallationId(ByVal reportId As Integer, ByVal installationId As Integer, ByVal version As String) As Model.LicenseManager.Reporting.Report
    ''' <summary>
    ''' Takes a report id and a parameter list and returns a String.
    ''' </summary>
    Public MustOverride Function GenerateAndSave(ByVal report_id As Integer, ByVal parameters As Model.GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportParameter)) As String
    ''' <summary>
    ''' Selects report definitions by TableId alone, with no permission flag.
    ''' </summary>
    Public MustOverride Function LoadDefinitionsByTableId(ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Report)
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing lives in the model's shared FromXml, which receives this provider's Provider
    ''' reference.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LicenseManager.Reporting.Report
        Return GartaNia.Fundamentals.Model.LicenseManager.Reporting.Report.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
