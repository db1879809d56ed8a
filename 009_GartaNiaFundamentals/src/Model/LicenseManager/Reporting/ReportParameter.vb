Namespace Model.LicenseManager.Reporting
  ''' <summary>
  ''' One parameter of a report definition. It is built either from the definition's XML node or
  ''' from the XML written by ToXml.
  ''' </summary>
  Public Class ReportParameter
    Inherits GartaNiaObject

#Region "Constructors"
    ''' <summary>
    ''' Private constructor to prevent creating a new report from code.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <remarks></remarks>
    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Creates a new instance of this class
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function Create(provider As Provider) As ReportParameter
      Return New ReportParameter(provider)
    End Function
    ''' <summary>
    ''' Passes Nothing as the provider. The property assignments below must keep their order,
    ''' because GetReportParameterType reads both ParameterName and ParameterXmlNode.
    ''' </summary>
    ''' <summary>
    ''' For the typed parameter subclasses; the provider stays Nothing.
    ''' </summary>
    Public Sub New()
      MyBase.New(Nothing)
    End Sub

    ''' <summary>
    ''' For the typed parameter subclasses: a parameter with the given name, shown under that name.
    ''' </summary>
    Public Sub New(reportParameterName As String)
      MyBase.New(Nothing)
      ParameterName = reportParameterName
      ParameterText = reportParameterName
    End Sub

    Public Sub New(reportParameterXmlNode As System.Xml.XmlNode)
      MyBase.new(Nothing)

      ' The "Name" attribute is required. Without it, Attributes("Name") is Nothing and reading
      ' Value throws.
      ParameterName = reportParameterXmlNode.Attributes("Name").Value
      If reportParameterXmlNode.Attributes("Text") IsNot Nothing Then
        ParameterText = reportParameterXmlNode.Attributes("Text").Value
      Else
        ' Without a "Text" attribute, the GUI shows the raw parameter name.
        ParameterText = ParameterName
      End If
      ParameterControlId = ParameterName
      ' This has to be set before the next line, since GetReportParameterType reads
      ' ParameterXmlNode in its data source branch.
      ParameterXmlNode = reportParameterXmlNode
      ParameterType = GetReportParameterType()
      Select Case ParameterType
        Case ReportParameterType.SimpleType
          If reportParameterXmlNode.Attributes("Type") IsNot Nothing Then
            ' Enum.Parse is case-sensitive here and throws ArgumentException for a name not in
            ' SimpleReportParameterType.
            SimpleTypeValue = CType([Enum].Parse(GetType(SimpleReportParameterType), reportParameterXmlNode.Attributes("Type").Value), SimpleReportParameterType)
          Else
            SimpleTypeValue = SimpleReportParameterType.String
          End If
        Case ReportParameterType.DataSource, ReportParameterType.ExternalDataSource
          ' The element name is matched case-insensitively. Only the first AVAILABLEVALUES child
          ' is read.
          For Each childNode As System.Xml.XmlNode In reportParameterXmlNode.ChildNodes
            If childNode.Name.ToUpper() = "AVAILABLEVALUES" Then
              DataSourceName = childNode.Attributes("DataSourceName").Value
              ' Keeps the text after the first dot, so "Customers.Name" gives "Name". A value
              ' without a dot throws IndexOutOfRangeException.
              DataSourceDisplayMember = childNode.Attributes("DisplayMember").Value.Split("."c)(1)
              DataSourceValueMember = childNode.Attributes("ValueMember").Value.Split("."c)(1)
              Exit For
            End If
          Next
      End Select
    End Sub

#End Region

