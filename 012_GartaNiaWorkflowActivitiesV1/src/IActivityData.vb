' Declares the shared activity contract: workflow base record and its TableId, log entries,
' starter id, and a ForceActivityFail flag.
Imports System.Xml.Serialization
Imports GartaNia.Fundamentals.Enums

#Region "Interface"
Public Interface IActivityData

    Property WorkflowBaseId() As Integer
    Property WorkflowBaseTableId() As TableId
    Property ActivityLogEntries() As WorkflowActivityLogEntryDefinition()
    Property WorkflowStarterId() As Integer
    Property ForceActivityFail() As Boolean

End Interface
#End Region
