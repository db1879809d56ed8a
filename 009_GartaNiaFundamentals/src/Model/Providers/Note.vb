' Abstract provider for notes attached to records given by a table id and record id. Subclasses
' delete, save, list, load by id, test for notes and count them. XML conversion uses the model's
' FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.Xml

Namespace Model.Providers

  Public MustInherit Class Note
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Note)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Note
      Return GartaNia.Fundamentals.Model.Note.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Sub Delete(note As GartaNia.Fundamentals.Model.Note)
    Public MustOverride Function Save(note As GartaNia.Fundamentals.Model.Note) As Integer
    ''' <summary>
    ''' skipLogging is a required Boolean, so every caller must state it explicitly.
    ''' </summary>
    Public MustOverride Function LoadList(tableId As TableId, recordId As Integer, skipLogging As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Note)
    Public MustOverride Function LoadById(Id As Integer) As GartaNia.Fundamentals.Model.Note
    ''' <summary>
    ''' The argument order here is recordId then tableId, the reverse of LoadList, so positional
    ''' calls must swap them.
    ''' </summary>
    Public MustOverride Function HasNotes(recordId As Integer, tableId As TableId) As Boolean
    ''' <summary>
    ''' Same argument order as HasNotes, with a userId added.
    ''' </summary>
    Public MustOverride Function GetCount(recordId As Integer, tableId As TableId, userId As Integer) As Integer
  End Class

End Namespace
