' Abstract provider for Office property profiles, whose ids Property.LoadByProfileId uses to list
' properties. Subclasses save, delete, check usage and names, and load profiles by type, by id, or
' as primary profiles for a document type. XML conversion uses the model's FromXml.
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports System.Xml

Namespace Model.Providers.MicrosoftOfficeProperty

  Public MustInherit Class PropertyProfile
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile
      Return GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    ''' <summary>
    ''' Save returns an Integer, while Delete takes the profile id and returns nothing.
    ''' </summary>
    Public MustOverride Function Save(propertyProfile As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) As Integer
    Public MustOverride Sub Delete(profileId As Integer)
    Public MustOverride Function InUse(profileId As Integer) As Boolean
    Public MustOverride Function LoadByType(type As PropertyProfileType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)
    Public MustOverride Function LoadById(profileId As Integer) As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile
    Public MustOverride Function CheckName(profileId As Integer, name As String, type As PropertyProfileType) As Boolean
    ''' <summary>
    ''' Keyed by a document type id rather than a profile id, and it returns a list, so the result
    ''' can hold more than one profile.
    ''' </summary>
    Public MustOverride Function LoadPrimaryProfiles(documentTypeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)

  End Class

End Namespace
