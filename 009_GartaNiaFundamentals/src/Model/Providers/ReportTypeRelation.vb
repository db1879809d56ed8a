' Declares the abstract provider for the relations between reports and types: loading them for a
' report, saving them, deleting one, and parsing them from XML.
Namespace Model.Providers
Public MustInherit Class ReportTypeRelation
    Inherits ProviderBase(Of Model.LicenseManager.Reporting.ReportTypeRelation)

    Public MustOverride Function LoadByReportId(ByVal reportId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportTypeRelation)
    ''' <summary>
    ''' Saves the whole relation list for one report and TableId pair in one call, rather than one
    ''' relation at a time.
    ''' </summary>
    Public MustOverride Sub Save(ByVal reportId As Integer, ByVal tableId As GartaNia.Fundamentals.Enums.TableId, ByVal reportTypeRelations As GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportTypeRelation))
    ''' <summary>
    ''' Delete takes a single relation id.
    ''' </summary>
    Public MustOverride Sub Delete(ByVal reportTypeRelationId As Integer)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Delegates parsing to the model's shared FromXml.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LicenseManager.Reporting.ReportTypeRelation
        Return Model.LicenseManager.Reporting.ReportTypeRelation.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
