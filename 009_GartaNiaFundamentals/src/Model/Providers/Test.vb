' Abstract contract to load by id, load all, delete and save Test model objects. Subclasses
' implement storage, and the base turns XML elements into Test objects.
Namespace Model.Providers
  Public MustInherit Class Test
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Test)

    Public MustOverride Function LoadById(ByVal testId As Integer) As GartaNia.Fundamentals.Model.Test
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Test)
    Public MustOverride Sub Delete(ByVal testId As Integer)
    ''' <summary>
    ''' The parameter named Test shadows the type name inside an implementing method body.
    ''' </summary>
    Public MustOverride Function Save(ByVal Test As GartaNia.Fundamentals.Model.Test) As Integer

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Test
      Return GartaNia.Fundamentals.Model.Test.FromXml(Provider, currentElement)
    End Function

  End Class
End Namespace
