Imports GartaNia.Workflow.ActivitiesV1

Namespace UITypeEditors.ActivityDesigner
''' -----------------------------------------------------------------------------
''' Project	 : SharedControls
''' Class	 : SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Properties form for all activities that may be executed singly
'''     without being part of a task.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class AtomicActivityPropertiesBaseForm
    Inherits ActivityPropertiesBaseForm
#Region "Initialization"
    'only designer may use parameterless constructor
    Private Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _WorkflowVersion = workflowVersion
    End Sub

#End Region 'Initialization

#Region "Properties"

    ''' <summary>
    ''' The entries live in the editor control, so this property is kept out of XML serialization,
    ''' the property grid and designer-generated code.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore(), _
    System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ActivityLogEntries() As WorkflowActivityLogEntryDefinition()
        Get
            ' Reads back from the editor control, so the result reflects the user's edits rather
            ' than the array given to the setter.
            Return Me.LogEntryDefinitionsEditor.GetValues()
        End Get
        Set(ByVal Value As WorkflowActivityLogEntryDefinition())
            ' TableId and WorkflowVersion are read when the setter runs, so they should be set
            ' before entries are assigned.
            Me.LogEntryDefinitionsEditor.SetValues(Me.TableId, Value, WorkflowVersion)
        End Set
    End Property

#End Region 'Properties

    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()

        ' Only swap in the localized caption at runtime; the designer keeps the "Activity log"
        ' text set in InitializeComponent.
        If Not DesignMode Then
            'Activity Log
            Me.ActivityLogGroupPanel.Text = Fundamentals.Label.GetLabel("@General_ActivityLog")
        End If
    End Sub

End Class
End Namespace
