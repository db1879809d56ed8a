Namespace Global.GartaNia.Fundamentals.Enums

    ''' <summary>
    ''' The kind of PDF report a ReportBase subclass produces. ReportBase reads it to scale the logo
    ''' (workflow reports 0.18, client licence 0.22, server offline 1); the subclasses return it from
    ''' ReportType.
    ''' </summary>
    Public Enum TypeOfPDFReport
        Notes
        ArchivingReport
        OpenWorkflowStep
        CloseWorkflowStep
        ExcludeWorkflowStep
        ResumeWorkflowStep
        AddRunningWorkflowTask
        ExcludeRunningWorkflowTask
        ParallelWorkflowStepDecision
        SelectBranchWorkflowStep
        RemoveRunningWorkflow
        WorkflowHistory
        ClientLicense
        ServerIsOffline
    End Enum

End Namespace
