' Models a radio button list control in the designer with an integer default value, and reports
' its field type, localized label and tag name. Serialization follows the shared pattern: the base
' ToXml creates the element, BaseToXml adds the common attributes and DefaultValue is appended
' last. FromXml reverses these steps after checking the tag name.
Namespace Model.Designer
  Public Class RadioButtonList
    Inherits XamlControl

    Public Sub New(provider As Provider)
      MyBase.New(provider)

    End Sub


#Region "Serialize"

    Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"

    Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      BaseToXml(currentElement)

      SetAttribute(currentElement, PROPERTYNAME_DEFAULTVALUE, Me.DefaultValue)

      Return currentElement
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As RadioButtonList
      ' The check compares the element name with the class name, so the element must be named
      ' RadioButtonList even though TagName returns RadioButton.
      If (currentElement.Name <> GetType(RadioButtonList).Name) Then
        Dim message As String = String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(RadioButtonList).Name, currentElement.Name)
        Throw New ArgumentException(message)
      End If

      Dim createdObject As New RadioButtonList(provider)
      BaseFromXml(provider, currentElement, createdObject)

      ' A missing attribute explicitly sets DefaultValue to 0, so a loaded object always holds
      ' either the stored value or zero.
      If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then createdObject.DefaultValue = SerializableObject.GetInteger(currentElement, PROPERTYNAME_DEFAULTVALUE) Else createdObject.DefaultValue = 0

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
        Return Enums.Designer.BaseFieldType.RadioButtonList
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        ' The label is looked up by key alone, without passing the Provider.
        Return GartaNia.Fundamentals.Label.GetLabel("@designer_radiobutton")

      End Get
    End Property


    Public Overrides ReadOnly Property TagName As String
      Get
        Return "RadioButton"
      End Get
    End Property

    Public Property DefaultValue As Integer
    Public Property DefaultValueString As String = String.Empty

#End Region

  End Class
End Namespace
