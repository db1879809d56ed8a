''' <summary>
''' Holds one process-wide surface reference that any code can set; it stays Nothing until assigned.
''' </summary>
Public Module SharedInstances
    Public IWorkflowSurface As IWorkflowSurface
End Module
