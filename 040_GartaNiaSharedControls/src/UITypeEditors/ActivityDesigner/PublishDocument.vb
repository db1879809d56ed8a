' Lets the user pick the publisher for a publish-document activity from a restricted set of
' publisher types. The caller hands in the current publisher through SetPublisherInformation,
' normally before the form is shown. Until Load runs, these values sit in backing fields. Load
' pushes them into PublisherSelector and sets IsFormLoaded, and from then on PublisherType and
' PublisherIdentifier read the selector instead. Validation is suppressed through IgnorValidating
' from construction until Load finishes. After that, every ValueChanged from the selector reruns
' it. The culture string never reaches the selector; it only passes through its field into
' PublisherInformation.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Client.UserInterface
Imports DevComponents.DotNetBar
Imports System.Windows.Forms
Imports System.ComponentModel
Imports GartaNia.Workflow.ActivitiesV1.Activities
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace UITypeEditors.ActivityDesigner
Public Class PublishDocument
    Inherits AtomicActivityPropertiesBaseForm


    ''' <summary>
    ''' Switches the PublisherType and PublisherIdentifier getters from the backing fields to the
    ''' selector.
    ''' </summary>
    Private IsFormLoaded As Boolean = False
    ''' <summary>
    ''' These defaults apply when SetPublisherInformation is not called before Load: Workflow with
    ''' no identifier.
    ''' </summary>
    Private _PublisherType As PublisherType = PublisherType.Workflow
    Private _PublisherCultureString As String = Nothing
    Private _PublisherIdentifier As String = Nothing

    Public Sub New(workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
        InitializeComponent()
        ' Stays True until Load has filled the selector, and is reset there.
        MyBase.IgnorValidating = True
        FillControls()
    End Sub

    ''' <summary>
    ''' Clearing the list first leaves the selector limited to exactly these eight types. This runs
    ''' from the constructor.
    ''' </summary>
    Private Sub FillControls()
        If DesignMode Then Exit Sub
        'Fill combobox
        PublisherSelector.AllowedTypes.Clear()
        PublisherSelector.AllowedTypes.Add(PublisherType.DataBaseUser)
        PublisherSelector.AllowedTypes.Add(PublisherType.RolePlaceHolder)
        PublisherSelector.AllowedTypes.Add(PublisherType.DirectoryUser)
        PublisherSelector.AllowedTypes.Add(PublisherType.DirectoryGroup)
        PublisherSelector.AllowedTypes.Add(PublisherType.Workflow)
        PublisherSelector.AllowedTypes.Add(PublisherType.WorkflowList)
        PublisherSelector.AllowedTypes.Add(PublisherType.WorkflowModel)
        PublisherSelector.AllowedTypes.Add(PublisherType.WorkflowModelList)
    End Sub

    ''' <summary>
    ''' Order matters here. The selector is filled while IsFormLoaded is still False, so the getters
    ''' return the stored fields rather than the selector's own empty state. The handler is attached
    ''' only after the fill, so changes from that fill do not reach ValueChanged.
    ''' </summary>
    Private Sub PublishDocumentServiceUserSelectorForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Fill combobox
        PublisherSelector.SetPublisherInformation(PublisherType, PublisherIdentifier)

        IsFormLoaded = True

        AddHandler PublisherSelector.ValueChanged, AddressOf ValueChanged
        MyBase.IgnorValidating = False
        'Signal all entries as invalid
        ValidateAll(False)
    End Sub

    Public Sub ValueChanged(publisherSelector As UserInterface.Controls.PublisherSelector)
        'Signal all entries as invalid
        ValidateAll(False)
    End Sub

    ''' <summary>
    ''' Relies on the selector's own IsValid. Its ErrorMessage is preferred, and when that is empty
    ''' the error falls back to a "not specified" label built with the Publisher label.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim result = True

        If Not PublisherSelector.IsValid Then
            If String.IsNullOrEmpty(PublisherSelector.ErrorMessage) Then
                ErrorProvider.SetError(PublisherSelector, Fundamentals.Label.GetLabel("@General_NotSpecified", Fundamentals.Label.GetLabel("@Workflow_Publisher")))
            Else
                ErrorProvider.SetError(PublisherSelector, PublisherSelector.ErrorMessage)
            End If
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Builds a new object on each read from the current type and identifier, the stored culture,
    ''' and Nothing as the third argument.
    ''' </summary>
    Public ReadOnly Property PublisherInformation As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PublisherInformation
        Get
            Return New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PublisherInformation(PublisherType, PublisherIdentifier, Nothing, PublisherCultureString)
        End Get
    End Property
    ''' <summary>
    ''' Example: after SetPublisherInformation(DirectoryGroup, …) but before Load, this returns
    ''' DirectoryGroup from the field; after Load it returns whatever the selector currently holds.
    ''' </summary>
    Public ReadOnly Property PublisherType As PublisherType
        Get
            If IsFormLoaded Then
                Return PublisherSelector.PublisherType
            Else
                Return _PublisherType
            End If
        End Get
    End Property

    Public ReadOnly Property PublisherCultureString As String
        Get
            Return _PublisherCultureString
        End Get
    End Property

    Public ReadOnly Property PublisherIdentifier As String
        Get
            If IsFormLoaded Then
                Return PublisherSelector.PublisherIdentifier
            Else
                Return _PublisherIdentifier
            End If
        End Get
    End Property

    ''' <summary>
    ''' All three values are stored. Once the form is loaded, the type and identifier are also
    ''' pushed to the selector, while the culture is kept only here.
    ''' </summary>
    Public Sub SetPublisherInformation(publisherType As PublisherType, publisherIdentifier As String, publisherCultureInfo As String)
        _PublisherType = publisherType
        _PublisherIdentifier = publisherIdentifier
        _PublisherCultureString = publisherCultureInfo
        If IsFormLoaded Then
            PublisherSelector.SetPublisherInformation(publisherType, publisherIdentifier)
        End If
    End Sub

    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        ' Returns after the base labels in the designer.
        If DesignMode Then Exit Sub
        Text = Fundamentals.Label.GetLabel("@Workflow_PublishDocumentActivity")
        PublisherSelector.LabelText = Fundamentals.Label.GetLabel("@Workflow_GetPublisherFrom")
    End Sub

End Class
End Namespace