#Region "Get; Set; properties"
    Public Property Visible As Boolean
    ''' <summary>
    ''' Holds simple type of the parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SimpleTypeValue As SimpleReportParameterType
    ''' <summary>
    ''' Holds the parameter type which is set based on the name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParameterType As ReportParameterType
    ''' <summary>
    ''' The parameter type as the typed parameter subclasses override it; backed by ParameterType.
    ''' </summary>
    Public Overridable Property ReportParameterType As ReportParameterType
      Get
        Return ParameterType
      End Get
      Set(value As ReportParameterType)
        ParameterType = value
      End Set
    End Property
    ''' <summary>
    ''' The simple value type as the typed parameter subclasses override it; backed by
    ''' SimpleTypeValue.
    ''' </summary>
    Public Overridable Property SimpleReportParameterType As SimpleReportParameterType
      Get
        Return SimpleTypeValue
      End Get
      Set(value As SimpleReportParameterType)
        SimpleTypeValue = value
      End Set
    End Property
    ''' <summary>
    ''' Holds the string to be displayed in the GUI as text
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParameterText As String
    ''' <summary>
    ''' Holds the name of the parameter from the XML file 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParameterName As String
    ''' <summary>The value the parameter starts with; a data-source parameter keeps its expression here.</summary>
    Public Property DefaultValue As Object
    ''' <summary>The id of the parameter whose value this one depends on (0 for none).</summary>
    Public Property DependsOnParameterId As Integer
    Public Property ParameterControlId As String
    ''' <summary>
    ''' Holds the original node of the parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParameterXmlNode As System.Xml.XmlNode
    ''' <summary>
    ''' Holds DisplayMember field for data source parameters
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public Property DataSourceDisplayMember As String
	''' <summary>
	''' Holds the ValueMember field for datasource parameters
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property DataSourceValueMember As String
    ''' <summary>
    ''' Holds the datasource name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DataSourceName As String

#End Region

#Region "Exposed methods"
    ''' <summary>
    ''' The order of the checks decides the result. Exact names come first because "CURRENTUSERID"
    ''' also ends with "USERID". The name suffixes win over any AVAILABLEVALUES child, so
    ''' "OWNERGROUPID" with a data source is still Group.
    ''' </summary>
    Public Function GetReportParameterType() As ReportParameterType
      Dim reportParameterName As String
      reportParameterName = ParameterName.ToUpper()
      If reportParameterName = "OBJECTID" Then
        Return ReportParameterType.ObjectId
      ElseIf reportParameterName = "CURRENTUSERID" Then
        Return ReportParameterType.CurrentUserId
      ElseIf reportParameterName = "CURRENTUSERNAME" Then
        Return ReportParameterType.CurrentUserName
      ElseIf reportParameterName.EndsWith("USERID") Then
        Return ReportParameterType.User
      ElseIf reportParameterName.EndsWith("CONTACTID") Then
        Return ReportParameterType.Contact
      ElseIf reportParameterName.EndsWith("GROUPID") Then
        Return ReportParameterType.Group
      ElseIf reportParameterName.EndsWith("OUID") OrElse reportParameterName.EndsWith("OUFOLDERID") OrElse reportParameterName.EndsWith("FILEID") OrElse reportParameterName.EndsWith("FILEFOLDERID") Then
        Return ReportParameterType.Location
      ElseIf ParameterXmlNode.HasChildNodes AndAlso ParameterXmlNode.ChildNodes(0).Name.ToUpper = "AVAILABLEVALUES" AndAlso ParameterXmlNode.ChildNodes(0).Attributes("DataSourceName") IsNot Nothing Then
        ' IIf evaluates both arguments and returns Object, hence the CType. A DataSourceName
        ' starting with "External" in any letter case gives ExternalDataSource.
        Return CType(IIf(ParameterXmlNode.ChildNodes(0).Attributes("DataSourceName").Value.StartsWith("External", StringComparison.OrdinalIgnoreCase), ReportParameterType.ExternalDataSource, ReportParameterType.DataSource), ReportParameterType)
      Else
        Return ReportParameterType.SimpleType
      End If
    End Function

    Public Overrides Sub Reload()

    End Sub
    ''' <summary>
    ''' Writes only the four values that FromXml reads back. Renaming an attribute here requires the
    ''' same change in FromXml.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentNode As System.Xml.XmlElement
      currentNode = MyBase.ToXml(parentElement)

      SetAttribute(currentNode, "parameterName", Me.ParameterName)
      SetAttribute(currentNode, "parameterText", Me.ParameterText)
      ' FromXml reads both enum attributes with GetInteger, so they must stay readable as integer
      ' values.
      SetAttribute(currentNode, "simpleTypeValue", Me.SimpleTypeValue)
      SetAttribute(currentNode, "parameterType", Me.ParameterType)

      Return currentNode
    End Function
    ''' <summary>
    ''' Creates a report parameter object from XML
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="currentElement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ReportParameter
      ' The element tag must equal the class name "ReportParameter", otherwise ArgumentException.
      If currentElement.Name <> GetType(ReportParameter).Name Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ReportParameter).Name}. Was {currentElement.Name}.")

      Dim reportParameter As ReportParameter 'Create report object
      reportParameter = Create(provider)

      ' ParameterControlId, ParameterXmlNode, Visible and the data source members are left unset
      ' on objects restored this way.
      reportParameter.ParameterName = GetString(currentElement, "parameterName")
      reportParameter.ParameterText = GetString(currentElement, "parameterText")
      reportParameter.SimpleTypeValue = CType(GetInteger(currentElement, "simpleTypeValue"), SimpleReportParameterType)
      reportParameter.ParameterType = CType(GetInteger(currentElement, "parameterType"), ReportParameterType)

      Return reportParameter
    End Function


#End Region



  End Class
End Namespace
