' Abstract provider for Office document properties that are listed by profile id. Subclasses save,
' delete, list them by profile and check names. XML elements become models through the model's
' FromXml.
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports System.Xml

Namespace Model.Providers.MicrosoftOfficeProperty

  ''' <summary>
  ''' Property is a keyword in Visual Basic, so the class name is bracketed here, as is the
  ''' parameter name in Save.
  ''' </summary>
  Public MustInherit Class [Property]
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property
      Return GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Sub Save([property] As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property)
    Public MustOverride Sub Delete(propertyId As Integer)
    Public MustOverride Function LoadByProfileId(profileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property)
    ''' <summary>
    ''' The name check takes the property id, profile id and property type together with the name.
    ''' </summary>
    Public MustOverride Function CheckName(propertyId As Integer, name As String, profileId As Integer, propertyType As PropertyType) As Boolean

  End Class

End Namespace
