' Models a super grid control in the designer with three boolean options: an export-to-PDF button,
' adding rows, and including free text in search results. Each option has a Boolean property,
' which is serialized, and a String twin that converts through XamlControl.StringFromBoolean and
' BooleanFromString, so both forms share one stored value. ToXml writes only the Boolean
' attributes after the base attributes. FromXml checks the tag name, restores the base state and
' reads each option only when its attribute is present.
Namespace Model.Designer
  Public Class SuperGrid
    Inherits XamlControl

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub


#Region "Serialize"


    ''' <summary>
    ''' Each option has one attribute-name constant for its Boolean value and one for its string
    ''' form. Only the Boolean names are used by ToXml and FromXml.
    ''' </summary>
    Public Const PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE As String = "ButtonExportToPdfVisible"
    Public Const PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLESTRING As String = "ButtonExportToPdfVisibleString"

    Public Const PROPERTYNAME_ALLOW_ADDING_ROWS As String = "AllowAddingRows"
    Public Const PROPERTYNAME_ALLOW_ADDING_ROWSSTRING As String = "AllowAddingRowsString"

    Public Const PROPERTYNAME_INCLUDE_FREE_TEXT_IN_SEARCH_RESULTS As String = "IncludeFreeTextInSearchResults"
    Public Const PROPERTYNAME_INCLUDE_FREE_TEXT_IN_SEARCH_RESULTSSTRING As String = "IncludeFreeTextInSearchResultsString"

    Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      BaseToXml(currentElement)

      SetAttribute(currentElement, PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE, Me.ButtonExportToPdfVisible)
      SetAttribute(currentElement, PROPERTYNAME_ALLOW_ADDING_ROWS, Me.AllowAddingRows)
      SetAttribute(currentElement, PROPERTYNAME_INCLUDE_FREE_TEXT_IN_SEARCH_RESULTS, Me.IncludeFreeTextInSearchResults)

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SuperGrid
      If (currentElement.Name <> GetType(SuperGrid).Name) Then
        Dim message As String = String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SuperGrid).Name, currentElement.Name)
        Throw New ArgumentException(message)
      End If

      Dim createdObject As New SuperGrid(provider)
      BaseFromXml(provider, currentElement, createdObject)

      ' Any absent attribute leaves its option at the False default, so XML without these
      ' attributes loads with all three options turned off.
      If currentElement.HasAttribute(PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE) Then createdObject.ButtonExportToPdfVisible = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_BUTTON_EXPORTTOPDF_VISIBLE)
      If currentElement.HasAttribute(PROPERTYNAME_ALLOW_ADDING_ROWS) Then createdObject.AllowAddingRows = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_ALLOW_ADDING_ROWS)
      If currentElement.HasAttribute(PROPERTYNAME_INCLUDE_FREE_TEXT_IN_SEARCH_RESULTS) Then createdObject.IncludeFreeTextInSearchResults = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_INCLUDE_FREE_TEXT_IN_SEARCH_RESULTS)

      Return createdObject
    End Function

#End Region

    ''' <summary>
    ''' This class caches nothing, so Reload has nothing to reset.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
      Get
        Return Enums.Designer.BaseFieldType.SuperGrid
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        ' The label is looked up by key on every read, without passing the Provider.
        Return GartaNia.Fundamentals.Label.GetLabel("@MF_SuperGrid")
      End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
      Get
        Return "SuperGrid"
      End Get
    End Property


    Public Property ButtonExportToPdfVisible As Boolean = False
    ''' <summary>
    ''' Setting the string form converts it with BooleanFromString and replaces the Boolean. Reading
    ''' it back returns whatever StringFromBoolean produces for the stored value.
    ''' </summary>
    Public Property ButtonExportToPdfVisibleString As String
      Get
        Return XamlControl.StringFromBoolean(Me.ButtonExportToPdfVisible)
      End Get
      Set(value As String)
        Me.ButtonExportToPdfVisible = XamlControl.BooleanFromString(value)
      End Set
    End Property

    Public Property AllowAddingRows As Boolean = False
    ''' <summary>
    ''' Same pattern as ButtonExportToPdfVisibleString: the string form is only a converted view of
    ''' AllowAddingRows and stores nothing of its own.
    ''' </summary>
    Public Property AllowAddingRowsString As String
      Get
        Return XamlControl.StringFromBoolean(Me.AllowAddingRows)
      End Get
      Set(value As String)
        Me.AllowAddingRows = XamlControl.BooleanFromString(value)
      End Set
    End Property

    Public Property IncludeFreeTextInSearchResults As Boolean = False
    ''' <summary>
    ''' The string form converts to and from IncludeFreeTextInSearchResults in the same way, so only
    ''' the Boolean reaches the XML.
    ''' </summary>
    Public Property IncludeFreeTextInSearchResultsString As String
      Get
        Return XamlControl.StringFromBoolean(Me.IncludeFreeTextInSearchResults)
      End Get
      Set(value As String)
        Me.IncludeFreeTextInSearchResults = XamlControl.BooleanFromString(value)
      End Set
    End Property

#End Region

  End Class
End Namespace
