Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design

''' <summary>
''' A branch of activities that runs as one sequence inside its parent; ErrorBranchActivity is
''' the branch taken when the SQL fails.
''' </summary>
<Designer(GetType(ExecuteSqlBranchDesigner), GetType(IDesigner)),
 ActivityValidator(GetType(CompositeActivityValidator)),
 ToolboxItem(False)>
Public Class ExecuteSqlBranchActivity
    Inherits BaseSequenceActivity

    Public Sub New()
        MyBase.New()
    End Sub
End Class

''' <summary>
''' Shows the branch's activities one below the other, as a sequence.
''' </summary>
Public Class ExecuteSqlBranchDesigner
    Inherits SequentialActivityDesigner
End Class
