' Edits a sign-document workflow activity: the message text and the signing method. The
' constructor loads three localized labels before InitializeComponent. Load builds the
' signing-type combo from those labels and records the combo index of each one. The SigningType
' getter maps the selected label back to the enum, so the labels act as the link between the combo
' and the enum. Option Compare Text makes those label comparisons case-insensitive. Callers set
' SigningType before the form loads so that the stored type is preselected.
Option Compare Text
Imports System.Collections.ObjectModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.SigningHelperFunctions
Imports GartaNia.Fundamentals
Imports GartaNia.Client.UserInterface.BaseClasses
Imports SigningEnums
Imports GartaNia.Workflow.ActivitiesV1

Namespace UITypeEditors.ActivityDesigner
Public Class SignDocument
    Inherits AtomicActivityPropertiesBaseForm

    Public Sub New(ByVal version As WorkflowVersion)

        MyBase.New(version)

        ElectronicLabel = GartaNia.Fundamentals.Label.GetLabel("@SignDocument_Electronic")
        NemIdLabel = GartaNia.Fundamentals.Label.GetLabel("@SignDocument_NEMId")
        BankIdLabel = GartaNia.Fundamentals.Label.GetLabel("@SignDocument_BankId")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub
    Private SigningTemplates As GartaNiaObjectList(Of SignerRoleType)

    Private _SignOneByOne As Boolean
    Public Property SignOneByOne() As Boolean
        Get
            Return _SignOneByOne
        End Get
        Set(ByVal value As Boolean)
            _SignOneByOne = value
        End Set
    End Property

    Private _Message As String
    Public Property Message() As String
        Get
            ' Each read pulls the current text box content into the backing field, so user edits
            ' are returned without a separate save step.
            Me._Message = MessageTextBoxX.Text
            Return Me._Message
        End Get
        Set(ByVal value As String)
            Me._Message = value
            MessageTextBoxX.Text = value
        End Set
    End Property

    ''' <summary>
    ''' -1 is the sentinel for "no signing type chosen". Load treats it by selecting the first combo
    ''' item.
    ''' </summary>
    Private _SigningType As SigningEnums.SigningType = CType(-1, SigningEnums.SigningType)
    Public Property SigningType() As SigningEnums.SigningType
        Get
      

            ' When nothing is selected or the item matches no label, the last stored value is
            ' returned unchanged. This is why the checks in Load still see the caller's value
            ' before any item is selected.
            If CStr(SigningTypeComboBoxEx.SelectedItem) = ElectronicLabel Then
                Me._SigningType = SigningType.Electronic
            End If
            If CStr(SigningTypeComboBoxEx.SelectedItem) = NemIdLabel Then
                Me._SigningType = SigningType.MitID
            End If
            If CStr(SigningTypeComboBoxEx.SelectedItem) = BankIdLabel Then
                Me._SigningType = SigningType.BankId
            End If

            Return Me._SigningType
        End Get
        Set(ByVal value As SigningEnums.SigningType)
            Me._SigningType = value
        End Set
    End Property

    Private Sub SetLabels()
        MessageLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@Email_Message")
        SigningTypeLabelX.Text = GartaNia.Fundamentals.Label.GetLabel("@SignDocument_SigningType")
    End Sub

    Private _ElectronicLabel As String
    Private Property ElectronicLabel() As String
        Get
            Return _ElectronicLabel
        End Get
        Set(ByVal value As String)
            _ElectronicLabel = value
        End Set
    End Property
    Private _NemIdLabel As String
    Private Property NemIdLabel() As String
        Get
            Return _NemIdLabel
        End Get
        Set(ByVal value As String)
            _NemIdLabel = value
        End Set
    End Property
    Private _BankIdLabel As String
    Private Property BankIdLabel() As String
        Get
            Return _BankIdLabel
        End Get
        Set(ByVal value As String)
            _BankIdLabel = value
        End Set
    End Property

    ''' <summary>
    ''' This and the next two properties hold each label's index in the combo. They are meaningful
    ''' only if Load added that label; otherwise they stay 0.
    ''' </summary>
    Private _ElectronicId As Integer
    Private Property ElectronicId() As Integer
        Get
            Return _ElectronicId
        End Get
        Set(ByVal value As Integer)
            _ElectronicId = value
        End Set
    End Property
    Private _NemIdId As Integer
    Private Property NemIdId() As Integer
        Get
            Return _NemIdId
        End Get
        Set(ByVal value As Integer)
            _NemIdId = value
        End Set
    End Property
    Private _BankIdId As Integer
    Private Property BankIdId() As Integer
        Get
            Return _BankIdId
        End Get
        Set(ByVal value As Integer)
            _BankIdId = value
        End Set
    End Property

    Private Sub SignDocument_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLabels()

        ActivityLogGroupPanel.Visible = False

        ' CType throws InvalidCastException if the returned object is not a Collection(Of
        ' SigningType).
        Dim allowedSigningTypes As Collection(Of SigningEnums.SigningType) = CType(SignigFunctions.GetAllowedSigningTypes(), Collection(Of SigningEnums.SigningType))

        Dim IndexCounter As Integer = 0

        ' The stored type is added even when it is not currently allowed, so an existing
        ' configuration still displays. For example, with allowed {MitID, BankId} and SigningType
        ' Electronic, the items are Electronic at 0, MitID at 1 and BankId at 2.
        If allowedSigningTypes.Contains(SigningEnums.SigningType.Electronic) OrElse SigningType = SigningEnums.SigningType.Electronic Then
            SigningTypeComboBoxEx.Items.Add(ElectronicLabel)
            ElectronicId = IndexCounter
            IndexCounter += 1

        End If
        If allowedSigningTypes.Contains(SigningEnums.SigningType.MitID) OrElse SigningType = SigningEnums.SigningType.MitID Then
            SigningTypeComboBoxEx.Items.Add(NemIdLabel)
            NemIdId = IndexCounter
            IndexCounter += 1
        End If
        If allowedSigningTypes.Contains(SigningEnums.SigningType.BankId) OrElse SigningType = SigningEnums.SigningType.BankId Then
            SigningTypeComboBoxEx.Items.Add(BankIdLabel)
            BankIdId = IndexCounter
            IndexCounter += 1
        End If


        ' The index is always valid here, because a label is always added when SigningType equals
        ' its type. After this selection, the getter reads the selected label, which maps back to
        ' the same type, so the later checks do not fire.
        If SigningType = SigningEnums.SigningType.Electronic AndAlso SigningTypeComboBoxEx.Items.Count > 0 Then
            SigningTypeComboBoxEx.SelectedIndex = ElectronicId
        End If
        If SigningType = SigningEnums.SigningType.MitID AndAlso SigningTypeComboBoxEx.Items.Count > 0 Then
            SigningTypeComboBoxEx.SelectedIndex = NemIdId
        End If
        If SigningType = SigningEnums.SigningType.BankId AndAlso SigningTypeComboBoxEx.Items.Count > 0 Then
            SigningTypeComboBoxEx.SelectedIndex = BankIdId
        End If

        ' With allowed {BankId} and no stored type, BankId is the only item and index 0 is
        ' selected. A stored value other than -1 or the three handled types leaves nothing
        ' selected.
        If CInt(SigningType) = -1 AndAlso SigningTypeComboBoxEx.Items.Count > 0 Then
            SigningTypeComboBoxEx.SelectedIndex = 0
        End If

    End Sub
End Class
End Namespace
