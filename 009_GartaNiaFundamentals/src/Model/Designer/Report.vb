' Models a built-in designer control that shows a chosen report, and stores only the report id and
' a show-label flag in XML. SelectedReport loads the report from the provider by ReportId and
' caches it in _Report. When no id is set or nothing is found, it substitutes a newly created
' placeholder with id -1 and a localized none name. ReportName reads and writes through that
' cached object, and Reload clears the cache so the next read resolves the current ReportId again.
Namespace Model.Designer
  Public Class Report
    Inherits BuiltInControl

    Public Sub New(provider As Provider)
      ' Unlike PublicAccess and Subject, no BuiltInField value is passed to the base here.
      MyBase.New(provider)
    End Sub


#Region "Properties"

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
      Get
        Return Enums.Designer.BaseFieldType.Report
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@General_Report")
      End Get
    End Property

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "Report"
      End Get
    End Property

    ''' <summary>
    ''' The reportId selected by the user
    ''' </summary>
    Public Property ReportId As Integer = -1

    ''' <summary>
    ''' Cache behind SelectedReport; Nothing means the report has not been resolved yet.
    ''' </summary>
    Private _Report As LicenseManager.Reporting.Report

    Public ReadOnly Property SelectedReport As LicenseManager.Reporting.Report
      Get
        ' Only positive ids are looked up, so the default -1 and 0 skip the load. For example,
        ' ReportId 5 loads report 5 once, and later reads return that cached object until Reload.
        If _Report Is Nothing AndAlso ReportId > 0 Then _Report = LicenseManager.Reporting.Report.LoadById(Provider, ReportId)
        ' Reached when the id is not positive or the lookup returned Nothing. The placeholder is
        ' cached too, so changing ReportId afterwards has no effect until Reload is called.
        If _Report Is Nothing Then
          _Report = LicenseManager.Reporting.Report.Create(Provider)
          _Report.ReportId = -1
          _Report.ReportName = GartaNia.Fundamentals.Label.GetLabel("@custom_none")
        End If
        Return _Report
      End Get
    End Property

    ''' <summary>
    ''' The reportName
    ''' </summary>
    Public Property ReportName As String
      Get
        Return Me.SelectedReport.ReportName
      End Get
      Set(value As String)
        ' Setting the name changes only the cached report object, which may be the placeholder.
        ' ToXml does not write ReportName.
        Me.SelectedReport.ReportName = value
      End Set
    End Property

    Public Const PROPERTYNAME_SHOW_LABEL_BOOL As String = "ShowLabel"
    Private _ShowLabel As Boolean = True
    Public Property ShowLabel As Boolean
      Get
        Return _ShowLabel
      End Get
      Set(value As Boolean)
        _ShowLabel = value
      End Set
    End Property

    Public Const PROPERTYNAME_SHOW_LABEL_STRING As String = "ShowLabelString"
    ''' <summary>
    ''' Text form of ShowLabel; it converts both ways through the XamlControl helpers, so both forms
    ''' share the single _ShowLabel value.
    ''' </summary>
    Public Property ShowLabelString As String
      Get
        Return XamlControl.StringFromBoolean(ShowLabel)
      End Get
      Set(value As String)
        ShowLabel = XamlControl.BooleanFromString(value)
      End Set
    End Property

#End Region


    Public Overrides Sub Reload()
      ' Dropping the cache makes the next SelectedReport read resolve the report again from
      ' ReportId.
      _Report = Nothing
    End Sub


#Region "Serialize"

    Public Const PROPERTYNAME_REPORTID As String = "ReportId"
    Public Const PROPERTYNAME_REPORTNAME As String = "ReportName"

    Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      BaseToXml(currentElement)
      SetAttribute(currentElement, PROPERTYNAME_REPORTID, Me.ReportId)
      SetAttribute(currentElement, PROPERTYNAME_SHOW_LABEL_BOOL, Me.ShowLabel)
      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Report
      If (currentElement.Name <> GetType(Report).Name) Then
        Dim message As String = String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Report).Name, currentElement.Name)
        Throw New ArgumentException(message)
      End If

      Dim createdObject As New Report(provider)
      BaseFromXml(provider, currentElement, createdObject)

      ' Each value is read only if its attribute exists; otherwise ReportId stays -1 and ShowLabel
      ' stays True.
      If currentElement.HasAttribute(PROPERTYNAME_REPORTID) Then createdObject.ReportId = SerializableObject.GetInteger(currentElement, PROPERTYNAME_REPORTID)
      If currentElement.HasAttribute(PROPERTYNAME_SHOW_LABEL_BOOL) Then createdObject.ShowLabel = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_SHOW_LABEL_BOOL)

      Return createdObject
    End Function

#End Region

  End Class
End Namespace
