' Declares the provider contract for workflow access records and keeps one shared cached record,
' which LoadActive refreshes through the subclass's UpdateCache at most once every
' UpdateIntervalSeconds. NextUpdateAtUtc, guarded by NextUpdateAtLock, is a deadline shared by all
' instances. Save and Delete reset it to MinValue while holding the lock, so the next LoadActive
' reloads. ForceUpdateCache resets it and reloads at once.
Imports GartaNia.Fundamentals.Model.Workflow
Namespace Model.Providers
Public MustInherit Class WorkflowAccess
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.WorkflowAccess)

    Protected Shared WorkflowAccessCache As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess

    ''' <summary>
    ''' Must refresh WorkflowAccessCache, because LoadActive returns that field right after this
    ''' call.
    ''' </summary>
    Protected MustOverride Sub UpdateCache()
    Public MustOverride Function LoadById(ByVal workflowAccessId As Integer) As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess
    Protected MustOverride Function LoadActiveInternal() As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess
    Protected MustOverride Sub DeleteInternal(ByVal workflowAccessId As Integer)
    Protected MustOverride Function SaveInternal(ByVal workflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess) As Integer

    Protected Shared NextUpdateAtUtc As DateTime = DateTime.MinValue
    Protected Shared NextUpdateAtLock As Object = New Object
    Protected Shared ReadOnly UpdateIntervalSeconds As Integer = 300

    ' Used to describe an update of the caching after database has been updated
    Public Sub ForceUpdateCache()
        SyncLock NextUpdateAtLock
            NextUpdateAtUtc = DateTime.MinValue
        End SyncLock
        LoadActive()
    End Sub

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess
        Return GartaNia.Fundamentals.Model.Workflow.WorkflowAccess.FromXml(Me.Provider, currentElement)
    End Function

    Public Sub Delete(ByVal workflowAccessId As Integer)
        Log("Saving workflow access")
        SyncLock NextUpdateAtLock
            NextUpdateAtUtc = DateTime.MinValue
            DeleteInternal(workflowAccessId)
        End SyncLock
    End Sub

    Public Function Save(ByVal workflowAccess As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess) As Integer
        Log("Saving new workflow access")
        SyncLock NextUpdateAtLock
            NextUpdateAtUtc = DateTime.MinValue
            Return SaveInternal(workflowAccess)
        End SyncLock
    End Function

    Public Function LoadActive() As GartaNia.Fundamentals.Model.Workflow.WorkflowAccess
        SyncLock NextUpdateAtLock
            ' A load at t = 0 s sets the deadline to 300 s, so a call at 120 s returns the cache
            ' and one at 301 s reloads.
            If DateTime.UtcNow < NextUpdateAtUtc Then Return WorkflowAccessCache
            ' The deadline moves forward before UpdateCache runs outside the lock, so callers
            ' arriving during the reload get the existing cache instead of reloading too.
            NextUpdateAtUtc = DateTime.UtcNow.AddSeconds(UpdateIntervalSeconds)
        End SyncLock
        UpdateCache()
        Return WorkflowAccessCache
    End Function

    Protected Sub Log(Optional ByVal val As Object = Nothing)
    End Sub

End Class
End Namespace
