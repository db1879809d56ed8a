' Represents a designer built-in control that round-trips its settings through XML. ToXml fills
' the base element, and FromXml validates the tag name before rebuilding an instance from it. The
' base members are handled first, then the integer DefaultValue.
Option Explicit On
Option Strict On

Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Designer

Namespace Model.Designer

  'BuiltInField = 2032
  Public Class AutomaticDiscardingCode
    Inherits BuiltInControl

#Region "Constants"

    ''' <summary>
    ''' Both ToXml and FromXml use this attribute name, so changing it breaks reading previously
    ''' saved XML.
    ''' </summary>
    Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Every instance is tied to the fixed BuiltInField.AutomaticDiscardingCode value.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider, GartaNia.Fundamentals.Enums.Designer.BuiltInField.AutomaticDiscardingCode)

    End Sub

#End Region

#Region "Methods"

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

      ' The base call supplies the element, which BaseToXml then fills with the shared attributes.
      Dim targetElement As XmlElement = MyBase.ToXml(parentElement)

      BaseToXml(targetElement)

      SetAttribute(targetElement, PROPERTYNAME_DEFAULTVALUE, DefaultValue)


      Return targetElement

    End Function

    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As AutomaticDiscardingCode

      ' The tag must equal the class name "AutomaticDiscardingCode"; otherwise it throws before
      ' creating anything.
      If currentElement.Name <> GetType(AutomaticDiscardingCode).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                                                  GetType(AutomaticDiscardingCode).Name,
                                                  currentElement.Name))
      End If

      Dim targetAutomaticDiscardingCode As New AutomaticDiscardingCode(provider)

      BaseFromXml(provider, currentElement, targetAutomaticDiscardingCode)

      ' The attribute is optional, so when it is absent DefaultValue keeps the Integer default of
      ' 0.
      If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then targetAutomaticDiscardingCode.DefaultValue = SerializableObject.GetInteger(currentElement, PROPERTYNAME_DEFAULTVALUE)

      Return targetAutomaticDiscardingCode

    End Function

#End Region

#Region "Properties"

    Public Property DefaultValue As Integer

    ''' <summary>
    ''' Starting at String.Empty means a new instance never holds Nothing here.
    ''' </summary>
    Public Property DefaultValueString As String = String.Empty

#End Region

  End Class

End Namespace
