Imports GartaNia.Fundamentals.Model.Nodes

''' <summary>
''' Derived pickers override SelectButtonHandler and RenderLabels to supply selection and captions.
''' </summary>
Public Class NodePickerBase


#Region "Class variables"
    Private _SelectedNode As NodeBase
    Private _SelectButtonCaptionSet As Boolean
#End Region

#Region "Properties"
    Public Property SelectedNode() As NodeBase
        Get
            Return _SelectedNode
        End Get
        Set(ByVal value As NodeBase)
            _SelectedNode = value
        End Set
    End Property
    Public Property SelectButtonCaption() As String
        Get
            Return SelectButton.Text
        End Get
        Set(ByVal value As String)
            SelectButton.Text = value
            _SelectButtonCaptionSet = True
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return CaptionLabel.Text
        End Get
        Set(ByVal value As String)
            CaptionLabel.Text = value
        End Set
    End Property

    Public Property CaptionVisible() As Boolean
        Get
            ' Reads False while the control or a parent is not shown, even after being set to
            ' True.
            Return CaptionLabel.Visible
        End Get
        Set(ByVal value As Boolean)
            CaptionLabel.Visible = value
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="NodePickerBase"/> class.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NodePickerBase"/> class.
    ''' </summary>
    ''' <param name="initialNode">The initial node.</param>
    Public Sub New(ByVal initialNode As NodeBase)
        ' Must come first so InitializeComponent has built the child controls.
        Me.New()
        _SelectedNode = initialNode
    End Sub

#End Region


#Region "Protected handlers"
    ''' <summary>
    ''' Handles the button that selects node
    ''' </summary>
    Protected Overridable Sub SelectButtonHandler()

    End Sub
#End Region

#Region "Private Handlers"
    ''' <summary>
    ''' Renders all button and labels
    ''' </summary>
    Protected Overridable Sub RenderLabels()
        ' Runs on Load; the "..." placeholder is used only when no SelectButtonCaption has been set.
        If Not _SelectButtonCaptionSet Then
            SelectButton.Text = "..."
        End If
    End Sub


#End Region

#Region "Control events"
    Private Sub NodePickerBase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RenderLabels()
    End Sub

    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectButton.Click
        ' The base handler does nothing.
        SelectButtonHandler()
    End Sub
#End Region

End Class
