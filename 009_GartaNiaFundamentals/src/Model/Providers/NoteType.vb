' Abstract provider for note types. It reports a fixed node type and converts XML through the
' model's FromXml. Saving, deletion, usage and name checks, and loading all or by id are left to
' the implementing subclass.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.Xml

Namespace Model.Providers

  Public MustInherit Class NoteType
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.NoteType)

#Region " Public Properties "

    ''' <summary>
    ''' Constant override returning NodeType.NoteType whatever the instance's state, unless a
    ''' further subclass overrides it.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
      Get
        Return GartaNia.Fundamentals.Enums.NodeType.NoteType
      End Get
    End Property

#End Region ' Public Properties

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The model is named in full because inside this class the simple name NoteType binds to the
    ''' provider class itself.
    ''' </summary>
    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.NoteType
      Return GartaNia.Fundamentals.Model.NoteType.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function Save(noteType As GartaNia.Fundamentals.Model.NoteType) As Integer
    Public MustOverride Sub Delete(noteTypeId As Integer)
    Public MustOverride Function InUse(noteTypeId As Integer) As Boolean
    Public MustOverride Function CheckName(noteTypeId As Integer, name As String) As Boolean
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.NoteType)
    Public MustOverride Function LoadById(noteTypeId As Integer) As GartaNia.Fundamentals.Model.NoteType

  End Class

End Namespace
