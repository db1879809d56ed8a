' Abstract provider for note profiles. It converts XML through the model's FromXml and declares
' deletion, saving, listing, name checks and a per-user visibility check for subclasses to
' implement.
Imports GartaNia.Fundamentals.Model
Imports System.Xml

Namespace Model.Providers

  Public MustInherit Class NoteProfile
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.NoteProfile)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.NoteProfile
      Return GartaNia.Fundamentals.Model.NoteProfile.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    ''' <summary>
    ''' Delete returns an Integer here, and its meaning is set by the implementation.
    ''' </summary>
    Public MustOverride Function Delete(noteProfileId As Integer) As Integer
    Public MustOverride Function Save(noteProfile As GartaNia.Fundamentals.Model.NoteProfile) As Integer
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.NoteProfile)
    Public MustOverride Function CheckName(noteProfileId As Integer, name As String) As Boolean
    ''' <summary>
    ''' The visibility check is per pair: the same profile id can give different results for
    ''' different user ids.
    ''' </summary>
    Public MustOverride Function UserCanSeeProfile(noteProfileId As Integer, userId As Integer) As Boolean
  End Class

End Namespace
