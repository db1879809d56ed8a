' Declares an error branch as an ExecuteSqlBranchActivity with its own bitmap and designer, hidden
' from the toolbox and validated as a composite.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Drawing

<Designer(GetType(ExecuteSqlBranchDesigner), GetType(IDesigner)), _
ActivityValidator(GetType(CompositeActivityValidator)), _
ToolboxItem(False), Category("Standart"), ToolboxBitmap(GetType(BaseSequenceActivity), "table_sql_error.png")> _
Public Class ErrorBranchActivity : Inherits ExecuteSqlBranchActivity

    Public Sub New()
        MyBase.New()
    End Sub
End Class
