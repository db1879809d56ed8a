' Dialog for editing an if/else workflow activity: it hosts a condition-generator control and
' exposes its condition text, an optional loop limit and a caption override. The generator is
' built on first access to ConditionEditor and set up with the VB-condition flag, the table id and
' the workflow version's properties. It is then docked into the panel when the form loads.
' GenerateVBCondition must be set before the editor is first read or assigned, and the workflow
' version must be present by then.
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals
Imports System.Windows.Forms

Namespace UITypeEditors.ActivityDesigner
Public Class CustomIfElse
    Inherits ActivityPropertiesBaseForm

    Private _Condition As String
    Private _WCG As Workflow.WorkflowConditionGenerator
    Private _IsFormTextSet As Boolean = False
    Private _GenerateVBCondition As Boolean = False

    ''' <summary>
    ''' Private so callers must use the overload that supplies the workflow version the editor
    ''' needs.
    ''' </summary>
    Private Sub New()

        InitializeComponent()

    End Sub

    Sub New(ByVal workflowVersion As WorkflowVersion)

        Me.New()

        _WorkflowVersion = workflowVersion

    End Sub


    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.MaximumLoopCountLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_MaximumLoopCount")

        ' A caption assigned earlier through FormText is kept rather than replaced by the default
        ' label.
        If Not _IsFormTextSet Then Me.Text = GartaNia.Fundamentals.Label.GetLabel("@General_IfElseActivityEditor")

    End Sub

    Protected Overrides Function IsDerivedValid() As Boolean

        Return MyBase.IsDerivedValid()

    End Function

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Condition() As String
        Get
            ' Reading this creates the generator if it does not exist yet.
            Return Me.ConditionEditor.Condition
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ConditionEditor() As Workflow.WorkflowConditionGenerator
        Get
            ' Built once and reused, so later flag changes do not reach an existing generator.
            If _WCG Is Nothing Then
                _WCG = New Workflow.WorkflowConditionGenerator()
                _WCG.GenerateVBCondition = GenerateVBCondition
                _WCG.Initialize(Me.TableId, Me.WorkflowVersion.WorkflowVersionProperties)
            End If


            Return _WCG


        End Get
        Set(ByVal value As Workflow.WorkflowConditionGenerator)
            ' Assigning Nothing makes the next read build a fresh generator.
            _WCG = value
            If _WCG IsNot Nothing Then
                _WCG.GenerateVBCondition = GenerateVBCondition
                _WCG.Initialize(Me.TableId, Me.WorkflowVersion.WorkflowVersionProperties)
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FormText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
            _IsFormTextSet = True
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property MaxLoopCount() As Integer
        Get
            ' NumericUpDown.Value is a Decimal and is converted to Integer here.
            Return Me.MaxLoopCountNumericUpDown.Value
        End Get
        Set(ByVal value As Integer)
            ' A value outside the control's Minimum and Maximum throws
            ' ArgumentOutOfRangeException.
            Me.MaxLoopCountNumericUpDown.Value = value
            ' Assigning a limit makes the loop-count controls visible, and nothing here hides them
            ' again.
            Me.MaxLoopCountNumericUpDown.Visible = True
            Me.MaximumLoopCountLabel.Visible = True
        End Set
    End Property

    Public Property GenerateVBCondition() As Boolean
        Get
            Return _GenerateVBCondition
        End Get
        Set(ByVal generateVBCondition As Boolean)
            _GenerateVBCondition = generateVBCondition
        End Set
    End Property


    Private Sub CustomIfElseConditionEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The first read of ConditionEditor usually happens here, so GenerateVBCondition must be
        ' set before the form is shown.
        Me.WCGPanel.Controls.Add(Me.ConditionEditor)
        Me.ConditionEditor.Dock = DockStyle.Fill

        Me.ValidateAll(False)

    End Sub

End Class
End Namespace
