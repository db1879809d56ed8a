' Abstract provider for permission log entries. XML elements become entries through the model's
' FromXml, and subclasses supply a search that returns a list of entries.
Imports GartaNia.Fundamentals.Model.Log
Imports System.Xml

Namespace Model.Providers.Log

  Public MustInherit Class PermissionLogEntry
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Log.PermissionLogEntry)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Log.PermissionLogEntry
      Return GartaNia.Fundamentals.Model.Log.PermissionLogEntry.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    ''' <summary>
    ''' All filter criteria arrive in one PermissionLogSearchQuery object rather than as separate
    ''' parameters.
    ''' </summary>
    Public MustOverride Function LoadPermissionLog(searchQuery As PermissionLogSearchQuery) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Log.PermissionLogEntry)

  End Class

End Namespace
