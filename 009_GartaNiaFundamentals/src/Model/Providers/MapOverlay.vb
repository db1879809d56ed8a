' Abstract provider for map overlays. XML elements are converted through the model's FromXml.
' Listing, lookup by id, saving (which returns an Integer), name checks and deletion are left to
' the implementing subclass.
Imports GartaNia.Fundamentals.Model.MapLocalization
Imports System.Xml

Namespace Model.Providers

  Public MustInherit Class MapOverlay
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MapLocalization.MapOverlay)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The model type is named in full because inside this class the simple name MapOverlay binds
    ''' to the provider class itself, not to the model.
    ''' </summary>
    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MapLocalization.MapOverlay
      Return GartaNia.Fundamentals.Model.MapLocalization.MapOverlay.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MapLocalization.MapOverlay)
    Public MustOverride Function LoadById(mapOverlayId As Integer) As GartaNia.Fundamentals.Model.MapLocalization.MapOverlay
    Public MustOverride Function Save(mapOverlay As GartaNia.Fundamentals.Model.MapLocalization.MapOverlay) As Integer
    Public MustOverride Function CheckName(mapOverlayId As Integer, mapName As String) As Boolean
    Public MustOverride Sub Delete(mapOverlayId As Integer)
  End Class

End Namespace
