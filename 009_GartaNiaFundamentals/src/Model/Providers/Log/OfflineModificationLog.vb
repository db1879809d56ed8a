' Abstract provider for per-user offline modification logs. It pairs XML conversion through the
' model's FromXml with two user-keyed operations that subclasses implement: loading a user's log
' and recording that user's last sync.
Imports GartaNia.Fundamentals.Model.Log
Imports System.Xml

Namespace Model.Providers.Log

  Public MustInherit Class OfflineModificationLog
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Log.OfflineModificationLog)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Log.OfflineModificationLog
      Return GartaNia.Fundamentals.Model.Log.OfflineModificationLog.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function LoadByUserId(userId As Integer) As GartaNia.Fundamentals.Model.Log.OfflineModificationLog
    ''' <summary>
    ''' Takes only the user id, so the caller cannot pass a sync time and the implementation decides
    ''' what is recorded.
    ''' </summary>
    Public MustOverride Sub UpdateLastSync(userId As Integer)
  End Class

End Namespace
