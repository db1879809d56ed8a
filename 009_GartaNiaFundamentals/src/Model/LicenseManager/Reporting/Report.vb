Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.LicenseManager.Reporting
    ''' <summary>
    ''' Report record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class Report
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property ReportId As Integer
        Public Property ServerReportId As Integer
        Public Property ReportName As String
        Public Property Description As String
        Public Property Generic As Boolean
        Public Property Active As Boolean
        Public Property ObjectDependent As Boolean
        Public Property Created As Date
        Public Property LastEdited As Date
        Public Property Report As String
        Public Property VersionIds As String
        Public Property CustomerIds As String
        Public Property CustomerNames As String
        Public Property GenerateAtStartup As Boolean
        Public Property ShowMode As ReportShowMode
        Public Property ReportByteArray As Byte()
        Public Property TableId As Integer

        Public Shared Function Create(ByVal provider As Provider) As Report
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New Report(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "reportId", ReportId)
            SetAttribute(element, "serverReportId", ServerReportId)
            SetAttribute(element, "reportName", ReportName)
            SetAttribute(element, "description", Description)
            SetAttribute(element, "generic", Generic)
            SetAttribute(element, "active", Active)
            SetAttribute(element, "objectDependent", ObjectDependent)
            SetAttribute(element, "created", Created)
            SetAttribute(element, "lastEdited", LastEdited)
            SetAttribute(element, "report", Report)
            SetAttribute(element, "versionIds", VersionIds)
            SetAttribute(element, "customerIds", CustomerIds)
            SetAttribute(element, "customerNames", CustomerNames)
            SetAttribute(element, "generateAtStartup", GenerateAtStartup)
            SetAttribute(element, "showMode", CInt(ShowMode))
            SetAttribute(element, "reportByteArray", ReportByteArray)
            SetAttribute(element, "tableId", TableId)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Report
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New Report(provider)
            result.ReportId = GetInteger(currentElement, "reportId")
            result.ServerReportId = GetInteger(currentElement, "serverReportId")
            result.ReportName = GetString(currentElement, "reportName")
            result.Description = GetString(currentElement, "description")
            result.Generic = GetBoolean(currentElement, "generic")
            result.Active = GetBoolean(currentElement, "active")
            result.ObjectDependent = GetBoolean(currentElement, "objectDependent")
            result.Created = GetDate(currentElement, "created")
            result.LastEdited = GetDate(currentElement, "lastEdited")
            result.Report = GetString(currentElement, "report")
            result.VersionIds = GetString(currentElement, "versionIds")
            result.CustomerIds = GetString(currentElement, "customerIds")
            result.CustomerNames = GetString(currentElement, "customerNames")
            result.GenerateAtStartup = GetBoolean(currentElement, "generateAtStartup")
            result.ShowMode = CType(GetInteger(currentElement, "showMode"), ReportShowMode)
            result.ReportByteArray = GetByteArray(currentElement, "reportByteArray")
            result.TableId = GetInteger(currentElement, "tableId")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As Report
            Dim element As XmlElement = TryCast(parentElement.SelectSingleNode(name), XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As Report
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
