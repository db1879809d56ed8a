' Declares the abstract provider for log entries: saving, updating entry data, cleanup, querying
' with a SearchQuery, loading by subscription or unsent state, stepping forward from an entry,
' looking up by record, and appending data to an existing entry. XML parsing goes to the model.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Log
Public MustInherit Class LogEntry
    Inherits ProviderBase(Of Model.Log.LogEntry)

    Public MustOverride Function Save(ByVal logEntry As Model.Log.LogEntry) As Integer
    ''' <summary>
    ''' Update is keyed by entryDataId, not by a log entry id, and replaces the stored entry data
    ''' with the given String.
    ''' </summary>
    Public MustOverride Sub Update(ByVal entryDataId As Integer, ByVal entryData As String)
    ''' <summary>
    ''' Takes no arguments and returns an Integer.
    ''' </summary>
    Public MustOverride Function Cleanup() As Integer
    Public MustOverride Function LoadLog(ByVal searchQuery As Model.Log.SearchQuery) As GartaNiaObjectList(Of Model.Log.LogEntry)
    ''' <summary>
    ''' loadOwnRecords is a flag handed to the implementation together with the subscription id.
    ''' </summary>
    Public MustOverride Function LoadBySubscriptionId(ByVal subscriptionId As Integer, ByVal loadOwnRecords As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Log.LogEntry)
    Public MustOverride Function LoadUnsent(ByVal subscriptionUserId As Integer) As GartaNiaObjectList(Of Model.Log.LogEntry)
    ''' <summary>
    ''' Loads the entries that come after the given entry id, so a caller can read the log in steps
    ''' by passing the last id it has seen.
    ''' </summary>
    Public MustOverride Function LoadNextLogEntries(ByVal currentLogEntryId As Integer) As GartaNiaObjectList(Of Model.Log.LogEntry)
    ''' <summary>
    ''' This lookup also takes an ActionType; the overload-free variant below drops the action and,
    ''' despite its name, takes no user id parameter.
    ''' </summary>
    Public MustOverride Function LoadEntryByRecordId(ByVal recordId As Integer, ByVal tableId As TableId, ByVal actionId As Model.Log.LogEntry.ActionType) As Model.Log.LogEntry
    Public MustOverride Function LoadEntryByRecordIdAndUserId(ByVal recordId As Integer, ByVal tableId As TableId) As Model.Log.LogEntry
    ''' <summary>
    ''' Adds data to an entry that already exists and returns an Integer.
    ''' </summary>
    Public MustOverride Function AddEntryDataToExistingLog(ByVal logEntryId As Integer, ByVal entryData As String) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing lives in the model's shared FromXml.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Log.LogEntry
        Return Model.Log.LogEntry.FromXml(Provider, currentElement)
    End Function

End Class
End Namespace
