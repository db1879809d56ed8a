' Abstract provider for property selections that adds no operations of its own. It passes its
' provider to the base through a Friend constructor and converts XML elements through the model's
' FromXml.
Imports GartaNia.Fundamentals.Model.MetaForms
Imports System.Xml

Namespace Model.Providers.MetaForms

  Public MustInherit Class PropertySelection
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection)

#Region " Constructor(s) "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MetaForms.PropertySelection
      Return GartaNia.Fundamentals.Model.MetaForms.PropertySelection.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)


  End Class

End Namespace
