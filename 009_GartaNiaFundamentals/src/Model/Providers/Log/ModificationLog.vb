' Abstract provider contract for modification logs. XML elements become log models through the
' model's FromXml. Subclasses implement the loading, either every log at once keyed by node type
' or a single log for one node type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports System.Xml

Namespace Model.Providers.Log

  Public MustInherit Class ModificationLog
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Log.ModificationLog)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Log.ModificationLog
      Return GartaNia.Fundamentals.Model.Log.ModificationLog.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    ''' <summary>
    ''' Keys are NodeType values, so the dictionary holds at most one log per node type.
    ''' LoadByNodeType returns a single log of the same type.
    ''' </summary>
    Public MustOverride Function LoadAll() As GartaNiaDictionary(Of NodeType, GartaNia.Fundamentals.Model.Log.ModificationLog)
    Public MustOverride Function LoadByNodeType(nodeType As NodeType) As GartaNia.Fundamentals.Model.Log.ModificationLog
  End Class

End Namespace
