' Abstract storage contract for API application records. XML is mapped to a model object by
' passing the element, along with this instance's Provider, to the model type's own FromXml.
' Concrete subclasses supply the save, delete and load operations.
Imports GartaNia.Fundamentals.Model.API
Imports System.Xml

Namespace Model.Providers.API

    Public MustInherit Class APIApplication
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.API.APIApplication)

        ''' <summary>
        ''' The provider goes straight to ProviderBase, and FromXml later reads it back as
        ''' Me.Provider.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.API.APIApplication
            Return GartaNia.Fundamentals.Model.API.APIApplication.FromXml(Me.Provider, currentElement)
        End Function

        ''' <summary>
        ''' Returns an Integer, while APIUser.Save returns nothing.
        ''' </summary>
        Public MustOverride Function Save(ByVal country As GartaNia.Fundamentals.Model.API.APIApplication) As Integer
        ''' <summary>
        ''' Deletion and lookup work by the integer application id alone.
        ''' </summary>
        Public MustOverride Sub Delete(ByVal apiApplicationId As Integer)
        Public MustOverride Function LoadById(ByVal apiApplicationId As Integer) As GartaNia.Fundamentals.Model.API.APIApplication
        ''' <summary>
        ''' Takes no filter, so every application is returned.
        ''' </summary>
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.API.APIApplication)

    End Class

End Namespace
