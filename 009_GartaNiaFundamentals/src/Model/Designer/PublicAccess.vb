' Models a built-in designer control bound to the PublicAccess built-in field that holds an
' integer default value and round-trips it through XML. ToXml lets the base classes create the
' element and write the common attributes, then adds DefaultValue. FromXml rejects any element not
' named PublicAccess, restores the common state and reads DefaultValue only when the attribute
' exists.
Namespace Model.Designer
  Public Class PublicAccess
    Inherits BuiltInControl

    Public Sub New(provider As Provider)
      ' Passes the PublicAccess built-in field kind to the base, so the control knows which
      ' built-in field it stands for.
      MyBase.New(provider, Enums.Designer.BuiltInField.PublicAccess)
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

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As PublicAccess
      If (currentElement.Name <> GetType(PublicAccess).Name) Then
        Dim message As String = String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(PublicAccess).Name, currentElement.Name)
        Throw New ArgumentException(message)
      End If

      Dim createdObject As New PublicAccess(provider)
      BaseFromXml(provider, currentElement, createdObject)

      ' When the attribute is missing, DefaultValue keeps the Integer default of 0 it had after
      ' construction.
      If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then createdObject.DefaultValue = SerializableObject.GetInteger(currentElement, PROPERTYNAME_DEFAULTVALUE)

      Return createdObject
    End Function
#End Region


#Region "Properties"

    Public Property DefaultValue As Integer
    Public Property DefaultValueString As String = String.Empty

#End Region

  End Class
End Namespace
